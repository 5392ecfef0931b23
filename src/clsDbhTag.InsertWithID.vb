' Inserts one row into the hTag table, with the caller supplying the TagID value instead of the
' database generating it. The single method builds a parameterised INSERT that lists all 37
' columns. It opens a fresh connection from the shared g_strConnectionString, binds one typed
' parameter per column, and turns each Nothing argument into a database NULL. It runs the
' statement once. Any failure other than a thread abort is rethrown as an ApplicationException
' that names the table and keeps the original error as its inner exception.
#Region "Imports"

Imports System.Data.SqlClient

#End Region

Partial Friend NotInheritable Class clsDbhTag

#Region "Table Interface"

    ''' <summary>
    ''' Takes one argument per hTag column, in the same order as the column list below.
    ''' Reference-type strings and Nullable value types may be Nothing, and each one that is becomes
    ''' NULL in the new row. guidTagID is a Guid structure, so it always carries a value. The method
    ''' returns nothing and signals failure only by throwing. Each call uses its own connection and
    ''' command, so the method keeps no state between calls.
    ''' </summary>
    Friend Shared Overloads Sub Insert(ByVal guidTagID As Guid, _
                           ByVal strTagTagNo As String, _
                           ByVal strTagRFiD As String, _
                           ByVal strTagARGTReferenceNo As String, _
                           ByVal strTagLocationCode As String, _
                           ByVal strTagTestModel As String, _
                           ByVal strTagPaddockNo As String, _
                           ByVal intTagSeason As Nullable(Of Integer), _
                           ByVal strTagLotNo As String, _
                           ByVal strTagLevel As String, _
                           ByVal intTagSubAreaNo As Nullable(Of Integer), _
                           ByVal intTagGroupNo As Nullable(Of Integer), _
                           ByVal intTagBaleNo As Nullable(Of Integer), _
                           ByVal intTagNoofBales As Nullable(Of Integer), _
                           ByVal intTagNoofCores As Nullable(Of Integer), _
                           ByVal dblTagTotalCoreWgt As Nullable(Of Double), _
                           ByVal intTagNoofBaleTags As Nullable(Of Integer), _
                           ByVal intTagNoofTestLabels As Nullable(Of Integer), _
                           ByVal strTagCancelled As String, _
                           ByVal strTagTestResult As String, _
                           ByVal strTagTestLinesGenerated As String, _
                           ByVal strTagDescription As String, _
                           ByVal strTagInspector As String, _
                           ByVal strTagScheduledInspectionDate As String, _
                           ByVal intTagGrowerNo As Nullable(Of Integer), _
                           ByVal strTagGrowerName As String, _
                           ByVal strTagPaddockName As String, _
                           ByVal intTagPrintSequence As Nullable(Of Integer), _
                           ByVal strTagPrintSet As String, _
                           ByVal strTagReceipted As String, _
                           ByVal dtTagDateCreated As Nullable(Of Date), _
                           ByVal dtTagTimeCreated As Nullable(Of Date), _
                           ByVal strTagUserCreated As String, _
                           ByVal strTagGPSMappingRequired As String, _
                           ByVal strTagGPSMappingCompleted As String, _
                           ByVal dtTagImportedDate As Nullable(Of Date), _
                           ByVal blnTagSentToNav As Nullable(Of Boolean))

        ' The column names and the @ placeholders must stay paired one-for-one. SqlClient binds
        ' parameters by name, not by position. If a placeholder has no matching Parameters.Add
        ' further down, the statement fails when it executes, and that failure reaches the caller
        ' as the wrapped ApplicationException. When a column is added, it needs an entry in the
        ' column list, the VALUES list and the parameter block.
        Dim strSQLString As String

        ' Insert row
        strSQLString = "INSERT INTO [hTag] " & _
                       "([TagID], " & _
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
                       "[TagSentToNav]) " & _
                       "VALUES " & _
                       "(@TagID, " & _
                       "@TagTagNo, " & _
                       "@TagRFiD, " & _
                       "@TagARGTReferenceNo, " & _
                       "@TagLocationCode, " & _
                       "@TagTestModel, " & _
                       "@TagPaddockNo, " & _
                       "@TagSeason, " & _
                       "@TagLotNo, " & _
                       "@TagLevel, " & _
                       "@TagSubAreaNo, " & _
                       "@TagGroupNo, " & _
                       "@TagBaleNo, " & _
                       "@TagNoofBales, " & _
                       "@TagNoofCores, " & _
                       "@TagTotalCoreWgt, " & _
                       "@TagNoofBaleTags, " & _
                       "@TagNoofTestLabels, " & _
                       "@TagCancelled, " & _
                       "@TagTestResult, " & _
                       "@TagTestLinesGenerated, " & _
                       "@TagDescription, " & _
                       "@TagInspector, " & _
                       "@TagScheduledInspectionDate, " & _
                       "@TagGrowerNo, " & _
                       "@TagGrowerName, " & _
                       "@TagPaddockName, " & _
                       "@TagPrintSequence, " & _
                       "@TagPrintSet, " & _
                       "@TagReceipted, " & _
                       "@TagDateCreated, " & _
                       "@TagTimeCreated, " & _
                       "@TagUserCreated, " & _
                       "@TagGPSMappingRequired, " & _
                       "@TagGPSMappingCompleted, " & _
                       "@TagImportedDate, " & _
                       "@TagSentToNav)"

        ' The whole connect, bind and execute sequence sits inside the Try, so a failure in any of
        ' those steps goes through the same catch handling below.
        Try

            ' A new connection is created for this one insert and disposed when the Using block
            ' ends, even if an exception is thrown part way through. No transaction is opened, so
            ' the single INSERT commits on its own.
            Using cnn As New SqlConnection(g_strConnectionString)
                ' The connection must be open before ExecuteNonQuery runs. Opening it before the
                ' parameters are bound means a connection failure is reported before any binding
                ' work is done.
                cnn.Open()
                ' The command is tied to the open connection and disposed at the end of its own
                ' Using block. That block closes before the connection's block, so the command is
                ' released first.
                Using cmdInsert As New SqlCommand(strSQLString, cnn)

                    ' TagID is bound without a Nothing check because a Guid cannot be Nothing. The
                    ' value the caller passes is written as the row's identifier exactly as given.
                    cmdInsert.Parameters.Add("@TagID", SqlDbType.UniqueIdentifier).Value = guidTagID

                    ' Every string column follows this pattern. A Nothing argument is bound as
                    ' DBNull.Value, because ADO.NET needs DBNull rather than Nothing to send a SQL
                    ' NULL. Any other string is sent as VarChar. No Size is set, so SqlClient
                    ' takes the length from the value itself. A value longer than the column
                    ' allows is rejected by the server and comes back through the catch.
                    If strTagTagNo Is Nothing Then
                        cmdInsert.Parameters.Add("@TagTagNo", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagTagNo", SqlDbType.VarChar).Value = strTagTagNo
                    End If

                    If strTagRFiD Is Nothing Then
                        cmdInsert.Parameters.Add("@TagRFiD", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagRFiD", SqlDbType.VarChar).Value = strTagRFiD
                    End If

                    If strTagARGTReferenceNo Is Nothing Then
                        cmdInsert.Parameters.Add("@TagARGTReferenceNo", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagARGTReferenceNo", SqlDbType.VarChar).Value = strTagARGTReferenceNo
                    End If

                    If strTagLocationCode Is Nothing Then
                        cmdInsert.Parameters.Add("@TagLocationCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagLocationCode", SqlDbType.VarChar).Value = strTagLocationCode
                    End If

                    If strTagTestModel Is Nothing Then
                        cmdInsert.Parameters.Add("@TagTestModel", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagTestModel", SqlDbType.VarChar).Value = strTagTestModel
                    End If

                    If strTagPaddockNo Is Nothing Then
                        cmdInsert.Parameters.Add("@TagPaddockNo", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagPaddockNo", SqlDbType.VarChar).Value = strTagPaddockNo
                    End If

                    ' Nullable(Of Integer) arguments are tested with Is Nothing, which is true
                    ' when the Nullable has no value. For example, intTagSubAreaNo = Nothing binds
                    ' NULL. intTagSubAreaNo = 3 boxes to the Integer 3 and is sent as SQL int 3.
                    If intTagSeason Is Nothing Then
                        cmdInsert.Parameters.Add("@TagSeason", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagSeason", SqlDbType.Int).Value = intTagSeason
                    End If

                    If strTagLotNo Is Nothing Then
                        cmdInsert.Parameters.Add("@TagLotNo", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagLotNo", SqlDbType.VarChar).Value = strTagLotNo
                    End If

                    If strTagLevel Is Nothing Then
                        cmdInsert.Parameters.Add("@TagLevel", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagLevel", SqlDbType.VarChar).Value = strTagLevel
                    End If

                    If intTagSubAreaNo Is Nothing Then
                        cmdInsert.Parameters.Add("@TagSubAreaNo", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagSubAreaNo", SqlDbType.Int).Value = intTagSubAreaNo
                    End If

                    If intTagGroupNo Is Nothing Then
                        cmdInsert.Parameters.Add("@TagGroupNo", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagGroupNo", SqlDbType.Int).Value = intTagGroupNo
                    End If

                    If intTagBaleNo Is Nothing Then
                        cmdInsert.Parameters.Add("@TagBaleNo", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagBaleNo", SqlDbType.Int).Value = intTagBaleNo
                    End If

                    If intTagNoofBales Is Nothing Then
                        cmdInsert.Parameters.Add("@TagNoofBales", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagNoofBales", SqlDbType.Int).Value = intTagNoofBales
                    End If

                    If intTagNoofCores Is Nothing Then
                        cmdInsert.Parameters.Add("@TagNoofCores", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagNoofCores", SqlDbType.Int).Value = intTagNoofCores
                    End If

                    ' SqlDbType.Float is the SQL 64-bit float, the same width as a .NET Double.
                    ' The core weight therefore reaches the column without being narrowed. A
                    ' missing weight is stored as NULL rather than 0.
                    If dblTagTotalCoreWgt Is Nothing Then
                        cmdInsert.Parameters.Add("@TagTotalCoreWgt", SqlDbType.Float).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagTotalCoreWgt", SqlDbType.Float).Value = dblTagTotalCoreWgt
                    End If

                    ' Like the other count columns, this one stores NULL when no count is
                    ' supplied. A NULL here stays distinct from an explicit count of 0.
                    If intTagNoofBaleTags Is Nothing Then
                        cmdInsert.Parameters.Add("@TagNoofBaleTags", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagNoofBaleTags", SqlDbType.Int).Value = intTagNoofBaleTags
                    End If

                    If intTagNoofTestLabels Is Nothing Then
                        cmdInsert.Parameters.Add("@TagNoofTestLabels", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagNoofTestLabels", SqlDbType.Int).Value = intTagNoofTestLabels
                    End If

                    If strTagCancelled Is Nothing Then
                        cmdInsert.Parameters.Add("@TagCancelled", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagCancelled", SqlDbType.VarChar).Value = strTagCancelled
                    End If

                    If strTagTestResult Is Nothing Then
                        cmdInsert.Parameters.Add("@TagTestResult", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagTestResult", SqlDbType.VarChar).Value = strTagTestResult
                    End If

                    If strTagTestLinesGenerated Is Nothing Then
                        cmdInsert.Parameters.Add("@TagTestLinesGenerated", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagTestLinesGenerated", SqlDbType.VarChar).Value = strTagTestLinesGenerated
                    End If

                    If strTagDescription Is Nothing Then
                        cmdInsert.Parameters.Add("@TagDescription", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagDescription", SqlDbType.VarChar).Value = strTagDescription
                    End If

                    If strTagInspector Is Nothing Then
                        cmdInsert.Parameters.Add("@TagInspector", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagInspector", SqlDbType.VarChar).Value = strTagInspector
                    End If

                    ' The scheduled inspection date is bound as VarChar text, not DateTime.
                    ' Whatever string the caller passes is stored as written, with no parsing or
                    ' date validation at this point.
                    If strTagScheduledInspectionDate Is Nothing Then
                        cmdInsert.Parameters.Add("@TagScheduledInspectionDate", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagScheduledInspectionDate", SqlDbType.VarChar).Value = strTagScheduledInspectionDate
                    End If

                    ' The grower number and the grower name are bound independently. Nothing here
                    ' checks that they agree or that both are present.
                    If intTagGrowerNo Is Nothing Then
                        cmdInsert.Parameters.Add("@TagGrowerNo", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagGrowerNo", SqlDbType.Int).Value = intTagGrowerNo
                    End If

                    If strTagGrowerName Is Nothing Then
                        cmdInsert.Parameters.Add("@TagGrowerName", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagGrowerName", SqlDbType.VarChar).Value = strTagGrowerName
                    End If

                    If strTagPaddockName Is Nothing Then
                        cmdInsert.Parameters.Add("@TagPaddockName", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagPaddockName", SqlDbType.VarChar).Value = strTagPaddockName
                    End If

                    ' The print sequence is an integer column and the print set is a text column.
                    ' Each may be NULL without the other.
                    If intTagPrintSequence Is Nothing Then
                        cmdInsert.Parameters.Add("@TagPrintSequence", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagPrintSequence", SqlDbType.Int).Value = intTagPrintSequence
                    End If

                    If strTagPrintSet Is Nothing Then
                        cmdInsert.Parameters.Add("@TagPrintSet", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagPrintSet", SqlDbType.VarChar).Value = strTagPrintSet
                    End If

                    If strTagReceipted Is Nothing Then
                        cmdInsert.Parameters.Add("@TagReceipted", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagReceipted", SqlDbType.VarChar).Value = strTagReceipted
                    End If

                    ' Date arguments are sent as SqlDbType.DateTime. A value outside the range of
                    ' the SQL datetime type makes the command fail at execution rather than being
                    ' truncated, and that error is wrapped by the catch below.
                    If dtTagDateCreated Is Nothing Then
                        cmdInsert.Parameters.Add("@TagDateCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagDateCreated", SqlDbType.DateTime).Value = dtTagDateCreated
                    End If

                    ' The creation time is a separate DateTime parameter, and the whole Date value
                    ' is sent, including its date part. Any split between the date and time
                    ' columns is up to the caller.
                    If dtTagTimeCreated Is Nothing Then
                        cmdInsert.Parameters.Add("@TagTimeCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagTimeCreated", SqlDbType.DateTime).Value = dtTagTimeCreated
                    End If

                    ' The creating user is stored as whatever text the caller passes. It is not
                    ' taken from the connection or the login.
                    If strTagUserCreated Is Nothing Then
                        cmdInsert.Parameters.Add("@TagUserCreated", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagUserCreated", SqlDbType.VarChar).Value = strTagUserCreated
                    End If

                    If strTagGPSMappingRequired Is Nothing Then
                        cmdInsert.Parameters.Add("@TagGPSMappingRequired", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagGPSMappingRequired", SqlDbType.VarChar).Value = strTagGPSMappingRequired
                    End If

                    If strTagGPSMappingCompleted Is Nothing Then
                        cmdInsert.Parameters.Add("@TagGPSMappingCompleted", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagGPSMappingCompleted", SqlDbType.VarChar).Value = strTagGPSMappingCompleted
                    End If

                    ' A missing imported date is bound as NULL. Rows inserted without an import
                    ' date are therefore stored with NULL in TagImportedDate.
                    If dtTagImportedDate Is Nothing Then
                        cmdInsert.Parameters.Add("@TagImportedDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagImportedDate", SqlDbType.DateTime).Value = dtTagImportedDate
                    End If

                    ' Bit accepts the boxed Boolean, so True is stored as 1 and False as 0. A
                    ' Nothing argument gives NULL, which is a third state separate from both.
                    If blnTagSentToNav Is Nothing Then
                        cmdInsert.Parameters.Add("@TagSentToNav", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@TagSentToNav", SqlDbType.Bit).Value = blnTagSentToNav
                    End If

                    ' ExecuteNonQuery sends the INSERT once, and the affected-row count it returns
                    ' is not used. Constraint or conversion errors raised by the server surface
                    ' here as exceptions, not as a zero count.
                    cmdInsert.ExecuteNonQuery()

                End Using
                cnn.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            ' A ThreadAbortException is rethrown unchanged with Throw, which keeps its original
            ' stack trace. It would be raised again at the end of any catch block anyway, and this
            ' way it is not wrapped in the ApplicationException below.
            Throw
        Catch ex As Exception
            ' All other failures are wrapped in an ApplicationException. Its message is prefixed
            ' with the method and table name so callers can tell where the error came from. The
            ' original exception is passed as InnerException, so the SqlException number and
            ' details are still available to handlers further up.
            Throw New ApplicationException("clsDbhTag.Insert: " & _
                                           "Error inserting record to table ""hTag"": " & _
                                           ex.Message, _
                                           ex)
        End Try

    End Sub

#End Region

End Class
