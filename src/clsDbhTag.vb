' Writes one row to the hTag table and returns the Guid key it generated for that row. Insert
' creates the key itself, opens a new connection from the shared g_strConnectionString, and builds
' a parameterised INSERT that binds each of its arguments as a typed parameter. A Nothing string
' or an empty Nullable becomes a database NULL, so callers pass Nothing for any column they have
' no value for. Errors come back wrapped in an ApplicationException that names the method and
' table, except thread aborts, which pass through unchanged.
Partial Friend NotInheritable Class clsDbhTag

    ''' <summary>
    ''' Insert record to import history table "hTag".
    ''' </summary>
    ''' <returns>The new unique identification for the data row.</returns>
    Friend Shared Overloads Function Insert(ByVal strTagTagNo As String,
                                  ByVal strTagRFiD As String,
                                  ByVal strTagARGTReferenceNo As String,
                                  ByVal strTagLocationCode As String,
                                  ByVal strTagTestModel As String,
                                  ByVal strTagPaddockNo As String,
                                  ByVal intTagSeason As Nullable(Of Integer),
                                  ByVal strTagLotNo As String,
                                  ByVal strTagLevel As String,
                                  ByVal intTagSubAreaNo As Nullable(Of Integer),
                                  ByVal intTagGroupNo As Nullable(Of Integer),
                                  ByVal intTagBaleNo As Nullable(Of Integer),
                                  ByVal intTagNoofBales As Nullable(Of Integer),
                                  ByVal intTagNoofCores As Nullable(Of Integer),
                                  ByVal dblTagTotalCoreWgt As Nullable(Of Double),
                                  ByVal intTagNoofBaleTags As Nullable(Of Integer),
                                  ByVal intTagNoofTestLabels As Nullable(Of Integer),
                                  ByVal strTagCancelled As String,
                                  ByVal strTagTestResult As String,
                                  ByVal strTagTestLinesGenerated As String,
                                  ByVal strTagDescription As String,
                                  ByVal strTagInspector As String,
                                  ByVal strTagScheduledInspectionDate As String,
                                  ByVal intTagGrowerNo As Nullable(Of Integer),
                                  ByVal strTagGrowerName As String,
                                  ByVal strTagPaddockName As String,
                                  ByVal intTagPrintSequence As Nullable(Of Integer),
                                  ByVal strTagPrintSet As String,
                                  ByVal strTagReceipted As String,
                                  ByVal dtTagDateCreated As Nullable(Of Date),
                                  ByVal dtTagTimeCreated As Nullable(Of Date),
                                  ByVal strTagUserCreated As String,
                                  ByVal strTagGPSMappingRequired As String,
                                  ByVal strTagGPSMappingCompleted As String,
                                  ByVal dtTagImportedDate As Nullable(Of Date),
                                  ByVal blnTagSentToNav As Nullable(Of Boolean)
                                  ) As Guid

        ' The column list and the VALUES list both hold 37 entries in the same order, and each
        ' placeholder must get exactly one Parameters.Add below. SqlClient matches parameters by
        ' name, not by position, so the order of the Add calls does not matter. A missing or
        ' misspelled parameter name only fails when the statement runs. Adding a column therefore
        ' needs four edits that match: the function signature, this column list, the VALUES list
        ' and a new parameter block.
        Dim strSQL As String = "INSERT INTO [hTag] " _
                            & "([TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], [TagPaddockNo], " _
                            & "[TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], " _
                            & "[TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], " _
                            & "[TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], [TagPaddockName], " _
                            & "[TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], [TagTimeCreated], [TagUserCreated], " _
                            & "[TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav]) " _
                            & "VALUES " _
                            & "(@TagID, @TagTagNo, @TagRFiD, @TagARGTReferenceNo, @TagLocationCode, @TagTestModel, @TagPaddockNo, " _
                            & "@TagSeason, @TagLotNo, @TagLevel, @TagSubAreaNo, @TagGroupNo, @TagBaleNo, @TagNoofBales, @TagNoofCores, " _
                            & "@TagTotalCoreWgt, @TagNoofBaleTags, @TagNoofTestLabels, @TagCancelled, @TagTestResult, @TagTestLinesGenerated, " _
                            & "@TagDescription, @TagInspector, @TagScheduledInspectionDate, @TagGrowerNo, @TagGrowerName, @TagPaddockName, " _
                            & "@TagPrintSequence, @TagPrintSet, @TagReceipted, @TagDateCreated, @TagTimeCreated, @TagUserCreated, " _
                            & "@TagGPSMappingRequired, @TagGPSMappingCompleted, @TagImportedDate, @TagSentToNav)"

        ' The key is made here, before any database work, so the caller learns the row's identity
        ' without reading it back and the TagID column needs no database default. If the insert
        ' fails, the exception leaves the method and this value is thrown away.
        Dim pId As Guid = Guid.NewGuid()
        ' The whole database exchange sits inside this Try, so a failure to connect, to bind or to
        ' execute is handled by the same two Catch blocks.
        Try
            ' Both Using blocks dispose their objects on every path, including when
            ' ExecuteNonQuery throws, so a failed insert does not leave a connection open.
            Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
                sqlConn.Open()
                Using sqlComm As New SqlClient.SqlCommand(strSQL, sqlConn)
                    ' TagID is the only parameter bound without a null check, because pId is a
                    ' non-nullable Guid that was just created.
                    sqlComm.Parameters.Add("@TagID", SqlDbType.UniqueIdentifier).Value = pId

                    ' Every string argument follows this pattern. The check is needed because a
                    ' SqlParameter whose Value is Nothing is not sent to the server, and the
                    ' command then fails with a "parameter not supplied" error; DBNull.Value sends
                    ' an explicit NULL instead. Only Nothing maps to NULL. An empty string ""
                    ' passes the check and is stored as an empty VarChar. No size is given, so
                    ' SqlClient takes the length from the value, and the server raises an error if
                    ' it is longer than the column.
                    If strTagTagNo Is Nothing Then
                        sqlComm.Parameters.Add("@TagTagNo", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagTagNo", SqlDbType.VarChar).Value = strTagTagNo
                    End If

                    If strTagRFiD Is Nothing Then
                        sqlComm.Parameters.Add("@TagRFiD", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagRFiD", SqlDbType.VarChar).Value = strTagRFiD
                    End If

                    If strTagARGTReferenceNo Is Nothing Then
                        sqlComm.Parameters.Add("@TagARGTReferenceNo", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagARGTReferenceNo", SqlDbType.VarChar).Value = strTagARGTReferenceNo
                    End If

                    If strTagLocationCode Is Nothing Then
                        sqlComm.Parameters.Add("@TagLocationCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagLocationCode", SqlDbType.VarChar).Value = strTagLocationCode
                    End If

                    If strTagTestModel Is Nothing Then
                        sqlComm.Parameters.Add("@TagTestModel", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagTestModel", SqlDbType.VarChar).Value = strTagTestModel
                    End If

                    If strTagPaddockNo Is Nothing Then
                        sqlComm.Parameters.Add("@TagPaddockNo", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagPaddockNo", SqlDbType.VarChar).Value = strTagPaddockNo
                    End If

                    ' Nullable arguments use HasValue instead of Is Nothing. For example,
                    ' intTagSeason = Nothing makes the column NULL, while intTagSeason = 3 boxes
                    ' the Nullable to the Integer 3 and stores 3. The same rule applies to every
                    ' Int, Float, DateTime and Bit parameter that follows.
                    If Not intTagSeason.HasValue() Then
                        sqlComm.Parameters.Add("@TagSeason", SqlDbType.Int).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagSeason", SqlDbType.Int).Value = intTagSeason
                    End If

                    If strTagLotNo Is Nothing Then
                        sqlComm.Parameters.Add("@TagLotNo", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagLotNo", SqlDbType.VarChar).Value = strTagLotNo
                    End If

                    If strTagLevel Is Nothing Then
                        sqlComm.Parameters.Add("@TagLevel", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagLevel", SqlDbType.VarChar).Value = strTagLevel
                    End If

                    If Not intTagSubAreaNo.HasValue() Then
                        sqlComm.Parameters.Add("@TagSubAreaNo", SqlDbType.Int).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagSubAreaNo", SqlDbType.Int).Value = intTagSubAreaNo
                    End If

                    If Not intTagGroupNo.HasValue() Then
                        sqlComm.Parameters.Add("@TagGroupNo", SqlDbType.Int).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagGroupNo", SqlDbType.Int).Value = intTagGroupNo
                    End If

                    If Not intTagBaleNo.HasValue() Then
                        sqlComm.Parameters.Add("@TagBaleNo", SqlDbType.Int).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagBaleNo", SqlDbType.Int).Value = intTagBaleNo
                    End If

                    If Not intTagNoofBales.HasValue() Then
                        sqlComm.Parameters.Add("@TagNoofBales", SqlDbType.Int).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagNoofBales", SqlDbType.Int).Value = intTagNoofBales
                    End If

                    If Not intTagNoofCores.HasValue() Then
                        sqlComm.Parameters.Add("@TagNoofCores", SqlDbType.Int).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagNoofCores", SqlDbType.Int).Value = intTagNoofCores
                    End If

                    ' SqlDbType.Float is SQL Server's 8-byte float, so a Double passes through at
                    ' full precision with no rounding to a smaller type.
                    If Not dblTagTotalCoreWgt.HasValue() Then
                        sqlComm.Parameters.Add("@TagTotalCoreWgt", SqlDbType.Float).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagTotalCoreWgt", SqlDbType.Float).Value = dblTagTotalCoreWgt
                    End If

                    If Not intTagNoofBaleTags.HasValue() Then
                        sqlComm.Parameters.Add("@TagNoofBaleTags", SqlDbType.Int).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagNoofBaleTags", SqlDbType.Int).Value = intTagNoofBaleTags
                    End If

                    If Not intTagNoofTestLabels.HasValue() Then
                        sqlComm.Parameters.Add("@TagNoofTestLabels", SqlDbType.Int).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagNoofTestLabels", SqlDbType.Int).Value = intTagNoofTestLabels
                    End If

                    If strTagCancelled Is Nothing Then
                        sqlComm.Parameters.Add("@TagCancelled", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagCancelled", SqlDbType.VarChar).Value = strTagCancelled
                    End If

                    If strTagTestResult Is Nothing Then
                        sqlComm.Parameters.Add("@TagTestResult", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagTestResult", SqlDbType.VarChar).Value = strTagTestResult
                    End If

                    If strTagTestLinesGenerated Is Nothing Then
                        sqlComm.Parameters.Add("@TagTestLinesGenerated", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagTestLinesGenerated", SqlDbType.VarChar).Value = strTagTestLinesGenerated
                    End If

                    If strTagDescription Is Nothing Then
                        sqlComm.Parameters.Add("@TagDescription", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagDescription", SqlDbType.VarChar).Value = strTagDescription
                    End If

                    If strTagInspector Is Nothing Then
                        sqlComm.Parameters.Add("@TagInspector", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagInspector", SqlDbType.VarChar).Value = strTagInspector
                    End If

                    ' The scheduled inspection date is bound as VarChar text, not as a DateTime.
                    ' No parsing or date-range check happens here, and whatever format the caller
                    ' passes is stored exactly as given.
                    If strTagScheduledInspectionDate Is Nothing Then
                        sqlComm.Parameters.Add("@TagScheduledInspectionDate", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagScheduledInspectionDate", SqlDbType.VarChar).Value = strTagScheduledInspectionDate
                    End If

                    If Not intTagGrowerNo.HasValue() Then
                        sqlComm.Parameters.Add("@TagGrowerNo", SqlDbType.Int).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagGrowerNo", SqlDbType.Int).Value = intTagGrowerNo
                    End If

                    If strTagGrowerName Is Nothing Then
                        sqlComm.Parameters.Add("@TagGrowerName", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagGrowerName", SqlDbType.VarChar).Value = strTagGrowerName
                    End If

                    If strTagPaddockName Is Nothing Then
                        sqlComm.Parameters.Add("@TagPaddockName", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagPaddockName", SqlDbType.VarChar).Value = strTagPaddockName
                    End If

                    If Not intTagPrintSequence.HasValue() Then
                        sqlComm.Parameters.Add("@TagPrintSequence", SqlDbType.Int).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagPrintSequence", SqlDbType.Int).Value = intTagPrintSequence
                    End If

                    If strTagPrintSet Is Nothing Then
                        sqlComm.Parameters.Add("@TagPrintSet", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagPrintSet", SqlDbType.VarChar).Value = strTagPrintSet
                    End If

                    If strTagReceipted Is Nothing Then
                        sqlComm.Parameters.Add("@TagReceipted", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagReceipted", SqlDbType.VarChar).Value = strTagReceipted
                    End If

                    ' SqlDbType.DateTime accepts only dates from the year 1753 onward. A Date
                    ' below that, such as Date.MinValue, fails when the command runs and reaches
                    ' the caller as the wrapped ApplicationException below, not as a NULL.
                    If Not dtTagDateCreated.HasValue() Then
                        sqlComm.Parameters.Add("@TagDateCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagDateCreated", SqlDbType.DateTime).Value = dtTagDateCreated
                    End If

                    ' The creation time has its own DateTime column, and the whole Date value is
                    ' sent, date part included. A caller that means only a time of day still sends
                    ' whatever date part its Date holds.
                    If Not dtTagTimeCreated.HasValue() Then
                        sqlComm.Parameters.Add("@TagTimeCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagTimeCreated", SqlDbType.DateTime).Value = dtTagTimeCreated
                    End If

                    If strTagUserCreated Is Nothing Then
                        sqlComm.Parameters.Add("@TagUserCreated", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagUserCreated", SqlDbType.VarChar).Value = strTagUserCreated
                    End If

                    If strTagGPSMappingRequired Is Nothing Then
                        sqlComm.Parameters.Add("@TagGPSMappingRequired", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagGPSMappingRequired", SqlDbType.VarChar).Value = strTagGPSMappingRequired
                    End If

                    If strTagGPSMappingCompleted Is Nothing Then
                        sqlComm.Parameters.Add("@TagGPSMappingCompleted", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagGPSMappingCompleted", SqlDbType.VarChar).Value = strTagGPSMappingCompleted
                    End If

                    If Not dtTagImportedDate.HasValue() Then
                        sqlComm.Parameters.Add("@TagImportedDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagImportedDate", SqlDbType.DateTime).Value = dtTagImportedDate
                    End If

                    ' Bit stores True as 1 and False as 0. An empty Nullable(Of Boolean) stores
                    ' NULL, which is a separate third state from False.
                    If Not blnTagSentToNav.HasValue() Then
                        sqlComm.Parameters.Add("@TagSentToNav", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        sqlComm.Parameters.Add("@TagSentToNav", SqlDbType.Bit).Value = blnTagSentToNav
                    End If

                    ' The row count that ExecuteNonQuery returns is ignored. Success is taken to
                    ' mean that no exception was raised, so errors such as a duplicate key, a
                    ' constraint violation or a value too long all show up only as the
                    ' SqlException caught below.
                    sqlComm.ExecuteNonQuery()
                End Using
                ' Closing here runs only on the success path; on failure the connection is closed
                ' when End Using disposes it.
                sqlConn.Close()
            End Using
        Catch ex As Threading.ThreadAbortException
            ' A ThreadAbortException is rethrown with a bare Throw, which keeps its stack trace
            ' and stops the general handler below from wrapping it. The runtime re-raises this
            ' exception type at the end of any Catch block in any case.
            Throw
        Catch ex As Exception
            ' Every other exception, SqlException included, becomes an ApplicationException whose
            ' message starts with the method and table name. The original exception is kept as
            ' InnerException, so callers can still examine the SQL error number and stack trace.
            Throw New ApplicationException("clsDbhTag.Insert: Error inserting record to table ""hTag"": " & ex.Message, ex)
        End Try

        ' This line is reached only after ExecuteNonQuery has returned without an exception. The
        ' Guid returned is the same value stored in TagID, so the caller can use it to find or
        ' reference the new row.
        Return pId

    End Function

End Class
