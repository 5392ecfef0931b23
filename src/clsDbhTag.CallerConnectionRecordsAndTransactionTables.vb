' Reads rows of the hTag table from SQL Server into three shapes: the typed set clsDshTag, the
' typed table clsDthTag, or a single clsDrhTag row. Each query method starts from a SELECT naming
' the same column list. It may then add a WHERE built from the caller's SqlParameters or from a
' TagID key, and may add an ORDER BY that ValidateOrderBy screens before it is appended. A
' SqlDataAdapter then runs the query. The GetDataRow and GetDataTable methods also attach the
' caller's SqlTransaction to the command. Any failure other than a thread abort reaches the caller
' as an ApplicationException wrapping the original error.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbhTag

#Region "GetDataSet"

   ''' <summary>
   ''' <para>Get all records from the "dbo.hTag" table 
   ''' using the specified sort order and filtered by the specified parameters.</para>
   ''' </summary>
   ''' <param name="strOrderBy">The sort order.</param>
   ''' <param name="scConnection">The SqlConnection to use.</param>
   ''' <param name="aspParams">The parameters to filter on.</param>
   ''' <returns>A clsDshTag containing all matching records.</returns>
   ''' <exception cref="ApplicationException"></exception>
   ''' <remarks></remarks>
   Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String,
                                             ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDshTag

      ' Left unassigned here. The Return below is reached only after the Using block has created
      ' and filled the set; every other path leaves through a Throw.
      Dim dshTag As clsDshTag

      Try

         '   SQL injection safety
         Dim lstWhere As New List(Of String)
         ' The base query comes first, then the WHERE, then the ORDER BY. SQL needs the clauses in
         ' that order, so appending them in any other order would produce an invalid statement.
         Dim strSQL As String =
               "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], " &
               "[TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], " &
               "[TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], [TagInspector], " &
               "[TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " &
               "[TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], " &
               "[TagSentToNav] FROM [hTag]"
         ' Each parameter becomes one condition named after itself. For example, "@TagGrowerName"
         ' holding "A%" and "@TagLevel" holding the Integer 3 give "[TagGrowerName] LIKE
         ' @TagGrowerName AND [TagLevel] = @TagLevel".
         For Each prm In aspParams
            ' This Throw sits inside the Try. The generic Catch below therefore wraps it in a
            ' second ApplicationException, and the caller sees this message as the InnerException.
            If prm.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prm.ParameterName)
            ' Only String values get LIKE, so % and _ in them act as wildcards. Values of other
            ' types, including Nothing and DBNull.Value, fail this TypeOf test and get an equality
            ' test instead.
            If TypeOf prm.Value Is String Then
               ' Trim("@"c) strips '@' from both ends to get the column name, so each parameter
               ' name must be "@" plus an hTag column. Any other name makes SQL Server reject the
               ' statement, and that error comes back through the Catch.
               lstWhere.Add("[" & prm.ParameterName.Trim("@"c) & "] LIKE " & prm.ParameterName)
            Else
               lstWhere.Add("[" & prm.ParameterName.Trim("@"c) & "] = " & prm.ParameterName)
            End If
         Next
         ' Join with " AND " means a row must meet every condition. An empty ParamArray leaves
         ' lstWhere empty, so no WHERE is added and all rows come back in the requested order.
         If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
         ' The sort order is screened after the WHERE has been built but before it is appended. A
         ' rejected value throws inside the Try and is wrapped like any other failure.
         ValidateOrderBy(strOrderBy)
         strSQL &= " ORDER BY " & strOrderBy

         ' No transaction is passed here. If the connection has a pending local transaction,
         ' ADO.NET refuses to run the command; the transaction-taking GetDataRow and GetDataTable
         ' methods cover that case.
         Using scmSelectSql As New SqlCommand(strSQL, scConnection)

            ' The caller's own SqlParameter objects are added, not copies. A SqlParameter can
            ' belong to only one SqlParameterCollection, so each call needs fresh parameter
            ' objects.
            scmSelectSql.Parameters.AddRange(aspParams)

            Using sdaSqlDataAdapter As New SqlDataAdapter(scmSelectSql)
               dshTag = New clsDshTag
               ' Fill opens the connection if it is closed and restores it to closed afterwards.
               ' The rows go into the set's table named "hTag".
               sdaSqlDataAdapter.Fill(dshTag, "hTag")
            End Using
         End Using
      Catch ex As System.Threading.ThreadAbortException
         ' Rethrown unchanged so the thread abort isn't turned into an ApplicationException by the
         ' generic Catch below.
         Throw
      Catch ex As Exception
         ' Wraps every other failure with the table name and the original message, keeping the
         ' original as InnerException. This method reports itself under the prefix
         ' "clsDbhTag.GetDataSet".
         Throw New ApplicationException("clsDbhTag.GetDataSet: Error retrieving data from table " & Chr(34) & "hTag" & Chr(34) & ": " & ex.Message, ex)
      End Try

      Return dshTag

   End Function

   ''' <summary>
   ''' <para>Get the records for the spcified Primary Key from the "dbo.hTag" table.</para>
   ''' </summary>
   ''' <param name="scConnection">The SqlConnection to use.</param>
   ''' <param name="guidTagID">The key field.</param>
   ''' <returns>A clsDshTag containing the matching record.</returns>
   ''' <exception cref="ApplicationException"/>
   ''' <remarks></remarks>
   Friend Shared Overloads Function GetDataSet(ByVal scConnection As SqlConnection,
                                               ByVal guidTagID As System.Guid) As clsDshTag

      ' Only assigned inside the Using block; the Return is reached only after a successful Fill.
      Dim dshTags As clsDshTag

      Try

         ' Fixed text with the key passed as @TagID, so nothing from the caller is concatenated
         ' into this statement.
         Dim strSQL As String = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], " &
                                "[TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], " &
                                "[TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                                "[TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], " &
                                "[TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                                "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], " &
                                "[TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], " &
                                "[TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] " &
                                "FROM [hTag] WHERE [TagID] = @TagID"

         Using scmSelectSql As New SqlCommand(strSQL, scConnection)

            ' AddWithValue infers the SQL type from the Guid argument, so @TagID is sent as a
            ' uniqueidentifier and compared directly with [TagID].
            scmSelectSql.Parameters.AddWithValue("@TagID", guidTagID)

            Using sdaSqlDataAdapter As New SqlDataAdapter(scmSelectSql)
               dshTags = New clsDshTag
               ' A key with no matching row leaves the "hTag" table empty. The method still
               ' returns the set, never Nothing, so callers must check the row count.
               sdaSqlDataAdapter.Fill(dshTags, "hTag")
            End Using
         End Using
      Catch ex As System.Threading.ThreadAbortException
         ' A thread abort passes through unchanged, with no wrapping.
         Throw
      Catch ex As Exception
         ' Any other failure, including a closed or broken connection, comes back as an
         ' ApplicationException holding the original error.
         Throw New ApplicationException("clsDbhTag.GetDataSet: Error retrieving data from table " & Chr(34) & "hTag" & Chr(34) & ": " & ex.Message, ex)
      End Try

      Return dshTags

   End Function

   ''' <summary>
   ''' <para>Get the records for the spcified Primary Key from the "dbo.hTag" table 
   ''' using the specified sort order.</para>
   ''' </summary>
   ''' <param name="strOrderBy">The sort order.</param>
   ''' <param name="scConnection">The SqlConnection to use.</param>
   ''' <param name="guidTagID">The key field.</param>
   ''' <returns>A clsDshTag containing the matching record.</returns>
   ''' <exception cref="ApplicationException"/>
   ''' <remarks></remarks>
   Friend Shared Overloads Function GetDataSetSort(ByVal strOrderBy As String,
                                                   ByVal scConnection As SqlConnection,
                                                   ByVal guidTagID As System.Guid) As clsDshTag

      ' Assigned only after the sort order has passed screening and the query has been built.
      Dim dshTags As clsDshTag

      Try

         ' Screening happens before the SQL text exists, so an unacceptable sort order fails
         ' before anything is sent to the server. The Catch below wraps that failure.
         ValidateOrderBy(strOrderBy)
         ' ORDER BY is appended after the key filter, because SQL requires WHERE to come before
         ' ORDER BY.
         Dim strSQL As String = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], " &
                                "[TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], " &
                                "[TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                                "[TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], " &
                                "[TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                                "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], " &
                                "[TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], " &
                                "[TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] " &
                                "FROM [hTag] WHERE [TagID] = @TagID ORDER BY " & strOrderBy

         Using scmSelectSql As New SqlCommand(strSQL, scConnection)

            ' The key travels as a typed parameter; only strOrderBy, screened above, is joined
            ' into the text.
            scmSelectSql.Parameters.AddWithValue("@TagID", guidTagID)

            Using sdaSqlDataAdapter As New SqlDataAdapter(scmSelectSql)
               dshTags = New clsDshTag
               ' Fills the set's "hTag" table with the matching rows. An unmatched key gives an
               ' empty table, not Nothing.
               sdaSqlDataAdapter.Fill(dshTags, "hTag")
            End Using
         End Using
      Catch ex As System.Threading.ThreadAbortException
         ' Thread aborts go up unchanged.
         Throw
      Catch ex As Exception
         ' Wrapped errors from this method carry the same "clsDbhTag.GetDataSet" prefix as the
         ' unsorted key lookup.
         Throw New ApplicationException("clsDbhTag.GetDataSet: Error retrieving data from table " & Chr(34) & "hTag" & Chr(34) & ": " & ex.Message, ex)
      End Try

      Return dshTags

   End Function

#End Region

#Region "GetRecord"

   ''' <summary>
   ''' <para>Get the records for the spcified Primary Key from the "dbo.hTag" table.</para>
   ''' </summary>
   ''' <param name="scConnection">The SqlConnection to use.</param>
   ''' <param name="guidTagID">The key field.</param>
   ''' <returns>A clsDshTag containing the matching record.</returns>
   ''' <exception cref="ApplicationException"/>
   ''' <remarks></remarks>
   Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal guidTagID As System.Guid) As clsDshTag

      ' The set is created inside the Using block; every path that reaches the Return has filled
      ' it.
      Dim dshTag As clsDshTag

      Try

         ' The same key query as GetDataSet(scConnection, guidTagID). The two differ only in the
         ' method name used in the error message.
         Dim strSQL As String = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], " &
                                "[TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], " &
                                "[TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                                "[TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], " &
                                "[TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                                "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], " &
                                "[TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], " &
                                "[TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] " &
                                "FROM [hTag] WHERE [TagID] = @TagID"

         Using scmSelectSql As New SqlCommand(strSQL, scConnection)

            ' The Guid argument makes AddWithValue send @TagID as a uniqueidentifier.
            scmSelectSql.Parameters.AddWithValue("@TagID", guidTagID)

            Using sdaSqlDataAdapter As New SqlDataAdapter(scmSelectSql)
               dshTag = New clsDshTag
               ' Fill opens a closed connection for the query and closes it again afterwards. An
               ' open connection is left open.
               sdaSqlDataAdapter.Fill(dshTag, "hTag")
            End Using
         End Using
      Catch ex As System.Threading.ThreadAbortException
         ' The abort is passed on as is.
         Throw
      Catch ex As Exception
         ' Failures are reported under the "clsDbhTag.GetRecord" prefix, with the original
         ' exception as InnerException.
         Throw New ApplicationException("clsDbhTag.GetRecord: Error retrieving data from table " & Chr(34) & "hTag" & Chr(34) & ": " & ex.Message, ex)
      End Try

      Return dshTag

   End Function

   ''' <summary>
   ''' <para>Get the records for the spcified parameters in the "dbo.hTag" table.</para>
   ''' </summary>
   ''' <param name="scConnection">The SqlConnection to use.</param>
   ''' <param name="aspParams">The parameters to filter on.</param>
   ''' <returns>A clsDshTag containing all matching records.</returns>
   ''' <exception cref="ApplicationException">Thrown if parameters aren't beginning with "@".</exception>
   ''' <remarks></remarks>
   Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDshTag

      ' Filled inside the Using block below; a failure before that point leaves through the Catch.
      Dim dshTag As clsDshTag

      Try
         '   SQL injection safety
         Dim lstWhere As New List(Of String)

         ' Starts with no WHERE; the loop below decides whether one is added.
         Dim strSQL As String = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], " &
                                "[TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], " &
                                "[TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                                "[TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], " &
                                "[TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                                "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], " &
                                "[TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], " &
                                "[TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] " &
                                "FROM [hTag]"
         ' Unlike GetRecordLike, every parameter becomes an equality test. A String value of "A%"
         ' here matches only the literal text "A%", not every value starting with "A".
         For Each prm In aspParams
            ' Thrown inside the Try, so the caller receives it wrapped in the "GetRecord"
            ' ApplicationException.
            If prm.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prm.ParameterName)
            ' The column name is the parameter name with '@' trimmed from both ends.
            ' "@TagGrowerNo" therefore yields "[TagGrowerNo] = @TagGrowerNo".
            lstWhere.Add("[" & prm.ParameterName.Trim("@"c) & "] = " & prm.ParameterName)
         Next
         ' With no parameters the query has no filter, and the whole table is read into the set.
         If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

         Using scmSelectSql As New SqlCommand(strSQL, scConnection)

            ' These are the caller's parameter objects, and each may sit in only one collection.
            ' Passing the same SqlParameter to a second call makes AddRange fail.
            scmSelectSql.Parameters.AddRange(aspParams)

            Using sdaSqlDataAdapter As New SqlDataAdapter(scmSelectSql)
               dshTag = New clsDshTag
               ' Every matching row is loaded, not just one, despite the method's name.
               sdaSqlDataAdapter.Fill(dshTag, "hTag")
            End Using
         End Using
      Catch ex As System.Threading.ThreadAbortException
         ' Thread aborts are not wrapped.
         Throw
      Catch ex As Exception
         ' Other errors, including an unknown column in a parameter name, arrive as an
         ' ApplicationException with the original inside.
         Throw New ApplicationException("clsDbhTag.GetRecord: Error retrieving data from table " & Chr(34) & "hTag" & Chr(34) & ": " & ex.Message, ex)
      End Try

      Return dshTag

   End Function

   ''' <summary>
   ''' <para>Get the records for the spcified parameters in the "dbo.hTag" table.</para>
   ''' </summary>
   ''' <param name="scConnection">The SqlConnection to use.</param>
   ''' <param name="aspParams">The parameters to filter on.</param>
   ''' <returns>A clsDshTag containing all matching records.</returns>
   ''' <exception cref="ApplicationException">Thrown if parameters aren't beginning with "@".</exception>
   ''' <remarks></remarks>
   Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDshTag

      ' Assigned only once the command and adapter exist; the Return follows a successful Fill.
      Dim dshTag As clsDshTag

      Try
         '   SQL injection safety
         Dim lstWhere As New List(Of String)

         ' The base query without a filter; conditions are appended after the loop.
         Dim strSQL As String = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], " &
                                "[TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], " &
                                "[TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                                "[TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], " &
                                "[TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                                "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], " &
                                "[TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], " &
                                "[TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] " &
                                "FROM [hTag]"
         ' The clause for each parameter depends on its value's runtime type. "@TagPaddockName"
         ' holding "North%" becomes a LIKE, while "@TagNoofBales" holding 4 becomes
         ' "[TagNoofBales] = @TagNoofBales".
         For Each prm In aspParams
            ' A name without a leading '@' stops the call before any SQL runs. The wrapped
            ' exception carries this message inside.
            If prm.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prm.ParameterName)
            ' The choice depends on the value, not on the column's type. A number passed as the
            ' String "4" therefore gets a LIKE test.
            If TypeOf prm.Value Is String Then
               lstWhere.Add("[" & prm.ParameterName.Trim("@"c) & "] LIKE " & prm.ParameterName)
            Else
               lstWhere.Add("[" & prm.ParameterName.Trim("@"c) & "] = " & prm.ParameterName)
            End If
         Next
         ' The AND-joined list narrows the result with every added parameter. With none, every row
         ' is returned.
         If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

         Using scmSelectSql As New SqlCommand(strSQL, scConnection)

            ' Each SqlParameter joins this command's collection and cannot be reused in another
            ' command's collection.
            scmSelectSql.Parameters.AddRange(aspParams)

            Using sdaSqlDataAdapter As New SqlDataAdapter(scmSelectSql)
               dshTag = New clsDshTag
               ' Loads all matching rows into the set's "hTag" table.
               sdaSqlDataAdapter.Fill(dshTag, "hTag")
            End Using
         End Using
      Catch ex As System.Threading.ThreadAbortException
         ' Passed on untouched.
         Throw
      Catch ex As Exception
         ' This method's errors are reported under the "clsDbhTag.GetRecord" prefix.
         Throw New ApplicationException("clsDbhTag.GetRecord: Error retrieving data from table " & Chr(34) & "hTag" & Chr(34) & ": " & ex.Message, ex)
      End Try

      Return dshTag

   End Function

#End Region

#Region "GetDataRow"

   ''' <summary>
   ''' <para>Get the first record from the "dbo.hTag" table.</para>
   ''' </summary>
   ''' <param name="scConnection">The SqlConnection to use.</param>
   ''' <param name="stTransaction">The SqlTransaction to use.</param>
   ''' <returns>A clsDrhTag containing the first record (or Nothing if no records were found).</returns>
   ''' <exception cref="ApplicationException"></exception>
   ''' <remarks></remarks>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection,
                                     ByVal stTransaction As SqlTransaction) As clsDbhTag.clsDrhTag

      ' Starts as Nothing, so an empty result returns Nothing rather than throwing.
      Dim drhTag As clsDbhTag.clsDrhTag = Nothing

      Try
         ' The query has no WHERE or ORDER BY, so the whole table is read just to take one row.
         Dim strSQL As String = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], " &
                                "[TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], " &
                                "[TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                                "[TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], " &
                                "[TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                                "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], " &
                                "[TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], " &
                                "[TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] " &
                                "FROM [hTag]"

         ' The transaction goes to the command because ADO.NET refuses to run a command on a
         ' connection with a pending local transaction unless the command carries that
         ' transaction. Passing Nothing suits a connection with no open transaction.
         Using scmSelectSql As New SqlCommand(strSQL, scConnection, stTransaction)

            Using sdaSqlDataAdapter As New SqlDataAdapter(scmSelectSql)

               'Create the DataTable object
               Using dthTag As New clsDbhTag.clsDthTag
                  ' Fill on a DataTable matches the result columns to the typed table's columns by
                  ' name.
                  sdaSqlDataAdapter.Fill(dthTag)
                  ' Without an ORDER BY, SQL Server does not promise any row order. Which row
                  ' counts as "first" is therefore not fixed between calls.
                  If dthTag.Rows.Count > 0 Then drhTag = dthTag.Rows(0)
               End Using
            End Using
         End Using
      Catch ex As System.Threading.ThreadAbortException
         ' Thread aborts are not converted.
         Throw
      Catch ex As Exception
         ' Any other failure is wrapped with the "clsDbhTag.GetDataRow" prefix and the original as
         ' InnerException.
         Throw New ApplicationException("clsDbhTag.GetDataRow: Error retrieving data from table " & Chr(34) & "hTag" & Chr(34) & ": " & ex.Message, ex)
      End Try

      Return drhTag

   End Function

   ''' <summary>
   ''' <para>Get the first record from the "dbo.hTag" table.</para>
   ''' </summary>
   ''' <param name="scConnection">The SqlConnection to use.</param>
   ''' <param name="stTransaction">The SqlTransaction to use.</param>
   ''' <param name="aspParams">The parameters to filter on.</param>
   ''' <returns>A clsDrhTag containing the first record (or Nothing if no records were found).</returns>
   ''' <exception cref="ApplicationException">Thrown it parameters aren't beginning with "@".</exception>
   ''' <remarks></remarks>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection,
                                     ByVal stTransaction As SqlTransaction,
                                     ByVal ParamArray aspParams As SqlParameter()) As clsDbhTag.clsDrhTag

      ' Remains Nothing when no row satisfies the filter.
      Dim drhTag As clsDbhTag.clsDrhTag = Nothing

      Try
         '   SQL injection safety
         Dim lstWhere As New List(Of String)

         ' The filter, if any, is appended after the loop; no ORDER BY is ever added here.
         Dim strSQL As String = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], " &
                                "[TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], " &
                                "[TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                                "[TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], " &
                                "[TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                                "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], " &
                                "[TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], " &
                                "[TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] " &
                                "FROM [hTag]"
         ' Each parameter adds an exact-match condition. Passing "@TagLotNo" = 12 and "@TagLevel"
         ' = 1 yields "[TagLotNo] = @TagLotNo AND [TagLevel] = @TagLevel".
         For Each prm In aspParams
            ' Thrown inside the Try, so it reaches the caller wrapped by the Catch below.
            If prm.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prm.ParameterName)
            ' Strings are compared with "=" here, so wildcard characters in them are matched
            ' literally.
            lstWhere.Add("[" & prm.ParameterName.Trim("@"c) & "] = " & prm.ParameterName)
         Next
         ' An empty ParamArray gives no WHERE, which behaves like the two-argument GetDataRow
         ' overload.
         If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

         ' Enlists the command in the caller's transaction, so the read can run on a connection
         ' that has one pending.
         Using scmSelectSql As New SqlCommand(strSQL, scConnection, stTransaction)

            ' Parameter names added here must match the @ placeholders written into the WHERE,
            ' which holds by construction because both come from the same objects.
            scmSelectSql.Parameters.AddRange(aspParams)

            Using sdaSqlDataAdapter As New SqlDataAdapter(scmSelectSql)

               'Create the DataTable object
               Using dthTag As New clsDbhTag.clsDthTag
                  ' Loads every matching row, although only the first is kept.
                  sdaSqlDataAdapter.Fill(dthTag)
                  ' When several rows match, the one taken depends on the order the server
                  ' returns, since no ORDER BY is given.
                  If dthTag.Rows.Count > 0 Then drhTag = dthTag.Rows(0)
               End Using
            End Using
         End Using
      Catch ex As System.Threading.ThreadAbortException
         ' Not wrapped.
         Throw
      Catch ex As Exception
         ' Wrapped under the "clsDbhTag.GetDataRow" prefix with the original error inside.
         Throw New ApplicationException("clsDbhTag.GetDataRow: Error retrieving data from table " & Chr(34) & "hTag" & Chr(34) & ": " & ex.Message, ex)
      End Try

      Return drhTag

   End Function

   ''' <summary>
   ''' <para>Get the first record from the "dbo.hTag" table.</para>
   ''' </summary>
   ''' <param name="scConnection">The SqlConnection to use.</param>
   ''' <param name="stTransaction">The SqlTransaction to use.</param>
   ''' <param name="aspParams">The parameters to filter on.</param>
   ''' <returns>A clsDrhTag containing the first record (or Nothing if no records were found).</returns>
   ''' <exception cref="ApplicationException">Thrown it parameters aren't beginning with "@".</exception>
   ''' <remarks></remarks>
   Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection,
                                         ByVal stTransaction As SqlTransaction,
                                         ByVal ParamArray aspParams As SqlParameter()) As clsDbhTag.clsDrhTag

      ' Stays Nothing if the LIKE and equality conditions match no row.
      Dim drhTag As clsDbhTag.clsDrhTag = Nothing

      Try
         '   SQL injection safety
         Dim lstWhere As New List(Of String)

         ' The base SELECT; conditions follow, with no ORDER BY.
         Dim strSQL As String = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], " &
                                "[TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], " &
                                "[TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                                "[TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], " &
                                "[TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                                "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], " &
                                "[TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], " &
                                "[TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] " &
                                "FROM [hTag]"
         ' Chooses between LIKE and "=" per parameter, as GetRecordLike does, but keeps only one
         ' row of the result.
         For Each prm In aspParams
            ' A missing '@' is reported through the wrapped ApplicationException.
            If prm.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prm.ParameterName)
            ' String values become patterns. "@TagRFiD" holding "AB%" matches every tag whose RFiD
            ' begins with "AB".
            If TypeOf prm.Value Is String Then
               lstWhere.Add("[" & prm.ParameterName.Trim("@"c) & "] LIKE " & prm.ParameterName)
            Else
               ' Non-String values, Nothing and DBNull.Value are compared with "=".
               lstWhere.Add("[" & prm.ParameterName.Trim("@"c) & "] = " & prm.ParameterName)
            End If
         Next
         ' Conditions are AND-joined; with no parameters, every row is eligible to be the first.
         If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

         ' Uses the caller's transaction so the query is allowed on a connection with a pending
         ' transaction.
         Using scmSelectSql As New SqlCommand(strSQL, scConnection, stTransaction)

            ' Each SqlParameter can belong to one collection only, so callers must not reuse them
            ' across calls.
            scmSelectSql.Parameters.AddRange(aspParams)

            Using sdaSqlDataAdapter As New SqlDataAdapter(scmSelectSql)

               'Create the DataTable object
               Using dthTag As New clsDbhTag.clsDthTag
                  ' A broad pattern can load many rows here even though one is returned.
                  sdaSqlDataAdapter.Fill(dthTag)
                  ' Takes whichever row the server returned first, which no ORDER BY fixes.
                  If dthTag.Rows.Count > 0 Then drhTag = dthTag.Rows(0)
               End Using
            End Using
         End Using
      Catch ex As System.Threading.ThreadAbortException
         ' Thread aborts propagate untouched.
         Throw
      Catch ex As Exception
         ' These errors carry the "clsDbhTag.GetDataRow" prefix.
         Throw New ApplicationException("clsDbhTag.GetDataRow: Error retrieving data from table " & Chr(34) & "hTag" & Chr(34) & ": " & ex.Message, ex)
      End Try

      Return drhTag

   End Function

   ''' <summary>
   ''' <para>Get the record for the spcified Primary Key from the "dbo.hTag" table.</para>
   ''' </summary>
   ''' <param name="scConnection">The SqlConnection to use.</param>
   ''' <param name="stTransaction">The SqlTransaction to use.</param>
   ''' <param name="guidTagID">The key field.</param>
   ''' <returns>A clsDrhTag containing the matching record (or Nothing if the record wasnt found).</returns>
   ''' <exception cref="ApplicationException"></exception>
   ''' <remarks></remarks>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection,
                                     ByVal stTransaction As SqlTransaction,
                                     ByVal guidTagID As System.Guid) As clsDbhTag.clsDrhTag

      ' Nothing is returned when no row has this TagID.
      Dim drhTag As clsDbhTag.clsDrhTag = Nothing

      Try

         ' Filters on the key through @TagID; nothing from the caller is joined into the text.
         Dim strSQL As String = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], " &
                                "[TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], " &
                                "[TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                                "[TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], " &
                                "[TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                                "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], " &
                                "[TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], " &
                                "[TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] " &
                                "FROM [hTag] WHERE [TagID] = @TagID"

         ' Runs inside the caller's transaction, so the read can happen on a connection that has
         ' one pending.
         Using scmSelectSql As New SqlCommand(strSQL, scConnection, stTransaction)

            ' The Guid argument makes @TagID a uniqueidentifier parameter.
            scmSelectSql.Parameters.AddWithValue("@TagID", guidTagID)

            Using sdaSqlDataAdapter As New SqlDataAdapter(scmSelectSql)

               Using dthTag As New clsDbhTag.clsDthTag
                  ' Fills the typed table with the rows whose TagID equals the key.
                  sdaSqlDataAdapter.Fill(dthTag)
                  ' With no match, Rows.Count is 0 and drhTag keeps its Nothing.
                  If dthTag.Rows.Count > 0 Then drhTag = dthTag.Rows(0)
               End Using
            End Using
         End Using
      Catch ex As System.Threading.ThreadAbortException
         ' Rethrown without wrapping.
         Throw
      Catch ex As Exception
         ' Other errors are wrapped under the "clsDbhTag.GetDataRow" prefix.
         Throw New ApplicationException("clsDbhTag.GetDataRow: Error retrieving data from table " & Chr(34) & "hTag" & Chr(34) & ": " & ex.Message, ex)
      End Try

      Return drhTag

   End Function

#End Region

#Region "GetDataTable"

   ''' <summary>
   ''' <para>Get all records from the "dbo.hTag" table.</para>
   ''' </summary>
   ''' <param name="scConnection">The SqlConnection to use.</param>
   ''' <param name="stTransaction">The SqlTransaction to use.</param>
   ''' <returns>A clsDthTag containing all records (an empty table if no records were found).</returns>
   ''' <exception cref="ApplicationException"></exception>
   ''' <remarks></remarks>
   Friend Shared Overloads Function GetDataTable(ByVal scConnection As SqlConnection,
                                                 ByVal stTransaction As SqlTransaction) As clsDbhTag.clsDthTag

      ' Created inside the Using block; the Return runs only after Fill succeeds.
      Dim dthTag As clsDbhTag.clsDthTag

      Try
         ' Neither filter nor ORDER BY is added, so every row comes back in whatever order the
         ' server gives.
         Dim strSQL As String = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], " &
                                "[TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], " &
                                "[TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                                "[TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], " &
                                "[TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                                "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], " &
                                "[TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], " &
                                "[TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] " &
                                "FROM [hTag]"

         ' Carries the caller's transaction, which lets the read run on a connection with a
         ' pending transaction.
         Using scmSelectSql As New SqlCommand(strSQL, scConnection, stTransaction)
            Using sdaSqlDataAdapter As New SqlDataAdapter(scmSelectSql)

               'Create the DataTable object
               dthTag = New clsDbhTag.clsDthTag

               ' An empty hTag table leaves the typed table with no rows; it is returned, not
               ' Nothing.
               sdaSqlDataAdapter.Fill(dthTag)
            End Using
         End Using
      Catch ex As System.Threading.ThreadAbortException
         ' Thread aborts are passed through as they are.
         Throw
      Catch ex As Exception
         ' Any other failure comes back as an ApplicationException with the
         ' "clsDbhTag.GetDataTable" prefix.
         Throw New ApplicationException("clsDbhTag.GetDataTable: Error retrieving data from table " & Chr(34) & "hTag" & Chr(34) & ": " & ex.Message, ex)
      End Try

      Return dthTag

   End Function

   ''' <summary>
   ''' <para>Get all records from the "dbo.hTag" table
   ''' using the specified sort order.</para>
   ''' </summary>
   ''' <param name="strOrderBy">The sort order.</param>
   ''' <param name="scConnection">The SqlConnection to use.</param>
   ''' <param name="stTransaction">The SqlTransaction to use.</param>
   ''' <returns>A clsDthTag containing all records (an empty table if no records were found).</returns>
   ''' <exception cref="ApplicationException"></exception>
   ''' <remarks></remarks>
   Friend Shared Overloads Function GetDataTableSort(ByVal strOrderBy As String,
                                                     ByVal scConnection As SqlConnection,
                                                     ByVal stTransaction As SqlTransaction) As clsDbhTag.clsDthTag

      ' Assigned only after screening and query construction have succeeded.
      Dim dthTag As clsDbhTag.clsDthTag

      Try
         ' The sort order is screened before it is joined into the SQL text, and a rejection is
         ' wrapped by the Catch below.
         ValidateOrderBy(strOrderBy)
         ' ORDER BY is the only clause appended, since this method reads the whole table.
         Dim strSQL As String = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], " &
                                "[TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], " &
                                "[TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                                "[TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], " &
                                "[TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                                "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], " &
                                "[TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], " &
                                "[TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] " &
                                "FROM [hTag] ORDER BY " & strOrderBy

         ' Uses the caller's transaction, as GetDataTable does.
         Using scmSelectSql As New SqlCommand(strSQL, scConnection, stTransaction)
            Using sdaSqlDataAdapter As New SqlDataAdapter(scmSelectSql)

               'Create the DataTable object
               dthTag = New clsDbhTag.clsDthTag

               ' Rows arrive in the order strOrderBy names; an empty table yields an empty typed
               ' table.
               sdaSqlDataAdapter.Fill(dthTag)
            End Using
         End Using
      Catch ex As System.Threading.ThreadAbortException
         ' Thread aborts are not wrapped.
         Throw
      Catch ex As Exception
         ' Errors here share the "clsDbhTag.GetDataTable" prefix with the unsorted version.
         Throw New ApplicationException("clsDbhTag.GetDataTable: Error retrieving data from table " & Chr(34) & "hTag" & Chr(34) & ": " & ex.Message, ex)
      End Try

      ' Always a filled typed table, possibly empty; failures never reach this line.
      Return dthTag

   End Function

#End Region

#Region "Helpers"

   ''' <summary>
   ''' <para>Rejects a sort order that is anything other than hTag column names, each with an
   ''' optional direction (e.g. "TagTagNo DESC, [TagSeason]").</para>
   ''' </summary>
   ''' <param name="strOrderBy">The sort order.</param>
   ''' <exception cref="ApplicationException">Thrown if the sort order holds anything else.</exception>
   Private Shared Sub ValidateOrderBy(ByVal strOrderBy As String)
      ' CheckOrderBy rejects ';', quotes, '-', '=', parentheses, further words and an empty
      ' string. "TagSeason DESC, [TagLotNo]" passes. Nothing skips the check entirely.
      CheckOrderBy(strOrderBy)
   End Sub

#End Region

End Class
