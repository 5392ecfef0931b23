' Adds one row to the hTag table inside a connection and transaction the caller already holds, and
' returns the new row's key. Insert builds a fixed parameterized INSERT statement and creates the
' TagID GUID on the client. It then binds every other column from its argument, sending database
' NULL wherever an argument is Nothing. The command runs on the caller's connection and
' transaction, and nothing here opens, commits, rolls back or closes them, so the caller must open
' the connection first and decide afterwards whether the row is kept. Any failure other than a
' thread abort comes out as an ApplicationException that wraps the original exception.
Partial Friend NotInheritable Class clsDbhTag

#Region "Public Methods"

    '''<summary>Inserts a record into the hTag table.</summary>
    '''<param name="strTagTagNo">TagTagNo, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="strTagRFiD">TagRFiD, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="strTagARGTReferenceNo">TagARGTReferenceNo, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="strTagLocationCode">TagLocationCode, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="strTagTestModel">TagTestModel, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="strTagPaddockNo">TagPaddockNo, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="intTagSeason">TagSeason, Optional, Data Type=int, Default=Nothing</param>
    '''<param name="strTagLotNo">TagLotNo, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="strTagLevel">TagLevel, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="intTagSubAreaNo">TagSubAreaNo, Optional, Data Type=int, Default=Nothing</param>
    '''<param name="intTagGroupNo">TagGroupNo, Optional, Data Type=int, Default=Nothing</param>
    '''<param name="intTagBaleNo">TagBaleNo, Optional, Data Type=int, Default=Nothing</param>
    '''<param name="intTagNoofBales">TagNoofBales, Optional, Data Type=int, Default=Nothing</param>
    '''<param name="intTagNoofCores">TagNoofCores, Optional, Data Type=int, Default=Nothing</param>
    '''<param name="dblTagTotalCoreWgt">TagTotalCoreWgt, Optional, Data Type=float, Default=Nothing</param>
    '''<param name="intTagNoofBaleTags">TagNoofBaleTags, Optional, Data Type=int, Default=Nothing</param>
    '''<param name="intTagNoofTestLabels">TagNoofTestLabels, Optional, Data Type=int, Default=Nothing</param>
    '''<param name="strTagCancelled">TagCancelled, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="strTagTestResult">TagTestResult, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="strTagTestLinesGenerated">TagTestLinesGenerated, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="strTagDescription">TagDescription, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="strTagInspector">TagInspector, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="strTagScheduledInspectionDate">TagScheduledInspectionDate, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="intTagGrowerNo">TagGrowerNo, Optional, Data Type=int, Default=Nothing</param>
    '''<param name="strTagGrowerName">TagGrowerName, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="strTagPaddockName">TagPaddockName, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="intTagPrintSequence">TagPrintSequence, Optional, Data Type=int, Default=Nothing</param>
    '''<param name="strTagPrintSet">TagPrintSet, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="strTagReceipted">TagReceipted, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="dtTagDateCreated">TagDateCreated, Optional, Data Type=datetime, Default=Nothing</param>
    '''<param name="dtTagTimeCreated">TagTimeCreated, Optional, Data Type=datetime, Default=Nothing</param>
    '''<param name="strTagUserCreated">TagUserCreated, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="strTagGPSMappingRequired">TagGPSMappingRequired, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="strTagGPSMappingCompleted">TagGPSMappingCompleted, Optional, Data Type=varchar, Default=Nothing</param>
    '''<param name="dtTagImportedDate">TagImportedDate, Optional, Data Type=datetime, Default=Nothing</param>
    '''<param name="blnTagSentToNav">TagSentToNav, Optional, Data Type=bit, Default=Nothing</param>
    Friend Overloads Shared Function Insert(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal strTagTagNo As String, ByVal strTagRFiD As String, ByVal strTagARGTReferenceNo As String, ByVal strTagLocationCode As String, ByVal strTagTestModel As String, ByVal strTagPaddockNo As String, ByVal intTagSeason As System.Nullable(Of Integer), ByVal strTagLotNo As String, ByVal strTagLevel As String, ByVal intTagSubAreaNo As System.Nullable(Of Integer), ByVal intTagGroupNo As System.Nullable(Of Integer), ByVal intTagBaleNo As System.Nullable(Of Integer), ByVal intTagNoofBales As System.Nullable(Of Integer), ByVal intTagNoofCores As System.Nullable(Of Integer), ByVal dblTagTotalCoreWgt As System.Nullable(Of Double), ByVal intTagNoofBaleTags As System.Nullable(Of Integer), ByVal intTagNoofTestLabels As System.Nullable(Of Integer), ByVal strTagCancelled As String, ByVal strTagTestResult As String, ByVal strTagTestLinesGenerated As String, ByVal strTagDescription As String, ByVal strTagInspector As String, ByVal strTagScheduledInspectionDate As String, ByVal intTagGrowerNo As System.Nullable(Of Integer), ByVal strTagGrowerName As String, ByVal strTagPaddockName As String, ByVal intTagPrintSequence As System.Nullable(Of Integer), ByVal strTagPrintSet As String, ByVal strTagReceipted As String, ByVal dtTagDateCreated As System.Nullable(Of Date), ByVal dtTagTimeCreated As System.Nullable(Of Date), ByVal strTagUserCreated As String, ByVal strTagGPSMappingRequired As String, ByVal strTagGPSMappingCompleted As String, ByVal dtTagImportedDate As System.Nullable(Of Date), ByVal blnTagSentToNav As System.Nullable(Of Boolean)) As System.Guid
        ' The text is built only from string literals, and every column value reaches the server
        ' through a named parameter. The column list and the VALUES list must stay in the same
        ' order, and each @name in VALUES needs a matching parameter added below, or the server
        ' rejects the statement on execute.
        Dim strCommandText As String
        ' Declared outside the Try so that it is still in scope for the Return after the block;
        ' the caller only gets it when the insert has run without an exception.
        Dim guidTagID As System.Guid

        ' The Try covers building the text, creating the command, binding and executing, so an
        ' error from any of these steps goes through the Catch clauses below. That includes a
        ' closed connection or a transaction that does not belong to scConnection.
        Try
            '******************************************************************
            'Create the command text
            '******************************************************************
            strCommandText = "INSERT INTO [hTag] " & _
                             "([TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav]) " & _
                             "VALUES (@TagID, @TagTagNo, @TagRFiD, @TagARGTReferenceNo, @TagLocationCode, @TagTestModel, @TagPaddockNo, @TagSeason, @TagLotNo, @TagLevel, @TagSubAreaNo, @TagGroupNo, @TagBaleNo, @TagNoofBales, @TagNoofCores, @TagTotalCoreWgt, @TagNoofBaleTags, @TagNoofTestLabels, @TagCancelled, @TagTestResult, @TagTestLinesGenerated, @TagDescription, @TagInspector, @TagScheduledInspectionDate, @TagGrowerNo, @TagGrowerName, @TagPaddockName, @TagPrintSequence, @TagPrintSet, @TagReceipted, @TagDateCreated, @TagTimeCreated, @TagUserCreated, @TagGPSMappingRequired, @TagGPSMappingCompleted, @TagImportedDate, @TagSentToNav)"

            ' The key is made here on the client rather than by the table, so the caller gets it
            ' back without a second query; a new GUID is drawn on every call, and if the insert
            ' later fails that value is simply dropped.
            guidTagID = System.Guid.NewGuid

            '******************************************************************
            'Create the command and set its properties
            '******************************************************************
            'Associate the command with the connection and transaction
            Using SqlCommand As New System.Data.SqlClient.SqlCommand(strCommandText, scConnection, stTransaction)

                '******************************************************************
                'Add each parameter to the command object and assign it a value
                '******************************************************************
                SqlCommand.Parameters.Add("@TagID", Data.SqlDbType.UniqueIdentifier).Value = guidTagID

                ' Every optional argument is bound with the same pattern: Nothing becomes
                ' System.DBNull.Value and anything else is passed as is, so the row gets SQL NULL
                ' only for arguments the caller left as Nothing.
                If (strTagTagNo Is Nothing) Then
                    ' DBNull is used instead of Nothing because SqlClient does not send a
                    ' parameter whose Value is Nothing, and the server would then reject the
                    ' statement for a missing @TagTagNo.
                    SqlCommand.Parameters.Add("@TagTagNo", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    ' Only Nothing counts as missing: an empty string is not Nothing, so
                    ' strTagTagNo = "" stores an empty varchar rather than NULL, and no trimming
                    ' or length check is made here.
                    SqlCommand.Parameters.Add("@TagTagNo", Data.SqlDbType.VarChar).Value = strTagTagNo
                End If

                ' No Size is set on the VarChar parameters, so SqlClient takes the length from
                ' each value itself; whether an over-long string is accepted is decided by the
                ' hTag column on the server, and any error comes back through the general Catch.
                If (strTagRFiD Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagRFiD", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagRFiD", Data.SqlDbType.VarChar).Value = strTagRFiD
                End If

                If (strTagARGTReferenceNo Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagARGTReferenceNo", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagARGTReferenceNo", Data.SqlDbType.VarChar).Value = strTagARGTReferenceNo
                End If

                If (strTagLocationCode Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagLocationCode", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagLocationCode", Data.SqlDbType.VarChar).Value = strTagLocationCode
                End If

                If (strTagTestModel Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagTestModel", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagTestModel", Data.SqlDbType.VarChar).Value = strTagTestModel
                End If

                If (strTagPaddockNo Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagPaddockNo", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagPaddockNo", Data.SqlDbType.VarChar).Value = strTagPaddockNo
                End If

                ' For a Nullable(Of Integer), Is Nothing is true only when it holds no value, so
                ' intTagSeason = 0 is stored as 0 and only an empty Nullable becomes NULL.
                If (intTagSeason Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagSeason", Data.SqlDbType.Int).Value = System.DBNull.Value
                Else
                    ' Assigning the Nullable to Value boxes its underlying Integer, so the
                    ' parameter carries a plain Int value.
                    SqlCommand.Parameters.Add("@TagSeason", Data.SqlDbType.Int).Value = intTagSeason
                End If

                If (strTagLotNo Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagLotNo", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagLotNo", Data.SqlDbType.VarChar).Value = strTagLotNo
                End If

                If (strTagLevel Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagLevel", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagLevel", Data.SqlDbType.VarChar).Value = strTagLevel
                End If

                If (intTagSubAreaNo Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagSubAreaNo", Data.SqlDbType.Int).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagSubAreaNo", Data.SqlDbType.Int).Value = intTagSubAreaNo
                End If

                If (intTagGroupNo Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagGroupNo", Data.SqlDbType.Int).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagGroupNo", Data.SqlDbType.Int).Value = intTagGroupNo
                End If

                If (intTagBaleNo Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagBaleNo", Data.SqlDbType.Int).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagBaleNo", Data.SqlDbType.Int).Value = intTagBaleNo
                End If

                If (intTagNoofBales Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagNoofBales", Data.SqlDbType.Int).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagNoofBales", Data.SqlDbType.Int).Value = intTagNoofBales
                End If

                If (intTagNoofCores Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagNoofCores", Data.SqlDbType.Int).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagNoofCores", Data.SqlDbType.Int).Value = intTagNoofCores
                End If

                ' Float maps to a .NET Double, so dblTagTotalCoreWgt is sent without conversion;
                ' the same Nothing-to-NULL rule applies, and 0.0 is stored as 0 rather than NULL.
                If (dblTagTotalCoreWgt Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagTotalCoreWgt", Data.SqlDbType.Float).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagTotalCoreWgt", Data.SqlDbType.Float).Value = dblTagTotalCoreWgt
                End If

                If (intTagNoofBaleTags Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagNoofBaleTags", Data.SqlDbType.Int).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagNoofBaleTags", Data.SqlDbType.Int).Value = intTagNoofBaleTags
                End If

                If (intTagNoofTestLabels Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagNoofTestLabels", Data.SqlDbType.Int).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagNoofTestLabels", Data.SqlDbType.Int).Value = intTagNoofTestLabels
                End If

                ' Flag-like columns such as TagCancelled are varchar here, so whatever text the
                ' caller passes is stored unchecked; this method enforces no set of allowed
                ' values.
                If (strTagCancelled Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagCancelled", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagCancelled", Data.SqlDbType.VarChar).Value = strTagCancelled
                End If

                If (strTagTestResult Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagTestResult", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagTestResult", Data.SqlDbType.VarChar).Value = strTagTestResult
                End If

                If (strTagTestLinesGenerated Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagTestLinesGenerated", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagTestLinesGenerated", Data.SqlDbType.VarChar).Value = strTagTestLinesGenerated
                End If

                If (strTagDescription Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagDescription", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagDescription", Data.SqlDbType.VarChar).Value = strTagDescription
                End If

                If (strTagInspector Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagInspector", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagInspector", Data.SqlDbType.VarChar).Value = strTagInspector
                End If

                ' TagScheduledInspectionDate is bound as VarChar, not DateTime, so the string goes
                ' to the server exactly as given, with no date parsing or format check in this
                ' method.
                If (strTagScheduledInspectionDate Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagScheduledInspectionDate", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagScheduledInspectionDate", Data.SqlDbType.VarChar).Value = strTagScheduledInspectionDate
                End If

                ' TagGrowerNo and TagGrowerName are bound independently; nothing here checks that
                ' they agree or that both are supplied, so either can be NULL while the other has
                ' a value.
                If (intTagGrowerNo Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagGrowerNo", Data.SqlDbType.Int).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagGrowerNo", Data.SqlDbType.Int).Value = intTagGrowerNo
                End If

                If (strTagGrowerName Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagGrowerName", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagGrowerName", Data.SqlDbType.VarChar).Value = strTagGrowerName
                End If

                If (strTagPaddockName Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagPaddockName", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagPaddockName", Data.SqlDbType.VarChar).Value = strTagPaddockName
                End If

                ' TagPrintSequence is stored exactly as passed; no sequence number is computed
                ' here and nothing checks it against other rows.
                If (intTagPrintSequence Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagPrintSequence", Data.SqlDbType.Int).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagPrintSequence", Data.SqlDbType.Int).Value = intTagPrintSequence
                End If

                If (strTagPrintSet Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagPrintSet", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagPrintSet", Data.SqlDbType.VarChar).Value = strTagPrintSet
                End If

                If (strTagReceipted Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagReceipted", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagReceipted", Data.SqlDbType.VarChar).Value = strTagReceipted
                End If

                ' DateTime parameters accept only the SQL datetime range. A value outside it, such
                ' as Date.MinValue, fails when the command executes and comes back wrapped by the
                ' general Catch.
                If (dtTagDateCreated Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagDateCreated", Data.SqlDbType.DateTime).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagDateCreated", Data.SqlDbType.DateTime).Value = dtTagDateCreated
                End If

                ' TagTimeCreated is also a full DateTime. No date part is stripped and no link to
                ' dtTagDateCreated is enforced, so both are stored exactly as passed, even if they
                ' come from two different instants.
                If (dtTagTimeCreated Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagTimeCreated", Data.SqlDbType.DateTime).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagTimeCreated", Data.SqlDbType.DateTime).Value = dtTagTimeCreated
                End If

                ' TagUserCreated is not filled from any current-user source here; it holds only
                ' what the caller supplies, and Nothing leaves it NULL.
                If (strTagUserCreated Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagUserCreated", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagUserCreated", Data.SqlDbType.VarChar).Value = strTagUserCreated
                End If

                If (strTagGPSMappingRequired Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagGPSMappingRequired", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagGPSMappingRequired", Data.SqlDbType.VarChar).Value = strTagGPSMappingRequired
                End If

                If (strTagGPSMappingCompleted Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagGPSMappingCompleted", Data.SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagGPSMappingCompleted", Data.SqlDbType.VarChar).Value = strTagGPSMappingCompleted
                End If

                ' dtTagImportedDate follows the same DateTime range rule as the two creation
                ' values above.
                If (dtTagImportedDate Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagImportedDate", Data.SqlDbType.DateTime).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagImportedDate", Data.SqlDbType.DateTime).Value = dtTagImportedDate
                End If

                ' Bit maps to Boolean: True is stored as 1, False as 0 and an empty Nullable as
                ' NULL, so False and NULL stay distinct values in TagSentToNav.
                If (blnTagSentToNav Is Nothing) Then
                    SqlCommand.Parameters.Add("@TagSentToNav", Data.SqlDbType.Bit).Value = System.DBNull.Value
                Else
                    SqlCommand.Parameters.Add("@TagSentToNav", Data.SqlDbType.Bit).Value = blnTagSentToNav
                End If

                SqlCommand.ExecuteNonQuery()
            End Using
        Catch saExc As System.Threading.ThreadAbortException
            ' A thread abort is rethrown unchanged. This Catch must stay ahead of the
            ' System.Exception clause, because Visual Basic picks the first matching Catch and the
            ' general clause would otherwise wrap it.
            Throw
        Catch exc As System.Exception
            ' Every other failure, from SQL errors to a closed connection, is rethrown as an
            ' ApplicationException whose message names the method and table. Its InnerException
            ' holds the original, so a caller looking for SqlException details must read
            ' InnerException. No rollback happens here; ending the transaction is left to the
            ' caller.
            Throw New System.ApplicationException("clsDbhTag.Insert: Error inserting record to table ""hTag"": " & exc.Message, exc)
        End Try

        ' Reached only after ExecuteNonQuery returned without error; its rows-affected count is
        ' not checked. The Using block has already disposed the command, while scConnection and
        ' stTransaction stay with the caller. The row stays uncommitted until the caller commits
        ' stTransaction, so other connections may not yet see the row this GUID names.
        Return guidTagID

    End Function

#End Region

End Class
