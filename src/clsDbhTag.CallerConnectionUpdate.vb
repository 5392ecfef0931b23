' Writes changes to one existing row of the hTag table, picked by its TagID, through a connection
' the caller has already opened. The first Update overload always rewrites every listed column,
' sending DBNull for any argument that is Nothing. The second overload rewrites only the columns
' the caller passes as SqlParameters, building the SET list from the parameter names. Both key on
' @TagID and run a single ExecuteNonQuery. Both pass thread aborts through as they are and wrap
' every other failure in an ApplicationException whose message starts with "clsDbhTag.Update:".
Partial Friend NotInheritable Class clsDbhTag

    ''' <summary>
    ''' Full-row update: every column in the SET list is overwritten, so a caller that wants to keep
    ''' a stored value must pass it back in, because Nothing clears it to NULL. scConnection must
    ''' already be open, since nothing here opens or closes it. The command is given no Transaction,
    ''' so with SqlClient a call made while this connection has an open local transaction fails and
    ''' comes back wrapped.
    ''' </summary>
    Friend Shared Overloads Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
                             ByVal guidTagID As System.Guid, _
                             ByVal strTagTagNo As System.String, _
                             ByVal strTagRFiD As System.String, _
                             ByVal strTagARGTReferenceNo As System.String, _
                             ByVal strTagLocationCode As System.String, _
                             ByVal strTagTestModel As System.String, _
                             ByVal strTagPaddockNo As System.String, _
                             ByVal intTagSeason As System.Nullable(Of Integer), _
                             ByVal strTagLotNo As System.String, _
                             ByVal strTagLevel As System.String, _
                             ByVal intTagSubAreaNo As System.Nullable(Of Integer), _
                             ByVal intTagGroupNo As System.Nullable(Of Integer), _
                             ByVal intTagBaleNo As System.Nullable(Of Integer), _
                             ByVal intTagNoofBales As System.Nullable(Of Integer), _
                             ByVal intTagNoofCores As System.Nullable(Of Integer), _
                             ByVal dblTagTotalCoreWgt As System.Nullable(Of Double), _
                             ByVal intTagNoofBaleTags As System.Nullable(Of Integer), _
                             ByVal intTagNoofTestLabels As System.Nullable(Of Integer), _
                             ByVal strTagCancelled As System.String, _
                             ByVal strTagTestResult As System.String, _
                             ByVal strTagTestLinesGenerated As System.String, _
                             ByVal strTagDescription As System.String, _
                             ByVal strTagInspector As System.String, _
                             ByVal strTagScheduledInspectionDate As System.String, _
                             ByVal intTagGrowerNo As System.Nullable(Of Integer), _
                             ByVal strTagGrowerName As System.String, _
                             ByVal strTagPaddockName As System.String, _
                             ByVal intTagPrintSequence As System.Nullable(Of Integer), _
                             ByVal strTagPrintSet As System.String, _
                             ByVal strTagReceipted As System.String, _
                             ByVal dtTagDateCreated As System.Nullable(Of Date), _
                             ByVal dtTagTimeCreated As System.Nullable(Of Date), _
                             ByVal strTagUserCreated As System.String, _
                             ByVal strTagGPSMappingRequired As System.String, _
                             ByVal strTagGPSMappingCompleted As System.String, _
                             ByVal dtTagImportedDate As System.Nullable(Of Date), _
                             ByVal blnTagSentToNav As System.Nullable(Of Boolean))
        ' The whole body sits in one Try, so any failure in building parameters or executing
        ' reaches the same two Catch blocks below.
        Try

            ' Every column name here must match a parameter added below. A placeholder with no
            ' matching parameter makes the server reject the statement, and that error comes back
            ' wrapped.
            Dim strSQL As String = "UPDATE [hTag] " & _
                                   "SET [TagTagNo] = @TagTagNo, [TagRFiD] = @TagRFiD, [TagARGTReferenceNo] = @TagARGTReferenceNo, [TagLocationCode] = @TagLocationCode, [TagTestModel] = @TagTestModel, [TagPaddockNo] = @TagPaddockNo, [TagSeason] = @TagSeason, [TagLotNo] = @TagLotNo, [TagLevel] = @TagLevel, [TagSubAreaNo] = @TagSubAreaNo, [TagGroupNo] = @TagGroupNo, [TagBaleNo] = @TagBaleNo, [TagNoofBales] = @TagNoofBales, [TagNoofCores] = @TagNoofCores, [TagTotalCoreWgt] = @TagTotalCoreWgt, [TagNoofBaleTags] = @TagNoofBaleTags, [TagNoofTestLabels] = @TagNoofTestLabels, [TagCancelled] = @TagCancelled, [TagTestResult] = @TagTestResult, [TagTestLinesGenerated] = @TagTestLinesGenerated, [TagDescription] = @TagDescription, [TagInspector] = @TagInspector, [TagScheduledInspectionDate] = @TagScheduledInspectionDate, [TagGrowerNo] = @TagGrowerNo, [TagGrowerName] = @TagGrowerName, [TagPaddockName] = @TagPaddockName, [TagPrintSequence] = @TagPrintSequence, [TagPrintSet] = @TagPrintSet, [TagReceipted] = @TagReceipted, [TagDateCreated] = @TagDateCreated, [TagTimeCreated] = @TagTimeCreated, [TagUserCreated] = @TagUserCreated, [TagGPSMappingRequired] = @TagGPSMappingRequired, [TagGPSMappingCompleted] = @TagGPSMappingCompleted, [TagImportedDate] = @TagImportedDate, [TagSentToNav] = @TagSentToNav " & _
                                   "WHERE [TagID] = @TagID"

            ' Using disposes the command even when execution throws. The caller's connection is
            ' left open and stays owned by the caller.
            Using cmdExisting As New SqlClient.SqlCommand(strSQL, scConnection)
                'where

                cmdExisting.Parameters.Add("@TagID", SqlDbType.UniqueIdentifier).Value = guidTagID

                'values

                If strTagTagNo Is Nothing Then
                    ' Nothing is sent as DBNull.Value so the column is set to SQL NULL. Without
                    ' this branch the parameter would carry no value and the server would report
                    ' it as not supplied. Every argument below uses this same null-to-DBNull
                    ' pattern.
                    cmdExisting.Parameters.Add("@TagTagNo", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    ' VarChar is given with no size, so SqlClient sizes it from the string it is
                    ' given. An empty string is sent as an empty value, not as NULL.
                    cmdExisting.Parameters.Add("@TagTagNo", SqlDbType.VarChar).Value = strTagTagNo
                End If

                If strTagRFiD Is Nothing Then
                    cmdExisting.Parameters.Add("@TagRFiD", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagRFiD", SqlDbType.VarChar).Value = strTagRFiD
                End If

                If strTagARGTReferenceNo Is Nothing Then
                    cmdExisting.Parameters.Add("@TagARGTReferenceNo", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagARGTReferenceNo", SqlDbType.VarChar).Value = strTagARGTReferenceNo
                End If

                If strTagLocationCode Is Nothing Then
                    cmdExisting.Parameters.Add("@TagLocationCode", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagLocationCode", SqlDbType.VarChar).Value = strTagLocationCode
                End If

                If strTagTestModel Is Nothing Then
                    cmdExisting.Parameters.Add("@TagTestModel", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagTestModel", SqlDbType.VarChar).Value = strTagTestModel
                End If

                If strTagPaddockNo Is Nothing Then
                    cmdExisting.Parameters.Add("@TagPaddockNo", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagPaddockNo", SqlDbType.VarChar).Value = strTagPaddockNo
                End If

                ' For a Nullable(Of Integer), Is Nothing is True exactly when it has no value. For
                ' example, a season of Nothing stores NULL, while a season of 0 stores 0.
                If intTagSeason Is Nothing Then
                    cmdExisting.Parameters.Add("@TagSeason", SqlDbType.Int).Value = DBNull.Value
                Else
                    ' Boxing a Nullable that has a value yields the plain Integer, so the Int
                    ' parameter receives an ordinary number.
                    cmdExisting.Parameters.Add("@TagSeason", SqlDbType.Int).Value = intTagSeason
                End If

                If strTagLotNo Is Nothing Then
                    cmdExisting.Parameters.Add("@TagLotNo", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagLotNo", SqlDbType.VarChar).Value = strTagLotNo
                End If

                If strTagLevel Is Nothing Then
                    cmdExisting.Parameters.Add("@TagLevel", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagLevel", SqlDbType.VarChar).Value = strTagLevel
                End If

                If intTagSubAreaNo Is Nothing Then
                    cmdExisting.Parameters.Add("@TagSubAreaNo", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagSubAreaNo", SqlDbType.Int).Value = intTagSubAreaNo
                End If

                If intTagGroupNo Is Nothing Then
                    cmdExisting.Parameters.Add("@TagGroupNo", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagGroupNo", SqlDbType.Int).Value = intTagGroupNo
                End If

                If intTagBaleNo Is Nothing Then
                    cmdExisting.Parameters.Add("@TagBaleNo", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagBaleNo", SqlDbType.Int).Value = intTagBaleNo
                End If

                If intTagNoofBales Is Nothing Then
                    cmdExisting.Parameters.Add("@TagNoofBales", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagNoofBales", SqlDbType.Int).Value = intTagNoofBales
                End If

                If intTagNoofCores Is Nothing Then
                    cmdExisting.Parameters.Add("@TagNoofCores", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagNoofCores", SqlDbType.Int).Value = intTagNoofCores
                End If

                ' The weight is sent as SqlDbType.Float, the server's 8-byte floating type, which
                ' matches a .NET Double.
                If dblTagTotalCoreWgt Is Nothing Then
                    cmdExisting.Parameters.Add("@TagTotalCoreWgt", SqlDbType.Float).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagTotalCoreWgt", SqlDbType.Float).Value = dblTagTotalCoreWgt
                End If

                If intTagNoofBaleTags Is Nothing Then
                    cmdExisting.Parameters.Add("@TagNoofBaleTags", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagNoofBaleTags", SqlDbType.Int).Value = intTagNoofBaleTags
                End If

                If intTagNoofTestLabels Is Nothing Then
                    cmdExisting.Parameters.Add("@TagNoofTestLabels", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagNoofTestLabels", SqlDbType.Int).Value = intTagNoofTestLabels
                End If

                If strTagCancelled Is Nothing Then
                    cmdExisting.Parameters.Add("@TagCancelled", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagCancelled", SqlDbType.VarChar).Value = strTagCancelled
                End If

                If strTagTestResult Is Nothing Then
                    cmdExisting.Parameters.Add("@TagTestResult", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagTestResult", SqlDbType.VarChar).Value = strTagTestResult
                End If

                If strTagTestLinesGenerated Is Nothing Then
                    cmdExisting.Parameters.Add("@TagTestLinesGenerated", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagTestLinesGenerated", SqlDbType.VarChar).Value = strTagTestLinesGenerated
                End If

                If strTagDescription Is Nothing Then
                    cmdExisting.Parameters.Add("@TagDescription", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagDescription", SqlDbType.VarChar).Value = strTagDescription
                End If

                If strTagInspector Is Nothing Then
                    cmdExisting.Parameters.Add("@TagInspector", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagInspector", SqlDbType.VarChar).Value = strTagInspector
                End If

                If strTagScheduledInspectionDate Is Nothing Then
                    cmdExisting.Parameters.Add("@TagScheduledInspectionDate", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagScheduledInspectionDate", SqlDbType.VarChar).Value = strTagScheduledInspectionDate
                End If

                If intTagGrowerNo Is Nothing Then
                    cmdExisting.Parameters.Add("@TagGrowerNo", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagGrowerNo", SqlDbType.Int).Value = intTagGrowerNo
                End If

                If strTagGrowerName Is Nothing Then
                    cmdExisting.Parameters.Add("@TagGrowerName", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagGrowerName", SqlDbType.VarChar).Value = strTagGrowerName
                End If

                If strTagPaddockName Is Nothing Then
                    cmdExisting.Parameters.Add("@TagPaddockName", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagPaddockName", SqlDbType.VarChar).Value = strTagPaddockName
                End If

                If intTagPrintSequence Is Nothing Then
                    cmdExisting.Parameters.Add("@TagPrintSequence", SqlDbType.Int).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagPrintSequence", SqlDbType.Int).Value = intTagPrintSequence
                End If

                If strTagPrintSet Is Nothing Then
                    cmdExisting.Parameters.Add("@TagPrintSet", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagPrintSet", SqlDbType.VarChar).Value = strTagPrintSet
                End If

                If strTagReceipted Is Nothing Then
                    cmdExisting.Parameters.Add("@TagReceipted", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagReceipted", SqlDbType.VarChar).Value = strTagReceipted
                End If

                ' Date and time created are separate DateTime parameters. Each carries the full
                ' .NET Date it is given, so the code does not strip the time part from one or the
                ' date part from the other.
                If dtTagDateCreated Is Nothing Then
                    cmdExisting.Parameters.Add("@TagDateCreated", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagDateCreated", SqlDbType.DateTime).Value = dtTagDateCreated
                End If

                If dtTagTimeCreated Is Nothing Then
                    cmdExisting.Parameters.Add("@TagTimeCreated", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagTimeCreated", SqlDbType.DateTime).Value = dtTagTimeCreated
                End If

                If strTagUserCreated Is Nothing Then
                    cmdExisting.Parameters.Add("@TagUserCreated", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagUserCreated", SqlDbType.VarChar).Value = strTagUserCreated
                End If

                If strTagGPSMappingRequired Is Nothing Then
                    cmdExisting.Parameters.Add("@TagGPSMappingRequired", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagGPSMappingRequired", SqlDbType.VarChar).Value = strTagGPSMappingRequired
                End If

                If strTagGPSMappingCompleted Is Nothing Then
                    cmdExisting.Parameters.Add("@TagGPSMappingCompleted", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagGPSMappingCompleted", SqlDbType.VarChar).Value = strTagGPSMappingCompleted
                End If

                If dtTagImportedDate Is Nothing Then
                    cmdExisting.Parameters.Add("@TagImportedDate", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagImportedDate", SqlDbType.DateTime).Value = dtTagImportedDate
                End If

                ' A Nullable(Of Boolean) maps to a Bit column: True becomes 1, False becomes 0,
                ' and Nothing becomes NULL.
                If blnTagSentToNav Is Nothing Then
                    cmdExisting.Parameters.Add("@TagSentToNav", SqlDbType.Bit).Value = DBNull.Value
                Else
                    cmdExisting.Parameters.Add("@TagSentToNav", SqlDbType.Bit).Value = blnTagSentToNav
                End If

                ' The affected-row count is discarded. A TagID that matches no row therefore
                ' completes without error and changes nothing.
                cmdExisting.ExecuteNonQuery()

            End Using

        Catch exThread As Threading.ThreadAbortException
            ' Rethrowing the thread abort unchanged keeps it from being caught by the general
            ' handler below and wrapped as an ApplicationException.
            Throw
        Catch ex As Exception
            ' The original exception is kept as InnerException and its message is appended.
            ' Callers see one exception type for SQL, connection and parameter errors alike.
            Throw New ApplicationException("clsDbhTag.Update: Error updating record in table ""hTag"": " & ex.Message, ex)
        End Try
    End Sub

    Friend Shared Overloads Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal guidTagID As System.Guid, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        ' Assigned only after every parameter name has passed the '@' check, so no command is
        ' built from a partly checked list.
        Dim strSQL As String
        ' Collects one "[column] = @column" fragment per parameter, in the order the caller
        ' supplied them.
        Dim lstSQLParams As New List(Of String)
        Try
            ' An empty aspParams leaves the list empty, so the statement reads "SET  WHERE". The
            ' server rejects that, and the error arrives wrapped.
            For Each asParam As SqlClient.SqlParameter In aspParams
                ' Verify param
                If Not asParam.ParameterName.StartsWith("@") Then
                    ' Thrown inside the Try, so the general Catch below wraps it again. The caller
                    ' sees "clsDbhTag.Update: Error updating record ..." followed by this message.
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asParam.ParameterName)
                End If
                ' Add param to the List of SQL Paramaters for the UPDATE SET statement
                lstSQLParams.Add(
                    "[" & asParam.ParameterName.TrimStart("@"c) & "] = " &
                    asParam.ParameterName
                )
            Next

            ' String.Join puts ", " between the fragments. Two parameters "@TagLotNo" and
            ' "@TagLevel" give "UPDATE [hTag] SET [TagLotNo] = @TagLotNo, [TagLevel] = @TagLevel
            ' WHERE [TagID] = @TagID".
            strSQL = "UPDATE [hTag] SET " & String.Join(", ", lstSQLParams.ToArray) & " WHERE [TagID] = @TagID"

            ' As in the full overload, the command is disposed here, while the connection is
            ' opened and closed only by the caller.
            Using cmdExisting As New SqlClient.SqlCommand(strSQL, scConnection)
                'where

                cmdExisting.Parameters.Add("@TagID", SqlDbType.UniqueIdentifier).Value = guidTagID
                ' The caller's own SqlParameter objects are attached as they are, so their names
                ' must match the fragments built above exactly. A caller parameter named "@TagID"
                ' would add a second "@TagID" alongside the key parameter.
                cmdExisting.Parameters.AddRange(aspParams)

                ' Exactly as in the full overload, the row count is ignored, so a missing TagID is
                ' not reported.
                cmdExisting.ExecuteNonQuery()

            End Using

        Catch exThread As Threading.ThreadAbortException
            ' Same pass-through as in the full overload, so thread aborts are never wrapped.
            Throw
        Catch ex As Exception
            ' Uses the same message prefix as the full overload, so callers cannot tell from the
            ' exception type which overload failed; InnerException still holds the original error.
            Throw New ApplicationException("clsDbhTag.Update: Error updating record in table ""hTag"": " & ex.Message, ex)
        End Try
    End Sub

End Class
