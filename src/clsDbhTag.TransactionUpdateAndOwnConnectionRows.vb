' Reads and writes rows of the hTag table through SqlClient. The two Update overloads run on a
' connection and transaction supplied by the caller. One writes every column from typed arguments,
' turning Nothing into NULL; the other writes only the columns named by caller-built SqlParameter
' objects. The GetDataRow, GetDataRowLike and GetDataTable functions instead open their own
' connection from mdlDeclaration.g_strConnectionString on each call, fill a clsDthTag table, and
' return its first row or the whole table. Every method rethrows ThreadAbortException unchanged
' and wraps any other failure in an ApplicationException that carries the original as its inner
' exception.
Partial Friend NotInheritable Class clsDbhTag

    '=========================================================================
    '= hTag Update method.                                                   =
    '=========================================================================
    Friend Shared Overloads Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
                                 ByVal guidTagID As Guid,
                                 ByVal strTagTagNo As String,
                                 ByVal strTagRFiD As String,
                                 ByVal strTagARGTReferenceNo As String,
                                 ByVal strTagLocationCode As String,
                                 ByVal strTagTestModel As String,
                                 ByVal strTagPaddockNo As String,
                                 ByVal intTagSeason As Integer?,
                                 ByVal strTagLotNo As String,
                                 ByVal strTagLevel As String,
                                 ByVal intTagSubAreaNo As Integer?,
                                 ByVal intTagGroupNo As Integer?,
                                 ByVal intTagBaleNo As Integer?,
                                 ByVal intTagNoofBales As Integer?,
                                 ByVal intTagNoofCores As Integer?,
                                 ByVal dblTagTotalCoreWgt As Double?,
                                 ByVal intTagNoofBaleTags As Integer?,
                                 ByVal intTagNoofTestLabels As Integer?,
                                 ByVal strTagCancelled As String,
                                 ByVal strTagTestResult As String,
                                 ByVal strTagTestLinesGenerated As String,
                                 ByVal strTagDescription As String,
                                 ByVal strTagInspector As String,
                                 ByVal strTagScheduledInspectionDate As String,
                                 ByVal intTagGrowerNo As Integer?,
                                 ByVal strTagGrowerName As String,
                                 ByVal strTagPaddockName As String,
                                 ByVal intTagPrintSequence As Integer?,
                                 ByVal strTagPrintSet As String,
                                 ByVal strTagReceipted As String,
                                 ByVal dtTagDateCreated As Date?,
                                 ByVal dtTagTimeCreated As Date?,
                                 ByVal strTagUserCreated As String,
                                 ByVal strTagGPSMappingRequired As String,
                                 ByVal strTagGPSMappingCompleted As String,
                                 ByVal dtTagImportedDate As Date?,
                                 ByVal blnTagSentToNav As Boolean?)
        ' Overwrites every listed column of the hTag row whose TagID equals guidTagID, using the
        ' caller's connection and transaction, so the change commits or rolls back with the
        ' caller's other work; the caller must open the connection and commit or roll back.
        ' Because every column is set, a caller that wants to keep a stored value must pass that
        ' value back in, since passing Nothing stores NULL.
        Try
            Dim strSQL As String
            ' The SET list and the parameter block below must stay in step: each @name here needs
            ' one matching Parameters.Add, or the server reports an undeclared variable. Adding a
            ' column means editing the signature, this string and the parameter block together.
            ' TagID appears only in the WHERE clause, so the key itself is never changed.
            strSQL = "UPDATE [hTag] SET " & _
                     "[TagTagNo] = @TagTagNo, " &
                     "[TagRFiD] = @TagRFiD, " &
                     "[TagARGTReferenceNo] = @TagARGTReferenceNo, " &
                     "[TagLocationCode] = @TagLocationCode, " &
                     "[TagTestModel] = @TagTestModel, " &
                     "[TagPaddockNo] = @TagPaddockNo, " &
                     "[TagSeason] = @TagSeason, " & _
                     "[TagLotNo] = @TagLotNo, " &
                     "[TagLevel] = @TagLevel, " &
                     "[TagSubAreaNo] = @TagSubAreaNo, " & _
                     "[TagGroupNo] = @TagGroupNo, " & _
                     "[TagBaleNo] = @TagBaleNo, " & _
                     "[TagNoofBales] = @TagNoofBales, " & _
                     "[TagNoofCores] = @TagNoofCores, " & _
                     "[TagTotalCoreWgt] = @TagTotalCoreWgt, " & _
                     "[TagNoofBaleTags] = @TagNoofBaleTags, " & _
                     "[TagNoofTestLabels] = @TagNoofTestLabels, " & _
                     "[TagCancelled] = @TagCancelled, " &
                     "[TagTestResult] = @TagTestResult, " &
                     "[TagTestLinesGenerated] = @TagTestLinesGenerated, " &
                     "[TagDescription] = @TagDescription, " &
                     "[TagInspector] = @TagInspector, " &
                     "[TagScheduledInspectionDate] = @TagScheduledInspectionDate, " &
                     "[TagGrowerNo] = @TagGrowerNo, " & _
                     "[TagGrowerName] = @TagGrowerName, " &
                     "[TagPaddockName] = @TagPaddockName, " &
                     "[TagPrintSequence] = @TagPrintSequence, " &
                     "[TagPrintSet] = @TagPrintSet, " &
                     "[TagReceipted] = @TagReceipted, " & _
                     "[TagDateCreated] = @TagDateCreated, " &
                     "[TagTimeCreated] = @TagTimeCreated, " &
                     "[TagUserCreated] = @TagUserCreated, " &
                     "[TagGPSMappingRequired] = @TagGPSMappingRequired, " &
                     "[TagGPSMappingCompleted] = @TagGPSMappingCompleted, " &
                     "[TagImportedDate] = @TagImportedDate, " &
                     "[TagSentToNav] = @TagSentToNav " &
                     "WHERE [TagID] = @TagID"
            ' Passing stTransaction ties the command to the caller's transaction; SqlClient
            ' refuses to execute a command on a connection with a pending local transaction unless
            ' the command carries that transaction.
            Using cmdTemp As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                ' The key is typed explicitly as UniqueIdentifier, and Guid.Empty is sent as an
                ' ordinary value rather than NULL, so it matches only a row stored with that key.
                cmdTemp.Parameters.Add("@TagID", SqlDbType.UniqueIdentifier).Value = guidTagID
                ' Every reference-type argument follows this rule: Nothing is sent as DBNull.Value
                ' so the column becomes NULL, because a parameter whose Value is Nothing counts as
                ' not supplied and the command would fail. An empty string is not Nothing, so ""
                ' is stored as an empty string, not NULL.
                If strTagTagNo Is Nothing Then
                    cmdTemp.Parameters.Add("@TagTagNo", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagTagNo", SqlDbType.VarChar).Value = strTagTagNo
                End If
                If strTagRFiD Is Nothing Then
                    cmdTemp.Parameters.Add("@TagRFiD", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagRFiD", SqlDbType.VarChar).Value = strTagRFiD
                End If
                If strTagARGTReferenceNo Is Nothing Then
                    cmdTemp.Parameters.Add("@TagARGTReferenceNo", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagARGTReferenceNo", SqlDbType.VarChar).Value = strTagARGTReferenceNo
                End If
                If strTagLocationCode Is Nothing Then
                    cmdTemp.Parameters.Add("@TagLocationCode", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagLocationCode", SqlDbType.VarChar).Value = strTagLocationCode
                End If
                If strTagTestModel Is Nothing Then
                    cmdTemp.Parameters.Add("@TagTestModel", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagTestModel", SqlDbType.VarChar).Value = strTagTestModel
                End If
                If strTagPaddockNo Is Nothing Then
                    cmdTemp.Parameters.Add("@TagPaddockNo", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagPaddockNo", SqlDbType.VarChar).Value = strTagPaddockNo
                End If
                ' Nullable numeric, date and Boolean arguments are tested with HasValue instead of
                ' Is Nothing. When a value is present, the boxed underlying value is stored, so
                ' intTagSeason holding 3 sends 3, and an empty Integer? sends NULL.
                If Not intTagSeason.HasValue Then
                    cmdTemp.Parameters.Add("@TagSeason", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagSeason", SqlDbType.Int).Value = intTagSeason
                End If
                If strTagLotNo Is Nothing Then
                    cmdTemp.Parameters.Add("@TagLotNo", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagLotNo", SqlDbType.VarChar).Value = strTagLotNo
                End If
                If strTagLevel Is Nothing Then
                    cmdTemp.Parameters.Add("@TagLevel", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagLevel", SqlDbType.VarChar).Value = strTagLevel
                End If
                If Not intTagSubAreaNo.HasValue Then
                    cmdTemp.Parameters.Add("@TagSubAreaNo", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagSubAreaNo", SqlDbType.Int).Value = intTagSubAreaNo
                End If
                If Not intTagGroupNo.HasValue Then
                    cmdTemp.Parameters.Add("@TagGroupNo", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagGroupNo", SqlDbType.Int).Value = intTagGroupNo
                End If
                If Not intTagBaleNo.HasValue Then
                    cmdTemp.Parameters.Add("@TagBaleNo", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagBaleNo", SqlDbType.Int).Value = intTagBaleNo
                End If
                If Not intTagNoofBales.HasValue Then
                    cmdTemp.Parameters.Add("@TagNoofBales", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagNoofBales", SqlDbType.Int).Value = intTagNoofBales
                End If
                If Not intTagNoofCores.HasValue Then
                    cmdTemp.Parameters.Add("@TagNoofCores", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagNoofCores", SqlDbType.Int).Value = intTagNoofCores
                End If
                ' TagTotalCoreWgt is sent as SqlDbType.Float, the SQL Server eight-byte floating
                ' type, which holds a .NET Double at full precision.
                If Not dblTagTotalCoreWgt.HasValue Then
                    cmdTemp.Parameters.Add("@TagTotalCoreWgt", SqlDbType.Float).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagTotalCoreWgt", SqlDbType.Float).Value = dblTagTotalCoreWgt
                End If
                If Not intTagNoofBaleTags.HasValue Then
                    cmdTemp.Parameters.Add("@TagNoofBaleTags", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagNoofBaleTags", SqlDbType.Int).Value = intTagNoofBaleTags
                End If
                If Not intTagNoofTestLabels.HasValue Then
                    cmdTemp.Parameters.Add("@TagNoofTestLabels", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagNoofTestLabels", SqlDbType.Int).Value = intTagNoofTestLabels
                End If
                ' TagCancelled is sent as free VarChar text; this method does not restrict which
                ' values are allowed, so any such restriction must come from callers or the
                ' database.
                If strTagCancelled Is Nothing Then
                    cmdTemp.Parameters.Add("@TagCancelled", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagCancelled", SqlDbType.VarChar).Value = strTagCancelled
                End If
                If strTagTestResult Is Nothing Then
                    cmdTemp.Parameters.Add("@TagTestResult", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagTestResult", SqlDbType.VarChar).Value = strTagTestResult
                End If
                If strTagTestLinesGenerated Is Nothing Then
                    cmdTemp.Parameters.Add("@TagTestLinesGenerated", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagTestLinesGenerated", SqlDbType.VarChar).Value = strTagTestLinesGenerated
                End If
                If strTagDescription Is Nothing Then
                    cmdTemp.Parameters.Add("@TagDescription", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagDescription", SqlDbType.VarChar).Value = strTagDescription
                End If
                If strTagInspector Is Nothing Then
                    cmdTemp.Parameters.Add("@TagInspector", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagInspector", SqlDbType.VarChar).Value = strTagInspector
                End If
                ' The scheduled inspection date is passed as VarChar text rather than DateTime,
                ' unlike TagDateCreated, so whatever string format the caller uses is written as
                ' is, with no date parsing or validation here.
                If strTagScheduledInspectionDate Is Nothing Then
                    cmdTemp.Parameters.Add("@TagScheduledInspectionDate", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagScheduledInspectionDate", SqlDbType.VarChar).Value = strTagScheduledInspectionDate
                End If
                If Not intTagGrowerNo.HasValue Then
                    cmdTemp.Parameters.Add("@TagGrowerNo", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagGrowerNo", SqlDbType.Int).Value = intTagGrowerNo
                End If
                ' The grower and paddock names are written independently of TagGrowerNo and
                ' TagPaddockNo; nothing here checks that a name agrees with its number.
                If strTagGrowerName Is Nothing Then
                    cmdTemp.Parameters.Add("@TagGrowerName", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagGrowerName", SqlDbType.VarChar).Value = strTagGrowerName
                End If
                If strTagPaddockName Is Nothing Then
                    cmdTemp.Parameters.Add("@TagPaddockName", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagPaddockName", SqlDbType.VarChar).Value = strTagPaddockName
                End If
                If Not intTagPrintSequence.HasValue Then
                    cmdTemp.Parameters.Add("@TagPrintSequence", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagPrintSequence", SqlDbType.Int).Value = intTagPrintSequence
                End If
                If strTagPrintSet Is Nothing Then
                    cmdTemp.Parameters.Add("@TagPrintSet", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagPrintSet", SqlDbType.VarChar).Value = strTagPrintSet
                End If
                If strTagReceipted Is Nothing Then
                    cmdTemp.Parameters.Add("@TagReceipted", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagReceipted", SqlDbType.VarChar).Value = strTagReceipted
                End If
                ' SqlDbType.DateTime has a narrower range than .NET Date, so a value such as
                ' Date.MinValue fails when the command runs, and that failure reaches the caller
                ' through the catch below.
                If Not dtTagDateCreated.HasValue Then
                    cmdTemp.Parameters.Add("@TagDateCreated", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagDateCreated", SqlDbType.DateTime).Value = dtTagDateCreated
                End If
                If Not dtTagTimeCreated.HasValue Then
                    cmdTemp.Parameters.Add("@TagTimeCreated", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagTimeCreated", SqlDbType.DateTime).Value = dtTagTimeCreated
                End If
                ' The creator fields are overwritten like every other column, so an update that
                ' passes Nothing for TagUserCreated or the creation date and time clears the
                ' record of who created the row and when.
                If strTagUserCreated Is Nothing Then
                    cmdTemp.Parameters.Add("@TagUserCreated", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagUserCreated", SqlDbType.VarChar).Value = strTagUserCreated
                End If
                If strTagGPSMappingRequired Is Nothing Then
                    cmdTemp.Parameters.Add("@TagGPSMappingRequired", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagGPSMappingRequired", SqlDbType.VarChar).Value = strTagGPSMappingRequired
                End If
                If strTagGPSMappingCompleted Is Nothing Then
                    cmdTemp.Parameters.Add("@TagGPSMappingCompleted", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagGPSMappingCompleted", SqlDbType.VarChar).Value = strTagGPSMappingCompleted
                End If
                If Not dtTagImportedDate.HasValue Then
                    cmdTemp.Parameters.Add("@TagImportedDate", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagImportedDate", SqlDbType.DateTime).Value = dtTagImportedDate
                End If
                ' TagSentToNav is a Bit, with True and False sent as 1 and 0; an empty Boolean?
                ' leaves the column NULL, so readers can meet three states.
                If Not blnTagSentToNav.HasValue Then
                    cmdTemp.Parameters.Add("@TagSentToNav", SqlDbType.Bit).Value = DBNull.Value
                Else
                    cmdTemp.Parameters.Add("@TagSentToNav", SqlDbType.Bit).Value = blnTagSentToNav
                End If
                ' The affected-row count is discarded. If no row has guidTagID, nothing changes
                ' and no error is raised, so callers that must know the row existed have to check
                ' that themselves.
                cmdTemp.ExecuteNonQuery()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            ' Rethrown untouched so a thread abort is not reported as a data error; the runtime
            ' re-raises this exception at the end of a catch block anyway.
            Throw
        Catch ex As System.Exception
            ' Any other failure, such as a closed connection, a value conversion or a constraint
            ' violation, is wrapped with the method name and table, with the original kept as
            ' InnerException. No rollback happens here, so the caller decides what to do with its
            ' transaction.
            Throw New System.ApplicationException("clsDbhTag.Update: " & _
                                                  "Error updating record in table ""hTag"": " & _
                                                  ex.Message, ex)
        End Try
    End Sub

    '=========================================================================
    '= hTag Update method.                                                   =
    '=========================================================================
    Friend Shared Overloads Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
                                 ByVal guidTagID As Guid,
                                 ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        ' Writes only the columns the caller names, again on the caller's connection and
        ' transaction. Each parameter name without its leading '@' is used as the hTag column
        ' name, so passing @TagLotNo with value "L7" and @TagReceipted with value "Y" builds
        ' UPDATE [hTag] SET [TagLotNo] = @TagLotNo, [TagReceipted] = @TagReceipted WHERE [TagID] =
        ' @TagID.
        Dim strSQL As String
        ' Collects one "[column] = @name" fragment per parameter, in the order the parameters were
        ' passed, for joining with commas into the SET list.
        Dim strSetSQL As New List(Of String)
        ' The caller's SqlParameter objects are added to this command's collection, and a
        ' SqlParameter can belong to only one collection at a time, so each call needs freshly
        ' created parameter objects.
        Try
            ' Parameter names become part of the SQL text itself, not just placeholders, so they
            ' must be real hTag column names prefixed with '@'. A name that is not a column is
            ' caught only by the server when the statement runs.
            For Each spThis As System.Data.SqlClient.SqlParameter In aspParams
                ' This throw happens inside the Try, so the caller receives it wrapped by the
                ' catch below, for example "clsDbhTag.Update: Error updating record in table
                ' "hTag": Parameter name missing leading '@'. Parameter: TagLotNo". Nothing is
                ' executed in that case.
                If Not spThis.ParameterName.StartsWith("@") Then
                    '- should we throw an error, or just assume that we are being given the column name?
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                                          spThis.ParameterName)
                End If
                '- add parameter to the list being used to set values
                strSetSQL.Add( _
                    "[" & spThis.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & _
                    spThis.ParameterName)
            Next

            '- build the SQL statement
            strSQL = "" & _
                "UPDATE [hTag] SET " & _
                String.Join(", ", strSetSQL.ToArray) & " " & _
                "WHERE [TagID] = @TagID"

            '- create the command
            Using cmdTemp As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                '- add required parameters
                cmdTemp.Parameters.Add("@TagID", SqlDbType.UniqueIdentifier).Value = guidTagID
                '- now add the parameters passed in by the calling code
                cmdTemp.Parameters.AddRange(aspParams)
                '- now run the command, ignoring the returned result
                cmdTemp.ExecuteNonQuery()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As System.Exception
            ' With an empty ParamArray the SET list is empty, so the statement cannot be parsed;
            ' that server error arrives here and is wrapped like any other failure.
            Throw New System.ApplicationException("clsDbhTag.Update: " & _
                                                  "Error updating record in table ""hTag"": " & _
                                                  ex.Message, ex)
        End Try
    End Sub

    '=========================================================================
    '= hTag.GetDataRow method.                                                =
    '=========================================================================
    Friend Shared Function GetDataRow() As clsDbhTag.clsDrhTag
        ' Starts as Nothing so that an empty result returns Nothing rather than a row; callers
        ' must test for Nothing before reading columns.
        Dim drTemp As clsDbhTag.clsDrhTag = Nothing
        Try
            Dim strSQL As String
            ' There is no WHERE and no ORDER BY, so every row is fetched into memory and the first
            ' row the server happens to return is kept. SQL does not fix which row that is, so
            ' this overload gives a predictable answer only when the table holds at most one row.
            strSQL = "SELECT [TagID], " & _
                     "[TagTagNo], " & _
                     "[TagRFiD], " & _
                     "[TagARGTReferenceNo], " & _
                     "[TagLocationCode], " & _
                     "[TagTestModel], " & _
                     "[TagPaddockNo], " & _
                     "[TagSeason], " & _
                     "[TagLotNo], " & _
                     "[TagLevel], " & _
                     "[TagSubAreaNo], " & _
                     "[TagGroupNo], " & _
                     "[TagBaleNo], " & _
                     "[TagNoofBales], " & _
                     "[TagNoofCores], " & _
                     "[TagTotalCoreWgt], " & _
                     "[TagNoofBaleTags], " & _
                     "[TagNoofTestLabels], " & _
                     "[TagCancelled], " & _
                     "[TagTestResult], " & _
                     "[TagTestLinesGenerated], " & _
                     "[TagDescription], " & _
                     "[TagInspector], " & _
                     "[TagScheduledInspectionDate], " & _
                     "[TagGrowerNo], " & _
                     "[TagGrowerName], " & _
                     "[TagPaddockName], " & _
                     "[TagPrintSequence], " & _
                     "[TagPrintSet], " & _
                     "[TagReceipted], " & _
                     "[TagDateCreated], " & _
                     "[TagTimeCreated], " & _
                     "[TagUserCreated], " & _
                     "[TagGPSMappingRequired], " & _
                     "[TagGPSMappingCompleted], " & _
                     "[TagImportedDate], " & _
                     "[TagSentToNav] " & _
                     "FROM [hTag]"
            ' Each call opens and disposes its own connection, independent of any transaction a
            ' caller holds for Update. Under the default read-committed isolation, this read
            ' therefore does not see changes the caller has not yet committed.
            Using scConnection As New System.Data.SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                scConnection.Open()
                Using cmdTemp As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    Using daTemp As New System.Data.SqlClient.SqlDataAdapter(cmdTemp)
                        Using dtTemp As New clsDbhTag.clsDthTag
                            daTemp.Fill(dtTemp)
                            '- there should only be a single row being returned
                            If dtTemp.Rows.Count > 0 Then
                                ' Only the first row is kept; if the result holds more than one
                                ' row, the rest are dropped without any error.
                                drTemp = dtTemp.Rows.Item(0)
                            End If
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As System.Exception
            Throw New System.ApplicationException("clsDbhTag.GetDataRow: " & _
                                                  "Error retrieving data from table ""hTag"": " & _
                                                  ex.Message, ex)
        End Try
        ' Returns either the first row or Nothing; an exception never reaches this line, because
        ' both catches rethrow.
        Return drTemp
    End Function

    '=========================================================================
    '= hTag.GetDataRow method.                                               =
    '=========================================================================
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDbhTag.clsDrhTag
        ' Returns the first hTag row whose columns equal every supplied parameter, or Nothing when
        ' none match. With no parameters, strWhereSQL stays empty, no WHERE is added, and the call
        ' behaves like the parameterless overload.
        Dim drTemp As clsDbhTag.clsDrhTag = Nothing
        Try
            Dim strSQL As String
            Dim spThis As System.Data.SqlClient.SqlParameter
            Dim strWhereSQL As New List(Of String)
            strSQL = "SELECT [TagID], " & _
                     "[TagTagNo], " & _
                     "[TagRFiD], " & _
                     "[TagARGTReferenceNo], " & _
                     "[TagLocationCode], " & _
                     "[TagTestModel], " & _
                     "[TagPaddockNo], " & _
                     "[TagSeason], " & _
                     "[TagLotNo], " & _
                     "[TagLevel], " & _
                     "[TagSubAreaNo], " & _
                     "[TagGroupNo], " & _
                     "[TagBaleNo], " & _
                     "[TagNoofBales], " & _
                     "[TagNoofCores], " & _
                     "[TagTotalCoreWgt], " & _
                     "[TagNoofBaleTags], " & _
                     "[TagNoofTestLabels], " & _
                     "[TagCancelled], " & _
                     "[TagTestResult], " & _
                     "[TagTestLinesGenerated], " & _
                     "[TagDescription], " & _
                     "[TagInspector], " & _
                     "[TagScheduledInspectionDate], " & _
                     "[TagGrowerNo], " & _
                     "[TagGrowerName], " & _
                     "[TagPaddockName], " & _
                     "[TagPrintSequence], " & _
                     "[TagPrintSet], " & _
                     "[TagReceipted], " & _
                     "[TagDateCreated], " & _
                     "[TagTimeCreated], " & _
                     "[TagUserCreated], " & _
                     "[TagGPSMappingRequired], " & _
                     "[TagGPSMappingCompleted], " & _
                     "[TagImportedDate], " & _
                     "[TagSentToNav] " & _
                     "FROM [hTag]"
            ' Each name serves both as column and as placeholder: @TagGrowerNo with value 12 and
            ' @TagSeason with value 3 give WHERE [TagGrowerNo] = @TagGrowerNo AND [TagSeason] =
            ' @TagSeason.
            For Each spThis In aspParams
                '- if the parameter doesn't begin with a '@', throw an error
                If Not spThis.ParameterName.StartsWith("@") Then
                    ' Thrown inside the Try, so it reaches the caller wrapped with the
                    ' "clsDbhTag.GetDataRow:" prefix, and no query is run.
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                                          spThis.ParameterName)
                End If
                '- add parameter name to the "where" SQL
                strWhereSQL.Add( _
                    "[" & spThis.ParameterName.Trim(New Char() {"@"c}) & "] = " & _
                    spThis.ParameterName)
            Next

            '- if we have a "where" SQL parameter, add it
            If strWhereSQL.Count > 0 Then
                ' Conditions are joined with AND, so each added parameter can only narrow the
                ' match. A parameter whose value is DBNull produces "= NULL", which matches no row
                ' under the default ANSI_NULLS setting, so this overload cannot find rows where a
                ' column is NULL.
                strSQL = strSQL & " WHERE " & _
                    Join(strWhereSQL.ToArray, " AND ")
            End If

            '- using a connection to the database
            Using scConnection As New System.Data.SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                ' The connection is opened before Fill; because it is already open, Fill leaves it
                ' open, and the Using block disposes it when the query is done.
                scConnection.Open()
                '- create the command object
                Using cmdTemp As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    '- add the parameters
                    cmdTemp.Parameters.AddRange(aspParams)
                    '- wrap the command into a data adaptor that will fill a table object
                    Using daTemp As New System.Data.SqlClient.SqlDataAdapter(cmdTemp)
                        '- create a table object
                        Using dtTemp As New clsDbhTag.clsDthTag
                            '- fill the table from the data adaptor
                            daTemp.Fill(dtTemp)
                            '- as long as we have at least one row, we'll return the first one
                            If dtTemp.Rows.Count > 0 Then
                                ' Without ORDER BY, when several rows match, which one comes first
                                ' is decided by the server.
                                drTemp = dtTemp.Rows.Item(0)
                            End If
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As System.Exception
            Throw New System.ApplicationException("clsDbhTag.GetDataRow: " & _
                                                  "Error retrieving data from table ""hTag"": " & _
                                                  ex.Message, ex)
        End Try
        Return drTemp
    End Function

    '=========================================================================
    '= hTag.GetDataRowLike method.                                           =
    '=========================================================================
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDbhTag.clsDrhTag
        ' Works like GetDataRow with parameters, except that string-valued parameters are compared
        ' with LIKE. The caller therefore supplies any wildcards: @TagGrowerName with value
        ' "North%" matches names starting with North, while a string with no % or _ matches only
        ' equal text. Returns the first match or Nothing.
        Dim drTemp As clsDbhTag.clsDrhTag = Nothing
        Try
            Dim strSQL As String
            Dim spThis As System.Data.SqlClient.SqlParameter
            Dim strWhereSQL As New List(Of String)
            strSQL = "SELECT [TagID], " & _
                     "[TagTagNo], " & _
                     "[TagRFiD], " & _
                     "[TagARGTReferenceNo], " & _
                     "[TagLocationCode], " & _
                     "[TagTestModel], " & _
                     "[TagPaddockNo], " & _
                     "[TagSeason], " & _
                     "[TagLotNo], " & _
                     "[TagLevel], " & _
                     "[TagSubAreaNo], " & _
                     "[TagGroupNo], " & _
                     "[TagBaleNo], " & _
                     "[TagNoofBales], " & _
                     "[TagNoofCores], " & _
                     "[TagTotalCoreWgt], " & _
                     "[TagNoofBaleTags], " & _
                     "[TagNoofTestLabels], " & _
                     "[TagCancelled], " & _
                     "[TagTestResult], " & _
                     "[TagTestLinesGenerated], " & _
                     "[TagDescription], " & _
                     "[TagInspector], " & _
                     "[TagScheduledInspectionDate], " & _
                     "[TagGrowerNo], " & _
                     "[TagGrowerName], " & _
                     "[TagPaddockName], " & _
                     "[TagPrintSequence], " & _
                     "[TagPrintSet], " & _
                     "[TagReceipted], " & _
                     "[TagDateCreated], " & _
                     "[TagTimeCreated], " & _
                     "[TagUserCreated], " & _
                     "[TagGPSMappingRequired], " & _
                     "[TagGPSMappingCompleted], " & _
                     "[TagImportedDate], " & _
                     "[TagSentToNav] " & _
                     "FROM [hTag]"
            ' Each parameter picks its operator from the runtime type of its Value, not from its
            ' SqlDbType: a String gives LIKE, while an Integer, Date, DBNull or Nothing value
            ' gives "=".
            For Each spThis In aspParams
                '- if the parameter doesn't begin with a '@', throw an error
                If Not spThis.ParameterName.StartsWith("@") Then
                    ' Thrown inside the Try, so the caller receives it wrapped in the
                    ' ApplicationException built by the catch below, and no query is run.
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                                          spThis.ParameterName)
                End If
                '- if the parameter's value is a string, then assume a "LIKE" rather than a "="
                If TypeOf spThis.Value Is String Then
                    '- add parameter name to the "where" SQL
                    strWhereSQL.Add( _
                        "[" & spThis.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & _
                        spThis.ParameterName)
                Else
                    '- add parameter name to the "where" SQL
                    strWhereSQL.Add( _
                        "[" & spThis.ParameterName.Trim(New Char() {"@"c}) & "] = " & _
                        spThis.ParameterName)
                End If
            Next

            '- if we have a "where" SQL parameter, add it
            If strWhereSQL.Count > 0 Then
                ' For example, @TagLotNo with value "L%" and @TagSeason with value 3 give WHERE
                ' [TagLotNo] LIKE @TagLotNo AND [TagSeason] = @TagSeason. A % or _ inside a
                ' searched string is also a wildcard, so text containing them can match more rows
                ' than the literal text alone.
                strSQL = strSQL & " WHERE " & _
                    Join(strWhereSQL.ToArray, " AND ")
            End If

            '- using a connection to the database
            Using scConnection As New System.Data.SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                scConnection.Open()
                '- create the command object
                Using cmdTemp As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    '- add the parameters
                    cmdTemp.Parameters.AddRange(aspParams)
                    '- wrap the command into a data adaptor that will fill a table object
                    Using daTemp As New System.Data.SqlClient.SqlDataAdapter(cmdTemp)
                        '- create a table object
                        Using dtTemp As New clsDbhTag.clsDthTag
                            '- fill the table from the data adaptor
                            daTemp.Fill(dtTemp)
                            '- as long as we have at least one row, we'll return the first one
                            If dtTemp.Rows.Count > 0 Then
                                ' With wildcards, several rows can easily match, and since there
                                ' is no ORDER BY, the one returned depends on the order the server
                                ' yields.
                                drTemp = dtTemp.Rows.Item(0)
                            End If
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As System.Exception
            Throw New System.ApplicationException("clsDbhTag.GetDataRow: " & _
                                                  "Error retrieving data from table ""hTag"": " & _
                                                  ex.Message, ex)
        End Try
        Return drTemp
    End Function

    '=========================================================================
    '= hTag.GetDataRow method.                                                =
    '=========================================================================
    Friend Shared Function GetDataRow(ByVal guidTagID As Guid) As clsDbhTag.clsDrhTag
        ' Looks up one row by its TagID key, returning the row or Nothing when no row has that
        ' key. It reads through a fresh connection, so under default isolation a row written in a
        ' caller's uncommitted transaction is not found.
        Dim drTemp As clsDbhTag.clsDrhTag = Nothing
        Try
            Dim strSQL As String
            strSQL = "SELECT [TagID], " & _
                     "[TagTagNo], " & _
                     "[TagRFiD], " & _
                     "[TagARGTReferenceNo], " & _
                     "[TagLocationCode], " & _
                     "[TagTestModel], " & _
                     "[TagPaddockNo], " & _
                     "[TagSeason], " & _
                     "[TagLotNo], " & _
                     "[TagLevel], " & _
                     "[TagSubAreaNo], " & _
                     "[TagGroupNo], " & _
                     "[TagBaleNo], " & _
                     "[TagNoofBales], " & _
                     "[TagNoofCores], " & _
                     "[TagTotalCoreWgt], " & _
                     "[TagNoofBaleTags], " & _
                     "[TagNoofTestLabels], " & _
                     "[TagCancelled], " & _
                     "[TagTestResult], " & _
                     "[TagTestLinesGenerated], " & _
                     "[TagDescription], " & _
                     "[TagInspector], " & _
                     "[TagScheduledInspectionDate], " & _
                     "[TagGrowerNo], " & _
                     "[TagGrowerName], " & _
                     "[TagPaddockName], " & _
                     "[TagPrintSequence], " & _
                     "[TagPrintSet], " & _
                     "[TagReceipted], " & _
                     "[TagDateCreated], " & _
                     "[TagTimeCreated], " & _
                     "[TagUserCreated], " & _
                     "[TagGPSMappingRequired], " & _
                     "[TagGPSMappingCompleted], " & _
                     "[TagImportedDate], " & _
                     "[TagSentToNav] " & _
                     "FROM [hTag] " & _
                     "WHERE [TagID] = @TagID"
            Using scConnection As New System.Data.SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                scConnection.Open()
                Using cmdTemp As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    ' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid, matching the
                    ' explicitly typed @TagID used by Update.
                    cmdTemp.Parameters.AddWithValue("@TagID", guidTagID)
                    Using daTemp As New System.Data.SqlClient.SqlDataAdapter(cmdTemp)
                        Using dtTemp As New clsDbhTag.clsDthTag
                            daTemp.Fill(dtTemp)
                            '- there should only be a single row being returned
                            If dtTemp.Rows.Count > 0 Then
                                drTemp = dtTemp.Rows.Item(0)
                            End If
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As System.Exception
            Throw New System.ApplicationException("clsDbhTag.GetDataRow: " & _
                                                  "Error retrieving data from table ""hTag"": " & _
                                                  ex.Message, ex)
        End Try
        Return drTemp
    End Function

    '=========================================================================
    '= hTag.GetDataTable method.                                              =
    '=========================================================================
    Friend Shared Overloads Function GetDataTable() As clsDbhTag.clsDthTag
        ' Left unassigned here and set only inside the Using blocks. Any failure before or during
        ' Fill leaves through the catches below, so the Return is reached only after the table has
        ' been created and filled.
        Dim dtTemp As clsDbhTag.clsDthTag
        Try
            Dim strSQL As String
            ' Uses the same column list as GetDataRow with no filter, but keeps every row. A table
            ' with no rows comes back as an empty table, never Nothing.
            strSQL = "SELECT [TagID], " & _
                     "[TagTagNo], " & _
                     "[TagRFiD], " & _
                     "[TagARGTReferenceNo], " & _
                     "[TagLocationCode], " & _
                     "[TagTestModel], " & _
                     "[TagPaddockNo], " & _
                     "[TagSeason], " & _
                     "[TagLotNo], " & _
                     "[TagLevel], " & _
                     "[TagSubAreaNo], " & _
                     "[TagGroupNo], " & _
                     "[TagBaleNo], " & _
                     "[TagNoofBales], " & _
                     "[TagNoofCores], " & _
                     "[TagTotalCoreWgt], " & _
                     "[TagNoofBaleTags], " & _
                     "[TagNoofTestLabels], " & _
                     "[TagCancelled], " & _
                     "[TagTestResult], " & _
                     "[TagTestLinesGenerated], " & _
                     "[TagDescription], " & _
                     "[TagInspector], " & _
                     "[TagScheduledInspectionDate], " & _
                     "[TagGrowerNo], " & _
                     "[TagGrowerName], " & _
                     "[TagPaddockName], " & _
                     "[TagPrintSequence], " & _
                     "[TagPrintSet], " & _
                     "[TagReceipted], " & _
                     "[TagDateCreated], " & _
                     "[TagTimeCreated], " & _
                     "[TagUserCreated], " & _
                     "[TagGPSMappingRequired], " & _
                     "[TagGPSMappingCompleted], " & _
                     "[TagImportedDate], " & _
                     "[TagSentToNav] " & _
                     "FROM [hTag]"
            '- as we need to return a table, we cannot make use of the using block,
            '- as that will dispose of the table.
            Using scConnection As New System.Data.SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                ' The connection lives only for this call, while the filled table outlives it.
                ' Changes made to the returned table stay in memory, since nothing here writes
                ' them back to hTag.
                scConnection.Open()
                Using cmdTemp As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    Using daTemp As New System.Data.SqlClient.SqlDataAdapter(cmdTemp)
                        '- create a new empty table
                        dtTemp = New clsDbhTag.clsDthTag
                        '- fill the table
                        daTemp.Fill(dtTemp)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As System.Exception
            Throw New System.ApplicationException("clsDbhTag.GetDataTable: " & _
                                                  "Error retrieving data from table ""hTag"": " & _
                                                  ex.Message, ex)
        End Try
        ' The caller owns the returned table and is responsible for disposing of it when finished.
        Return dtTemp
    End Function

End Class
