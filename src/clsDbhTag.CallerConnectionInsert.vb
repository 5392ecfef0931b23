' Writes one row to the hTag table through a connection the caller supplies, and hands back the
' row's key, which is generated here instead of by the database. Insert builds a fixed
' parameterized INSERT that names every column explicitly. It creates a GUID and binds one typed
' SqlParameter per placeholder, turning each Nothing string or empty Nullable into a database
' NULL. It runs the statement once with ExecuteNonQuery and returns the GUID. The caller owns the
' connection: it must be open before the call, and it is neither opened nor closed here. Every
' failure other than a thread abort reaches the caller as an ApplicationException.
Partial Friend NotInheritable Class clsDbhTag
#Region "insert"
    ''' <summary>
    ''' Inserts a record into the "hTag" table.
    ''' </summary>
    ''' <param name="scConnection">A valid SqlClient.SqlConnection object.</param>
    ''' <param name="strTagTagNo"></param>
    ''' <param name="strTagRFiD"></param>
    ''' <param name="strTagARGTReferenceNo"></param>
    ''' <param name="strTagLocationCode"></param>
    ''' <param name="strTagTestModel"></param>
    ''' <param name="strTagPaddockNo"></param>
    ''' <param name="intTagSeason"></param>
    ''' <param name="strTagLotNo"></param>
    ''' <param name="strTagLevel"></param>
    ''' <param name="intTagSubAreaNo"></param>
    ''' <param name="intTagGroupNo"></param>
    ''' <param name="intTagBaleNo"></param>
    ''' <param name="intTagNoofBales"></param>
    ''' <param name="intTagNoofCores"></param>
    ''' <param name="dblTagTotalCoreWgt"></param>
    ''' <param name="intTagNoofBaleTags"></param>
    ''' <param name="intTagNoofTestLabels"></param>
    ''' <param name="strTagCancelled"></param>
    ''' <param name="strTagTestResult"></param>
    ''' <param name="strTagTestLinesGenerated"></param>
    ''' <param name="strTagDescription"></param>
    ''' <param name="strTagInspector"></param>
    ''' <param name="strTagScheduledInspectionDate"></param>
    ''' <param name="intTagGrowerNo"></param>
    ''' <param name="strTagGrowerName"></param>
    ''' <param name="strTagPaddockName"></param>
    ''' <param name="intTagPrintSequence"></param>
    ''' <param name="strTagPrintSet"></param>
    ''' <param name="strTagReceipted"></param>
    ''' <param name="dtTagDateCreated"></param>
    ''' <param name="dtTagTimeCreated"></param>
    ''' <param name="strTagUserCreated"></param>
    ''' <param name="strTagGPSMappingRequired"></param>
    ''' <param name="strTagGPSMappingCompleted"></param>
    ''' <param name="dtTagImportedDate"></param>
    ''' <param name="blnTagSentToNav"></param>
    ''' <returns>System.Guid</returns>
    Friend Shared Overloads Function Insert( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal strTagTagNo As String, _
            ByVal strTagRFiD As String, _
            ByVal strTagARGTReferenceNo As String, _
            ByVal strTagLocationCode As String, _
            ByVal strTagTestModel As String, _
            ByVal strTagPaddockNo As String, _
            ByVal intTagSeason As System.Nullable(Of Int32), _
            ByVal strTagLotNo As String, _
            ByVal strTagLevel As String, _
            ByVal intTagSubAreaNo As System.Nullable(Of Int32), _
            ByVal intTagGroupNo As System.Nullable(Of Int32), _
            ByVal intTagBaleNo As System.Nullable(Of Int32), _
            ByVal intTagNoofBales As System.Nullable(Of Int32), _
            ByVal intTagNoofCores As System.Nullable(Of Int32), _
            ByVal dblTagTotalCoreWgt As System.Nullable(Of Double), _
            ByVal intTagNoofBaleTags As System.Nullable(Of Int32), _
            ByVal intTagNoofTestLabels As System.Nullable(Of Int32), _
            ByVal strTagCancelled As String, _
            ByVal strTagTestResult As String, _
            ByVal strTagTestLinesGenerated As String, _
            ByVal strTagDescription As String, _
            ByVal strTagInspector As String, _
            ByVal strTagScheduledInspectionDate As String, _
            ByVal intTagGrowerNo As System.Nullable(Of Int32), _
            ByVal strTagGrowerName As String, _
            ByVal strTagPaddockName As String, _
            ByVal intTagPrintSequence As System.Nullable(Of Int32), _
            ByVal strTagPrintSet As String, _
            ByVal strTagReceipted As String, _
            ByVal dtTagDateCreated As System.Nullable(Of System.DateTime), _
            ByVal dtTagTimeCreated As System.Nullable(Of System.DateTime), _
            ByVal strTagUserCreated As String, _
            ByVal strTagGPSMappingRequired As String, _
            ByVal strTagGPSMappingCompleted As String, _
            ByVal dtTagImportedDate As System.Nullable(Of System.DateTime), _
            ByVal blnTagSentToNav As System.Nullable(Of Boolean) _
        ) As System.Guid

        ' Declared outside the Try so the value set inside it is still in scope for the Return
        ' after End Try; that Return runs only when no exception escaped.
        Dim guidId As System.Guid
        ' Everything from building the SQL to executing it is inside this one Try, so a failure at
        ' any step goes through the same catch handling below.
        Try
            ' assemble the sql insert statement...
            Dim strSql As String = "INSERT INTO [hTag] (" _
                & "[TagID], " _
                & "[TagTagNo], " _
                & "[TagRFiD], " _
                & "[TagARGTReferenceNo], " _
                & "[TagLocationCode], " _
                & "[TagTestModel], " _
                & "[TagPaddockNo], " _
                & "[TagSeason], " _
                & "[TagLotNo], " _
                & "[TagLevel], " _
                & "[TagSubAreaNo], " _
                & "[TagGroupNo], " _
                & "[TagBaleNo], " _
                & "[TagNoofBales], " _
                & "[TagNoofCores], " _
                & "[TagTotalCoreWgt], " _
                & "[TagNoofBaleTags], " _
                & "[TagNoofTestLabels], " _
                & "[TagCancelled], " _
                & "[TagTestResult], " _
                & "[TagTestLinesGenerated], " _
                & "[TagDescription], " _
                & "[TagInspector], " _
                & "[TagScheduledInspectionDate], " _
                & "[TagGrowerNo], " _
                & "[TagGrowerName], " _
                & "[TagPaddockName], " _
                & "[TagPrintSequence], " _
                & "[TagPrintSet], " _
                & "[TagReceipted], " _
                & "[TagDateCreated], " _
                & "[TagTimeCreated], " _
                & "[TagUserCreated], " _
                & "[TagGPSMappingRequired], " _
                & "[TagGPSMappingCompleted], " _
                & "[TagImportedDate], " _
                & "[TagSentToNav]" _
                & ") VALUES (" _
                & "@" & "TagID" & ", " _
                & "@" & "TagTagNo" & ", " _
                & "@" & "TagRFiD" & ", " _
                & "@" & "TagARGTReferenceNo" & ", " _
                & "@" & "TagLocationCode" & ", " _
                & "@" & "TagTestModel" & ", " _
                & "@" & "TagPaddockNo" & ", " _
                & "@" & "TagSeason" & ", " _
                & "@" & "TagLotNo" & ", " _
                & "@" & "TagLevel" & ", " _
                & "@" & "TagSubAreaNo" & ", " _
                & "@" & "TagGroupNo" & ", " _
                & "@" & "TagBaleNo" & ", " _
                & "@" & "TagNoofBales" & ", " _
                & "@" & "TagNoofCores" & ", " _
                & "@" & "TagTotalCoreWgt" & ", " _
                & "@" & "TagNoofBaleTags" & ", " _
                & "@" & "TagNoofTestLabels" & ", " _
                & "@" & "TagCancelled" & ", " _
                & "@" & "TagTestResult" & ", " _
                & "@" & "TagTestLinesGenerated" & ", " _
                & "@" & "TagDescription" & ", " _
                & "@" & "TagInspector" & ", " _
                & "@" & "TagScheduledInspectionDate" & ", " _
                & "@" & "TagGrowerNo" & ", " _
                & "@" & "TagGrowerName" & ", " _
                & "@" & "TagPaddockName" & ", " _
                & "@" & "TagPrintSequence" & ", " _
                & "@" & "TagPrintSet" & ", " _
                & "@" & "TagReceipted" & ", " _
                & "@" & "TagDateCreated" & ", " _
                & "@" & "TagTimeCreated" & ", " _
                & "@" & "TagUserCreated" & ", " _
                & "@" & "TagGPSMappingRequired" & ", " _
                & "@" & "TagGPSMappingCompleted" & ", " _
                & "@" & "TagImportedDate" & ", " _
                & "@" & "TagSentToNav" _
                & ")"
            ' generate a new id...
            guidId = System.Guid.NewGuid
            ' ...create the insert command object...
            Using scInsertCommand As New SqlClient.SqlCommand(strSql, scConnection)
                ' Each placeholder in strSql needs a parameter with exactly the same name, because
                ' SqlClient binds parameters by name, not by their order in this list; a missing
                ' or misspelled name fails only when ExecuteNonQuery runs. VarChar parameters are
                ' given no size, so the provider sizes each one from the value it receives.
                With scInsertCommand.Parameters
                    ' The key is set from the GUID made just above, so the id returned to the
                    ' caller is the one stored in TagID without reading anything back. If the
                    ' insert fails, the exception leaves the method and this GUID is never
                    ' returned.
                    .Add("@TagID", SqlDbType.UniqueIdentifier).Value = guidId
                    ' Only a Nothing reference becomes NULL; a string with no characters is still
                    ' a value. For example, strTagTagNo = Nothing stores NULL, but an empty string
                    ' stores an empty varchar, so callers must choose between the two on purpose.
                    If strTagTagNo Is Nothing Then
                        .Add("@TagTagNo", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        ' The string is passed as it is, with no trimming, length check or case
                        ' change; any limit on length is enforced by the column when the statement
                        ' runs.
                        .Add("@TagTagNo", SqlDbType.VarChar).Value = strTagTagNo
                    End If
                    If strTagRFiD Is Nothing Then
                        .Add("@TagRFiD", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagRFiD", SqlDbType.VarChar).Value = strTagRFiD
                    End If
                    If strTagARGTReferenceNo Is Nothing Then
                        .Add("@TagARGTReferenceNo", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagARGTReferenceNo", SqlDbType.VarChar).Value = strTagARGTReferenceNo
                    End If
                    If strTagLocationCode Is Nothing Then
                        .Add("@TagLocationCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagLocationCode", SqlDbType.VarChar).Value = strTagLocationCode
                    End If
                    If strTagTestModel Is Nothing Then
                        .Add("@TagTestModel", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagTestModel", SqlDbType.VarChar).Value = strTagTestModel
                    End If
                    If strTagPaddockNo Is Nothing Then
                        .Add("@TagPaddockNo", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagPaddockNo", SqlDbType.VarChar).Value = strTagPaddockNo
                    End If
                    ' Nullable value types follow the same rule through HasValue: an empty
                    ' Nullable stores NULL, while a real value, including 0, is stored. For
                    ' example, intTagSeason = 0 writes 0, not NULL.
                    If Not intTagSeason.HasValue Then
                        .Add("@TagSeason", SqlDbType.Int).Value = DBNull.Value
                    Else
                        ' Assigning the Nullable to the Object-typed Value boxes it, and a
                        ' Nullable that has a value boxes as its plain Int32, so the parameter
                        ' receives an ordinary integer.
                        .Add("@TagSeason", SqlDbType.Int).Value = intTagSeason
                    End If
                    If strTagLotNo Is Nothing Then
                        .Add("@TagLotNo", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagLotNo", SqlDbType.VarChar).Value = strTagLotNo
                    End If
                    If strTagLevel Is Nothing Then
                        .Add("@TagLevel", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagLevel", SqlDbType.VarChar).Value = strTagLevel
                    End If
                    If Not intTagSubAreaNo.HasValue Then
                        .Add("@TagSubAreaNo", SqlDbType.Int).Value = DBNull.Value
                    Else
                        .Add("@TagSubAreaNo", SqlDbType.Int).Value = intTagSubAreaNo
                    End If
                    If Not intTagGroupNo.HasValue Then
                        .Add("@TagGroupNo", SqlDbType.Int).Value = DBNull.Value
                    Else
                        .Add("@TagGroupNo", SqlDbType.Int).Value = intTagGroupNo
                    End If
                    If Not intTagBaleNo.HasValue Then
                        .Add("@TagBaleNo", SqlDbType.Int).Value = DBNull.Value
                    Else
                        .Add("@TagBaleNo", SqlDbType.Int).Value = intTagBaleNo
                    End If
                    If Not intTagNoofBales.HasValue Then
                        .Add("@TagNoofBales", SqlDbType.Int).Value = DBNull.Value
                    Else
                        .Add("@TagNoofBales", SqlDbType.Int).Value = intTagNoofBales
                    End If
                    If Not intTagNoofCores.HasValue Then
                        .Add("@TagNoofCores", SqlDbType.Int).Value = DBNull.Value
                    Else
                        .Add("@TagNoofCores", SqlDbType.Int).Value = intTagNoofCores
                    End If
                    ' SqlDbType.Float is the SQL double-precision type, so a Double such as 12.75
                    ' passes through without being converted to a narrower type.
                    If Not dblTagTotalCoreWgt.HasValue Then
                        .Add("@TagTotalCoreWgt", SqlDbType.Float).Value = DBNull.Value
                    Else
                        .Add("@TagTotalCoreWgt", SqlDbType.Float).Value = dblTagTotalCoreWgt
                    End If
                    If Not intTagNoofBaleTags.HasValue Then
                        .Add("@TagNoofBaleTags", SqlDbType.Int).Value = DBNull.Value
                    Else
                        .Add("@TagNoofBaleTags", SqlDbType.Int).Value = intTagNoofBaleTags
                    End If
                    If Not intTagNoofTestLabels.HasValue Then
                        .Add("@TagNoofTestLabels", SqlDbType.Int).Value = DBNull.Value
                    Else
                        .Add("@TagNoofTestLabels", SqlDbType.Int).Value = intTagNoofTestLabels
                    End If
                    If strTagCancelled Is Nothing Then
                        .Add("@TagCancelled", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagCancelled", SqlDbType.VarChar).Value = strTagCancelled
                    End If
                    If strTagTestResult Is Nothing Then
                        .Add("@TagTestResult", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagTestResult", SqlDbType.VarChar).Value = strTagTestResult
                    End If
                    If strTagTestLinesGenerated Is Nothing Then
                        .Add("@TagTestLinesGenerated", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagTestLinesGenerated", SqlDbType.VarChar).Value = strTagTestLinesGenerated
                    End If
                    If strTagDescription Is Nothing Then
                        .Add("@TagDescription", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagDescription", SqlDbType.VarChar).Value = strTagDescription
                    End If
                    If strTagInspector Is Nothing Then
                        .Add("@TagInspector", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagInspector", SqlDbType.VarChar).Value = strTagInspector
                    End If
                    ' The scheduled inspection date is bound as VarChar text, not DateTime, so
                    ' nothing here parses or checks it; whatever format the caller passes is what
                    ' the column receives.
                    If strTagScheduledInspectionDate Is Nothing Then
                        .Add("@TagScheduledInspectionDate", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagScheduledInspectionDate", SqlDbType.VarChar).Value = strTagScheduledInspectionDate
                    End If
                    If Not intTagGrowerNo.HasValue Then
                        .Add("@TagGrowerNo", SqlDbType.Int).Value = DBNull.Value
                    Else
                        .Add("@TagGrowerNo", SqlDbType.Int).Value = intTagGrowerNo
                    End If
                    If strTagGrowerName Is Nothing Then
                        .Add("@TagGrowerName", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagGrowerName", SqlDbType.VarChar).Value = strTagGrowerName
                    End If
                    If strTagPaddockName Is Nothing Then
                        .Add("@TagPaddockName", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagPaddockName", SqlDbType.VarChar).Value = strTagPaddockName
                    End If
                    ' Print sequence uses the same HasValue test as the other integers, so no
                    ' sequence number is assigned here; an empty value is stored as NULL.
                    If Not intTagPrintSequence.HasValue Then
                        .Add("@TagPrintSequence", SqlDbType.Int).Value = DBNull.Value
                    Else
                        .Add("@TagPrintSequence", SqlDbType.Int).Value = intTagPrintSequence
                    End If
                    If strTagPrintSet Is Nothing Then
                        .Add("@TagPrintSet", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagPrintSet", SqlDbType.VarChar).Value = strTagPrintSet
                    End If
                    If strTagReceipted Is Nothing Then
                        .Add("@TagReceipted", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagReceipted", SqlDbType.VarChar).Value = strTagReceipted
                    End If
                    ' SqlDbType.DateTime maps to SQL datetime, which accepts only years 1753 to
                    ' 9999 and rounds to about 3 ms. A value such as DateTime.MinValue fails when
                    ' the command runs and reaches the caller wrapped by the catch below.
                    If Not dtTagDateCreated.HasValue Then
                        .Add("@TagDateCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        .Add("@TagDateCreated", SqlDbType.DateTime).Value = dtTagDateCreated
                    End If
                    ' Time created is bound as a full DateTime on its own, with no link to the
                    ' date-created parameter, so the two columns each get whatever the caller
                    ' passes, including any date part of this value.
                    If Not dtTagTimeCreated.HasValue Then
                        .Add("@TagTimeCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        .Add("@TagTimeCreated", SqlDbType.DateTime).Value = dtTagTimeCreated
                    End If
                    If strTagUserCreated Is Nothing Then
                        .Add("@TagUserCreated", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagUserCreated", SqlDbType.VarChar).Value = strTagUserCreated
                    End If
                    If strTagGPSMappingRequired Is Nothing Then
                        .Add("@TagGPSMappingRequired", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagGPSMappingRequired", SqlDbType.VarChar).Value = strTagGPSMappingRequired
                    End If
                    If strTagGPSMappingCompleted Is Nothing Then
                        .Add("@TagGPSMappingCompleted", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        .Add("@TagGPSMappingCompleted", SqlDbType.VarChar).Value = strTagGPSMappingCompleted
                    End If
                    ' The imported date follows the same NULL rule and datetime range as the
                    ' creation dates above.
                    If Not dtTagImportedDate.HasValue Then
                        .Add("@TagImportedDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        .Add("@TagImportedDate", SqlDbType.DateTime).Value = dtTagImportedDate
                    End If
                    ' The three-state Boolean maps to a nullable bit: True stores 1, False stores
                    ' 0, and an empty Nullable stores NULL.
                    If Not blnTagSentToNav.HasValue Then
                        .Add("@TagSentToNav", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        ' This is the last parameter, so after it the collection matches every
                        ' placeholder in strSql and the command is ready to execute.
                        .Add("@TagSentToNav", SqlDbType.Bit).Value = blnTagSentToNav
                    End If
                End With
                ' ...execute the insert command...
                scInsertCommand.ExecuteNonQuery()
            End Using
        Catch exThreadEx As System.Threading.ThreadAbortException
            ' Thread aborts are caught ahead of the general handler so they are rethrown as they
            ' are instead of being wrapped. A bare Throw keeps the original stack trace.
            Throw
        Catch ex As Exception
            ' Every other failure, such as a SqlException for a duplicate key or a broken
            ' constraint, or an InvalidOperationException for a closed connection, is wrapped with
            ' the method and table named in the message. The original exception is kept as
            ' InnerException, so callers that want the SqlException details must look there rather
            ' than catch SqlException directly.
            Throw New System.ApplicationException( _
                "clsDbhTag.Insert: Error inserting record to table ""hTag"": " _
                & ex.Message, ex)
        End Try
        ' ...and return the new id.
        Return guidId
    End Function
#End Region
End Class
