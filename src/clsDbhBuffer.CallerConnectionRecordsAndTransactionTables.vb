Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbhBuffer

	' ---------------------------------------------------------------------------------------
	' GetDataSet
	'
	''' <summary>
	''' Retrieves records into a DataSet from the hBuffer table that match the supplied criteria.
	''' </summary>
	''' <param name="strOrderBy">The column name(s) to order by.</param>
	''' <param name="scConnection">.NET SqlConnection.</param>
	''' <param name="guidBufferID"></param>
	''' <return>Returns a populated instance of clsDshBuffer.</return>
	''' <remarks>An error in this method will throw an exception.</remarks>
	' ---------------------------------------------------------------------------------------
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
	                                      ByVal scConnection As SqlConnection, _
	                                      ByVal guidBufferID As Guid) As clsDshBuffer

		' Every failure inside this Try reaches the caller as an ApplicationException with the
		' original as InnerException, including the exception from the sort check just
		' below. Only a ThreadAbortException escapes unwrapped, because its catch is listed before
		' the general one.
		Try

			' Only column names, brackets, commas and ASC/DESC are allowed in the sort clause.
			' strOrderBy is pasted into the SQL text rather than passed as a parameter, so
			' CheckOrderBy alone decides what can reach the server.
			CheckOrderBy(strOrderBy)

			' Initialise variables
			Dim strSQL As String = "SELECT " & _
				"[BufferID], " & _
				"[BufferBatch], " & _
				"[BufferRFID], " & _
				"[BufferReaderName], " & _
				"[BufferReaderCode], " & _
				"[BufferDirection], " & _
				"[BufferLatitude], " & _
				"[BufferLongitude], " & _
				"[BufferCreated], " & _
				"[BufferIsSent], " & _
				"[BufferSentDateTime] " & _
				"FROM [hBuffer] " & _
				"WHERE [BufferID] = @BufferID " & _
				"ORDER BY " & strOrderBy

			' Use base class' connection and transaction - DO NOT nest Using constructs. 
			Using scoCommand As New SqlCommand(strSQL, scConnection)
				' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid. The sort only
				' orders rows that share this one BufferID.
				scoCommand.Parameters.AddWithValue("@BufferID", guidBufferID)
				Using sdaDataAdapter As New SqlDataAdapter(scoCommand)

					' Make the data adaptor do all the work!
					GetDataSetSort = New clsDshBuffer
					' Fill puts rows into the DataSet table named "hBuffer", creating a plain
					' table if the dataset has none by that name. Fill opens a closed connection
					' and closes it again afterwards; an open connection is left open. No
					' transaction is set on this command, so on a connection with a pending local
					' transaction the execute fails, and that error is wrapped below.
					sdaDataAdapter.Fill(GetDataSetSort, "hBuffer")

				End Using
			End Using

		Catch exThread As System.Threading.ThreadAbortException

			' Do not log a ThreadAbortException, just let it go...
			Throw ' as per Microsoft's recommendation

		Catch ex As Exception

			' Pass exception back to the user
			Throw New ApplicationException("clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)

		End Try

	End Function

	' ---------------------------------------------------------------------------------------
	' GetRecord
	'
	''' <summary>
	''' Retrieves records into a DataSet from the hBuffer table that match the supplied criteria.
	''' </summary>
	''' <param name="scConnection">.NET SqlConnection.</param>
	''' <param name="guidBufferID"></param>
	''' <return>Returns a populated instance of clsDshBuffer.</return>
	''' <remarks>An error in this method will throw an exception.</remarks>
	' ---------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetRecord(ByVal scConnection As SqlConnection, _
	                                           ByVal guidBufferID As Guid) As clsDshBuffer

		' A dataset is returned even when no row has this BufferID. Check the hBuffer table's row
		' count rather than testing the result for Nothing.
		Try

			' Initialise variables
			Dim strSQL As String = "SELECT " & _
				"[BufferID], " & _
				"[BufferBatch], " & _
				"[BufferRFID], " & _
				"[BufferReaderName], " & _
				"[BufferReaderCode], " & _
				"[BufferDirection], " & _
				"[BufferLatitude], " & _
				"[BufferLongitude], " & _
				"[BufferCreated], " & _
				"[BufferIsSent], " & _
				"[BufferSentDateTime] " & _
				"FROM [hBuffer] " & _
				"WHERE [BufferID] = @BufferID"

			' Use base class' connection and transaction - DO NOT nest Using constructs. 
			Using scoCommand As New SqlCommand(strSQL, scConnection)
				scoCommand.Parameters.AddWithValue("@BufferID", guidBufferID)
				Using sdaDataAdapter As New SqlDataAdapter(scoCommand)

					' Make the data adaptor do all the work!
					GetRecord = New clsDshBuffer
					' The table name passed to Fill decides which DataSet table receives the rows.
					' The connection is opened and closed by Fill when it starts out closed.
					sdaDataAdapter.Fill(GetRecord, "hBuffer")

				End Using
			End Using

		Catch exThread As System.Threading.ThreadAbortException

			' Do not log a ThreadAbortException, just let it go...
			Throw ' as per Microsoft's recommendation

		Catch ex As Exception

			' Pass exception back to the user
			Throw New ApplicationException("clsDbhBuffer.GetRecord: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)

		End Try

	End Function

	' ---------------------------------------------------------------------------------------
	' GetRecord
	'
	''' <summary>
	''' Retrieves records into a DataSet from the hBuffer table that match the supplied criteria.
	''' </summary>
	''' <param name="scConnection">.NET SqlConnection.</param>
	''' <param name="aspParams">One or more unnamed SqlParameter's to locate the specific record. Each added as 'AND' condition. Use GetDataSetLike for 'LIKE' selects. Use GetDataSet for named, custom selects.</param>
	''' <return>Returns a populated DataSet of clsDshBuffer.</return>
	''' <remarks>An error in this method will throw an exception.</remarks>
	' ---------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetRecord(ByVal scConnection As SqlConnection, _
	                                           ByVal ParamArray aspParams() As SqlParameter) As clsDshBuffer

		Dim aListOfWhereClauses As New List(Of String)
		Dim strSQL As String

		' Each "@Name" parameter becomes "[Name] = @Name", joined with AND. The parameter name
		' must therefore equal an hBuffer column name after its "@".
		Try

			' Initialise variables
			strSQL = "SELECT " & _
				"[BufferID], " & _
				"[BufferBatch], " & _
				"[BufferRFID], " & _
				"[BufferReaderName], " & _
				"[BufferReaderCode], " & _
				"[BufferDirection], " & _
				"[BufferLatitude], " & _
				"[BufferLongitude], " & _
				"[BufferCreated], " & _
				"[BufferIsSent], " & _
				"[BufferSentDateTime] " & _
				"FROM [hBuffer]"

			' See if there are additional parameters and, if so, add WHERE clauses
			' Use of .NET 3 List(Of) simplifies appending a WHERE clause
			For Each oParam As SqlParameter In aspParams
				' This throw is inside the Try, so the caller receives it wrapped in a second
				' ApplicationException from the catch below.
				If Not oParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
				End If
				' Trim strips "@" from both ends, e.g. "@BufferReaderCode" gives
				' "[BufferReaderCode] = @BufferReaderCode". The placeholder keeps the full name so
				' it binds to the same parameter added below. The name after "@" must therefore be
				' an hBuffer column name.
				aListOfWhereClauses.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
			Next

			' Build WHERE clauses
			If aListOfWhereClauses.Count > 0 Then
				' Example with @BufferReaderCode and @BufferIsSent: " WHERE [BufferReaderCode] =
				' @BufferReaderCode AND [BufferIsSent] = @BufferIsSent". Called with no
				' parameters, the list stays empty, no WHERE is added and every row of hBuffer is
				' returned.
				strSQL &= " WHERE " & Join(aListOfWhereClauses.ToArray(), " AND ")
			End If

			' Use base class' connection and transaction - DO NOT nest Using constructs. 
			Using scoCommand As New SqlCommand(strSQL, scConnection)
				' AddRange attaches the caller's own SqlParameter objects to this command. A
				' SqlParameter can belong to only one parameter collection, so pass new instances
				' on each call rather than reusing ones from an earlier call.
				scoCommand.Parameters.AddRange(aspParams)
				Using sdaDataAdapter As New SqlDataAdapter(scoCommand)

					' Make the data adaptor do all the work!
					GetRecord = New clsDshBuffer
					sdaDataAdapter.Fill(GetRecord, "hBuffer")

				End Using
			End Using

		Catch exThread As System.Threading.ThreadAbortException

			' Do not log a ThreadAbortException, just let it go...
			Throw ' as per Microsoft's recommendation

		Catch ex As Exception

			' Pass exception back to the user
			Throw New ApplicationException("clsDbhBuffer.GetRecord: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)

		End Try

	End Function

	' ---------------------------------------------------------------------------------------
	' GetRecordLike
	'
	''' <summary>
	''' Retrieves records into a DataSet from the hBuffer table that match the supplied criteria.
	''' </summary>
	''' <param name="scConnection">.NET SqlConnection.</param>
	''' <param name="aspParams">One or more unnamed SqlParameter's to locate the specific record. Each added as 'AND' condition. Will use 'LIKE' instead of '=' for String values. Use GetRecord for 'equal' selects. Use GetDataSet for named, custom selects.</param>
	''' <return>Returns a populated DataSet of clsDshBuffer.</return>
	''' <remarks>An error in this method will throw an exception.</remarks>
	' ---------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetRecordLike(ByVal scConnection As SqlConnection, _
	                                               ByVal ParamArray aspParams() As SqlParameter) As clsDshBuffer

		Dim aListOfWhereClauses As New List(Of String)
		Dim strSQL As String

		' Same as the parameter form of GetRecord, except that String values are compared with
		' LIKE.
		Try

			' Initialise variables
			strSQL = "SELECT " & _
				"[BufferID], " & _
				"[BufferBatch], " & _
				"[BufferRFID], " & _
				"[BufferReaderName], " & _
				"[BufferReaderCode], " & _
				"[BufferDirection], " & _
				"[BufferLatitude], " & _
				"[BufferLongitude], " & _
				"[BufferCreated], " & _
				"[BufferIsSent], " & _
				"[BufferSentDateTime] " & _
				"FROM [hBuffer]"

			' See if there are additional parameters and, if so, add WHERE clauses
			' Use of .NET 3 List(Of) simplifies appending a WHERE clause
			For Each oParam As SqlParameter In aspParams
				If Not oParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
				End If
				' Only a String Value switches to LIKE. Guid, Boolean, DateTime, numeric values
				' and DBNull.Value keep "=". Under the default ANSI_NULLS setting "= NULL" is true
				' for no row, so these filters cannot select rows whose column is NULL.
				If TypeOf oParam.Value Is String Then
					' With LIKE, "%" and "_" in the value are wildcards. "Gate%" matches every
					' name starting with Gate, and "Gate_1" also matches "GateA1". Write "[_]" or
					' "[%]" in the value to match the character itself.
					aListOfWhereClauses.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
				Else
					aListOfWhereClauses.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
				End If
			Next

			' Build WHERE clauses
			If aListOfWhereClauses.Count > 0 Then
				strSQL &= " WHERE " & Join(aListOfWhereClauses.ToArray(), " AND ")
			End If

			' Use base class' connection and transaction - DO NOT nest Using constructs. 
			Using scoCommand As New SqlCommand(strSQL, scConnection)
				scoCommand.Parameters.AddRange(aspParams)
				Using sdaDataAdapter As New SqlDataAdapter(scoCommand)

					' Make the data adaptor do all the work!
					GetRecordLike = New clsDshBuffer
					sdaDataAdapter.Fill(GetRecordLike, "hBuffer")

				End Using
			End Using

		Catch exThread As System.Threading.ThreadAbortException

			' Do not log a ThreadAbortException, just let it go...
			Throw ' as per Microsoft's recommendation

		Catch ex As Exception

			' Pass exception back to the user
			Throw New ApplicationException("clsDbhBuffer.GetRecord: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)

		End Try

	End Function

	' ---------------------------------------------------------------------------------------
	' GetDataRow
	'
	''' <summary>
	''' Retrieves the first record into a DataTable from the hBuffer table that matches the supplied criteria.
	''' </summary>
	''' <param name="scConnection">.NET SqlConnection.</param>
	''' <param name="stTransaction">.NET SqlTransaction.</param>
	''' <return>Returns a populated instance of clsDrhBuffer.</return>
	''' <remarks>Use this method to return the first row based on sort order. Used when you expect only one row to be returned. An error in this method will throw an exception.</remarks>
	' ---------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
	                                            ByVal stTransaction As SqlTransaction) As clsDbhBuffer.clsDrhBuffer

		' Stays Nothing when no row matches, so callers must test the result for Nothing before
		' using it.
		Dim oDataRow As clsDbhBuffer.clsDrhBuffer = Nothing

		' There is no WHERE and no ORDER BY here. The whole table is loaded and whichever row the
		' server sends first is returned, or Nothing when hBuffer is empty.
		Try

			' Initialise variables
			Dim strSQL As String = "SELECT " & _
				"[BufferID], " & _
				"[BufferBatch], " & _
				"[BufferRFID], " & _
				"[BufferReaderName], " & _
				"[BufferReaderCode], " & _
				"[BufferDirection], " & _
				"[BufferLatitude], " & _
				"[BufferLongitude], " & _
				"[BufferCreated], " & _
				"[BufferIsSent], " & _
				"[BufferSentDateTime] " & _
				"FROM [hBuffer]"

			' Use base class' connection and transaction - DO NOT nest Using constructs. 
			Using scoCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				Using sdaDataAdapter As New SqlDataAdapter(scoCommand)
					' The row is returned after dt is disposed at End Using. Disposing a DataTable
					' does not clear its rows, so the row keeps its values and its Table
					' reference. The DirectCast below relies on clsDthBuffer creating its rows as
					' clsDrhBuffer.
					Using dt As New clsDbhBuffer.clsDthBuffer

						' Make the data adaptor do all the work!
						sdaDataAdapter.Fill(dt)

						' Something returned?
						If dt.Rows.Count > 0 Then
							' Set pointer to row
							oDataRow = DirectCast(dt.Rows(0), clsDbhBuffer.clsDrhBuffer)
						End If

					End Using
				End Using
			End Using

		Catch exThread As System.Threading.ThreadAbortException

			' Do not log a ThreadAbortException, just let it go...
			Throw ' as per Microsoft's recommendation

		Catch ex As Exception

			' Pass exception back to the user
			Throw New ApplicationException("clsDbhBuffer.GetDataRow: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)

		End Try

		' Return value
		GetDataRow = oDataRow

	End Function

	' ---------------------------------------------------------------------------------------
	' GetDataRow
	'
	''' <summary>
	''' Retrieves the first record into a DataTable from the hBuffer table that matches the supplied criteria.
	''' </summary>
	''' <param name="scConnection">.NET SqlConnection.</param>
	''' <param name="stTransaction">.NET SqlTransaction.</param>
	''' <param name="aspParams">One or more unnamed SqlParameter's to locate the specific record. Each added as 'AND' condition. Use GetDataRowLike for 'LIKE' selects.</param>
	''' <return>Returns a populated instance of clsDrhBuffer.</return>
	''' <remarks>Use this method to return the first row based on sort order. Used when you expect only one row to be returned. An error in this method will throw an exception.</remarks>
	' ---------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
	                                            ByVal stTransaction As SqlTransaction, _
	                                            ByVal ParamArray aspParams() As SqlParameter) As clsDbhBuffer.clsDrhBuffer

		Dim oDataRow As clsDbhBuffer.clsDrhBuffer = Nothing
		Dim aListOfWhereClauses As New List(Of String)
		Dim strSQL As String

		' Filters are built as in GetRecord. The query has no ORDER BY, so when several rows
		' match, which one lands at index 0 is up to the server.
		Try

			' Initialise variables
			strSQL = "SELECT " & _
				"[BufferID], " & _
				"[BufferBatch], " & _
				"[BufferRFID], " & _
				"[BufferReaderName], " & _
				"[BufferReaderCode], " & _
				"[BufferDirection], " & _
				"[BufferLatitude], " & _
				"[BufferLongitude], " & _
				"[BufferCreated], " & _
				"[BufferIsSent], " & _
				"[BufferSentDateTime] " & _
				"FROM [hBuffer]"

			' See if there are additional parameters and, if so, add WHERE clauses
			' Use of .NET 3 List(Of) simplifies appending a WHERE clause
			For Each oParam As SqlParameter In aspParams
				If Not oParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
				End If
				aListOfWhereClauses.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
			Next

			' Build WHERE clauses
			If aListOfWhereClauses.Count > 0 Then
				' With no parameters this returns the first row of the whole table.
				strSQL &= " WHERE " & Join(aListOfWhereClauses.ToArray(), " AND ")
			End If

			' Use base class' connection and transaction - DO NOT nest Using constructs. 
			Using scoCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				' The caller's SqlParameter objects become part of this command's collection; pass
				' fresh ones on each call.
				scoCommand.Parameters.AddRange(aspParams)
				Using sdaDataAdapter As New SqlDataAdapter(scoCommand)
					Using dt As New clsDbhBuffer.clsDthBuffer

						' Make the data adaptor do all the work!
						sdaDataAdapter.Fill(dt)

						' Something returned?
						If dt.Rows.Count > 0 Then
							' Set pointer to row
							oDataRow = DirectCast(dt.Rows(0), clsDbhBuffer.clsDrhBuffer)
						End If

					End Using
				End Using
			End Using

		Catch exThread As System.Threading.ThreadAbortException

			' Do not log a ThreadAbortException, just let it go...
			Throw ' as per Microsoft's recommendation

		Catch ex As Exception

			' Pass exception back to the user
			Throw New ApplicationException("clsDbhBuffer.GetDataRow: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)

		End Try

		' Return value
		GetDataRow = oDataRow

	End Function

	' ---------------------------------------------------------------------------------------
	' GetDataRowLike
	'
	''' <summary>
	''' Retrieves the first record into a DataTable from the hBuffer table that matches the supplied criteria.
	''' </summary>
	''' <param name="scConnection">.NET SqlConnection.</param>
	''' <param name="stTransaction">.NET SqlTransaction.</param>
	''' <param name="aspParams">One or more unnamed SqlParameter's to locate the specific record. Each added as 'AND' condition. Will use 'LIKE' instead of '=' for String values.</param>
	''' <return>Returns a populated instance of clsDrhBuffer.</return>
	''' <remarks>Use this method to return the first row based on sort order. Used when you expect only one row to be returned. An error in this method will throw an exception.</remarks>
	' ---------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, _
	                                                ByVal stTransaction As SqlTransaction, _
	                                                ByVal ParamArray aspParams() As SqlParameter) As clsDbhBuffer.clsDrhBuffer

		Dim oDataRow As clsDbhBuffer.clsDrhBuffer = Nothing
		Dim aListOfWhereClauses As New List(Of String)
		Dim strSQL As String

		' LIKE is used for String values and "=" for the rest. A pattern such as "Gate%" can match
		' many rows, and only the first one the server returns is kept.
		Try

			' Initialise variables
			strSQL = "SELECT " & _
				"[BufferID], " & _
				"[BufferBatch], " & _
				"[BufferRFID], " & _
				"[BufferReaderName], " & _
				"[BufferReaderCode], " & _
				"[BufferDirection], " & _
				"[BufferLatitude], " & _
				"[BufferLongitude], " & _
				"[BufferCreated], " & _
				"[BufferIsSent], " & _
				"[BufferSentDateTime] " & _
				"FROM [hBuffer]"

			' See if there are additional parameters and, if so, add WHERE clauses
			' Use of .NET 3 List(Of) simplifies appending a WHERE clause
			For Each oParam As SqlParameter In aspParams
				If Not oParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
				End If
				' Only a String Value takes LIKE; DBNull.Value and other types fall to "=".
				If TypeOf oParam.Value Is String Then
					' "%" and "_" in the value act as wildcards here.
					aListOfWhereClauses.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
				Else
					aListOfWhereClauses.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
				End If
			Next

			' Build WHERE clauses
			If aListOfWhereClauses.Count > 0 Then
				strSQL &= " WHERE " & Join(aListOfWhereClauses.ToArray(), " AND ")
			End If

			' Use base class' connection and transaction - DO NOT nest Using constructs. 
			Using scoCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				scoCommand.Parameters.AddRange(aspParams)
				Using sdaDataAdapter As New SqlDataAdapter(scoCommand)
					Using dt As New clsDbhBuffer.clsDthBuffer

						' Make the data adaptor do all the work!
						sdaDataAdapter.Fill(dt)

						' Something returned?
						If dt.Rows.Count > 0 Then
							' Set pointer to row
							oDataRow = DirectCast(dt.Rows(0), clsDbhBuffer.clsDrhBuffer)
						End If

					End Using
				End Using
			End Using

		Catch exThread As System.Threading.ThreadAbortException

			' Do not log a ThreadAbortException, just let it go...
			Throw ' as per Microsoft's recommendation

		Catch ex As Exception

			' Pass exception back to the user
			Throw New ApplicationException("clsDbhBuffer.GetDataRow: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)

		End Try

		' Return value
		GetDataRowLike = oDataRow

	End Function

	' ---------------------------------------------------------------------------------------
	' GetDataRow
	'
	''' <summary>
	''' Retrieves the first record into a DataTable from the hBuffer table that matches the supplied criteria.
	''' </summary>
	''' <param name="scConnection">.NET SqlConnection.</param>
	''' <param name="stTransaction">.NET SqlTransaction.</param>
	''' <param name="guidBufferID"></param>
	''' <return>Returns a populated instance of clsDrhBuffer.</return>
	''' <remarks>Use this method to return the first row based on sort order. Used when you expect only one row to be returned. An error in this method will throw an exception.</remarks>
	' ---------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
	                                            ByVal stTransaction As SqlTransaction, _
	                                            ByVal guidBufferID As Guid) As clsDbhBuffer.clsDrhBuffer

		Dim oDataRow As clsDbhBuffer.clsDrhBuffer = Nothing

		' Returns Nothing when no row has this BufferID.
		Try

			' Initialise variables
			Dim strSQL As String = "SELECT " & _
				"[BufferID], " & _
				"[BufferBatch], " & _
				"[BufferRFID], " & _
				"[BufferReaderName], " & _
				"[BufferReaderCode], " & _
				"[BufferDirection], " & _
				"[BufferLatitude], " & _
				"[BufferLongitude], " & _
				"[BufferCreated], " & _
				"[BufferIsSent], " & _
				"[BufferSentDateTime] " & _
				"FROM [hBuffer] " & _
				"WHERE [BufferID] = @BufferID"

			' Use base class' connection and transaction - DO NOT nest Using constructs. 
			Using scoCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				scoCommand.Parameters.AddWithValue("@BufferID", guidBufferID)
				Using sdaDataAdapter As New SqlDataAdapter(scoCommand)
					Using dt As New clsDbhBuffer.clsDthBuffer

						' Make the data adaptor do all the work!
						sdaDataAdapter.Fill(dt)

						' Something returned?
						If dt.Rows.Count > 0 Then
							' Set pointer to row
							oDataRow = DirectCast(dt.Rows(0), clsDbhBuffer.clsDrhBuffer)
						End If

					End Using
				End Using
			End Using

		Catch exThread As System.Threading.ThreadAbortException

			' Do not log a ThreadAbortException, just let it go...
			Throw ' as per Microsoft's recommendation

		Catch ex As Exception

			' Pass exception back to the user
			Throw New ApplicationException("clsDbhBuffer.GetDataRow: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)

		End Try

		' Return value
		GetDataRow = oDataRow

	End Function

	' ---------------------------------------------------------------------------------------
	' GetDataTable
	'
	''' <summary>
	''' Retrieves all records into a DataTable from the hBuffer table.
	''' </summary>
	''' <param name="scConnection">.NET SqlConnection.</param>
	''' <param name="stTransaction">.NET SqlTransaction.</param>
	''' <return>Returns a populated instance of clsDthBuffer.</return>
	''' <remarks>Use this method to return all rows, in no particular order. An error in this method will throw an exception.</remarks>
	' ---------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
	                                              ByVal stTransaction As SqlTransaction) As clsDbhBuffer.clsDthBuffer

		' stTransaction may be Nothing only when the connection has no pending transaction.
		' Otherwise it must be that transaction, or the execute fails. This applies to every
		' method here that takes stTransaction.
		Try

			' Initialise variables
			Dim strSQL As String = "SELECT " & _
				"[BufferID], " & _
				"[BufferBatch], " & _
				"[BufferRFID], " & _
				"[BufferReaderName], " & _
				"[BufferReaderCode], " & _
				"[BufferDirection], " & _
				"[BufferLatitude], " & _
				"[BufferLongitude], " & _
				"[BufferCreated], " & _
				"[BufferIsSent], " & _
				"[BufferSentDateTime] " & _
				"FROM [hBuffer]"

			' Use base class' connection and transaction - DO NOT nest Using constructs. 
			Using scoCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				Using sdaDataAdapter As New SqlDataAdapter(scoCommand)
					GetDataTable = New clsDthBuffer

					' Make the data adaptor do all the work!
					sdaDataAdapter.Fill(GetDataTable)

				End Using
			End Using

		Catch exThread As System.Threading.ThreadAbortException

			' Do not log a ThreadAbortException, just let it go...
			Throw ' as per Microsoft's recommendation

		Catch ex As Exception

			' Pass exception back to the user
			Throw New ApplicationException("clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)

		End Try

	End Function

	' ---------------------------------------------------------------------------------------
	' GetDataTableSort
	'
	''' <summary>
	''' Retrieves all records into a DataTable from the hBuffer table, sorting by column(s) as requested.
	''' </summary>
	''' <param name="strOrderBy">The column name(s) to order by.</param>
	''' <param name="scConnection">.NET SqlConnection.</param>
	''' <param name="stTransaction">.NET SqlTransaction.</param>
	''' <return>Returns a populated instance of clsDthBuffer.</return>
	''' <remarks>Use this method to return all rows, sorted as requested. An error in this method will throw an exception.</remarks>
	' ---------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, _
	                                                  ByVal scConnection As SqlConnection, _
	                                                  ByVal stTransaction As SqlTransaction) As clsDbhBuffer.clsDthBuffer

		' The sort string is checked before any SQL is built. A rejection is wrapped in
		' ApplicationException like any other error.
		Try

			' Only column names, brackets, commas and ASC/DESC are allowed in the sort clause
			CheckOrderBy(strOrderBy)

			' Initialise variables
			Dim strSQL As String = "SELECT " & _
				"[BufferID], " & _
				"[BufferBatch], " & _
				"[BufferRFID], " & _
				"[BufferReaderName], " & _
				"[BufferReaderCode], " & _
				"[BufferDirection], " & _
				"[BufferLatitude], " & _
				"[BufferLongitude], " & _
				"[BufferCreated], " & _
				"[BufferIsSent], " & _
				"[BufferSentDateTime] " & _
				"FROM [hBuffer] " & _
				"ORDER BY " & strOrderBy

			' Use base class' connection and transaction - DO NOT nest Using constructs. 
			Using scoCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				Using sdaDataAdapter As New SqlDataAdapter(scoCommand)
					GetDataTableSort = New clsDthBuffer

					' Make the data adaptor do all the work!
					sdaDataAdapter.Fill(GetDataTableSort)

				End Using
			End Using

		Catch exThread As System.Threading.ThreadAbortException

			' Do not log a ThreadAbortException, just let it go...
			Throw ' as per Microsoft's recommendation

		Catch ex As Exception

			' Pass exception back to the user
			Throw New ApplicationException("clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)

		End Try

	End Function

	' ---------------------------------------------------------------------------------------
	' GetDataTable
	'
	''' <summary>
	''' Retrieves records into a DataTable from the hBuffer table that match the supplied criteria.
	''' </summary>
	''' <param name="scConnection">.NET SqlConnection.</param>
	''' <param name="stTransaction">.NET SqlTransaction.</param>
	''' <param name="aspParams">One or more unnamed SqlParameter's to locate the specific record. Each added as 'AND' condition. Use GetDataTableLike for 'LIKE' selects. Use GetDataTable for named, custom selects.</param>
	''' <return>Returns a populated instance of clsDthBuffer.</return>
	''' <remarks>An error in this method will throw an exception.</remarks>
	' ---------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
	                                              ByVal stTransaction As SqlTransaction, _
	                                              ByVal ParamArray aspParams() As SqlParameter) As clsDbhBuffer.clsDthBuffer

		Dim aListOfWhereClauses As New List(Of String)
		Dim strSQL As String

		' Equality filters as in GetRecord, loaded into a single typed table under the caller's
		' transaction.
		Try

			' Initialise variables
			strSQL = "SELECT " & _
				"[BufferID], " & _
				"[BufferBatch], " & _
				"[BufferRFID], " & _
				"[BufferReaderName], " & _
				"[BufferReaderCode], " & _
				"[BufferDirection], " & _
				"[BufferLatitude], " & _
				"[BufferLongitude], " & _
				"[BufferCreated], " & _
				"[BufferIsSent], " & _
				"[BufferSentDateTime] " & _
				"FROM [hBuffer]"

			' See if there are additional parameters and, if so, add WHERE clauses
			' Use of .NET 3 List(Of) simplifies appending a WHERE clause
			For Each oParam As SqlParameter In aspParams
				If Not oParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
				End If
				aListOfWhereClauses.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
			Next

			' Build WHERE clauses
			If aListOfWhereClauses.Count > 0 Then
				strSQL &= " WHERE " & Join(aListOfWhereClauses.ToArray(), " AND ")
			End If

			' Use base class' connection and transaction - DO NOT nest Using constructs. 
			Using scoCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				' Parameter objects are attached to this command, so they cannot be reused in a
				' later call.
				scoCommand.Parameters.AddRange(aspParams)
				Using sdaDataAdapter As New SqlDataAdapter(scoCommand)
					GetDataTable = New clsDthBuffer

					' Make the data adaptor do all the work!
					sdaDataAdapter.Fill(GetDataTable)

				End Using
			End Using

		Catch exThread As System.Threading.ThreadAbortException

			' Do not log a ThreadAbortException, just let it go...
			Throw ' as per Microsoft's recommendation

		Catch ex As Exception

			' Pass exception back to the user
			Throw New ApplicationException("clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)

		End Try

	End Function

	' ---------------------------------------------------------------------------------------
	' GetDataTableSort
	'
	''' <summary>
	''' Retrieves records into a DataTable from the hBuffer table that match the supplied criteria, sorting by column(s) as requested.
	''' </summary>
	''' <param name="strOrderBy">The column name(s) to order by.</param>
	''' <param name="scConnection">.NET SqlConnection.</param>
	''' <param name="stTransaction">.NET SqlTransaction.</param>
	''' <param name="aspParams">One or more unnamed SqlParameter's to locate the specific record. Each added as 'AND' condition. Use GetDataTableSortLike for 'LIKE' selects. Use GetDataTable for named, custom selects.</param>
	''' <return>Returns a populated instance of clsDthBuffer.</return>
	''' <remarks>An error in this method will throw an exception.</remarks>
	' ---------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, _
	                                                  ByVal scConnection As SqlConnection, _
	                                                  ByVal stTransaction As SqlTransaction, _
	                                                  ByVal ParamArray aspParams() As SqlParameter) As clsDbhBuffer.clsDthBuffer

		Dim aListOfWhereClauses As New List(Of String)
		Dim strSQL As String

		' The WHERE clause is built first, then the sort string is checked and appended, so a bad
		' parameter name is reported before a bad sort string. Both come back wrapped in
		' ApplicationException.
		Try

			' Initialise variables
			strSQL = "SELECT " & _
				"[BufferID], " & _
				"[BufferBatch], " & _
				"[BufferRFID], " & _
				"[BufferReaderName], " & _
				"[BufferReaderCode], " & _
				"[BufferDirection], " & _
				"[BufferLatitude], " & _
				"[BufferLongitude], " & _
				"[BufferCreated], " & _
				"[BufferIsSent], " & _
				"[BufferSentDateTime] " & _
				"FROM [hBuffer]"

			' See if there are additional parameters and, if so, add WHERE clauses
			' Use of .NET 3 List(Of) simplifies appending a WHERE clause
			For Each oParam As SqlParameter In aspParams
				If Not oParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
				End If
				aListOfWhereClauses.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
			Next

			' Build WHERE clauses
			If aListOfWhereClauses.Count > 0 Then
				strSQL &= " WHERE " & Join(aListOfWhereClauses.ToArray(), " AND ")
			End If

			' Only column names, brackets, commas and ASC/DESC are allowed in the sort clause
			CheckOrderBy(strOrderBy)
			' ORDER BY has to follow the WHERE clause in T-SQL, so it is appended last, with a
			' leading space to separate it from the table name or the last condition. Example:
			' "... FROM [hBuffer] WHERE [BufferIsSent] = @BufferIsSent ORDER BY [BufferCreated]
			' DESC".
			strSQL &= " ORDER BY " & strOrderBy

			' Use base class' connection and transaction - DO NOT nest Using constructs. 
			Using scoCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				scoCommand.Parameters.AddRange(aspParams)
				Using sdaDataAdapter As New SqlDataAdapter(scoCommand)
					GetDataTableSort = New clsDthBuffer

					' Make the data adaptor do all the work!
					sdaDataAdapter.Fill(GetDataTableSort)

				End Using
			End Using

		Catch exThread As System.Threading.ThreadAbortException

			' Do not log a ThreadAbortException, just let it go...
			Throw ' as per Microsoft's recommendation

		Catch ex As Exception

			' Pass exception back to the user
			Throw New ApplicationException("clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)

		End Try

	End Function

	' ---------------------------------------------------------------------------------------
	' GetDataTableLike
	'
	''' <summary>
	''' Retrieves records into a DataTable from the hBuffer table that match the supplied criteria.
	''' </summary>
	''' <param name="scConnection">.NET SqlConnection.</param>
	''' <param name="stTransaction">.NET SqlTransaction.</param>
	''' <param name="aspParams">One or more unnamed SqlParameter's to locate the specific record. Each added as 'AND' condition. Will use 'LIKE' instead of '=' for String values. Use GetDataTable for named, custom selects.</param>
	''' <return>Returns a populated instance of clsDthBuffer.</return>
	''' <remarks>An error in this method will throw an exception.</remarks>
	' ---------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, _
	                                                  ByVal stTransaction As SqlTransaction, _
	                                                  ByVal ParamArray aspParams() As SqlParameter) As clsDbhBuffer.clsDthBuffer

		Dim aListOfWhereClauses As New List(Of String)
		Dim strSQL As String

		' Like GetDataTable with parameters, but String values use LIKE, where "%" and "_" are
		' wildcards.
		Try

			' Initialise variables
			strSQL = "SELECT " & _
				"[BufferID], " & _
				"[BufferBatch], " & _
				"[BufferRFID], " & _
				"[BufferReaderName], " & _
				"[BufferReaderCode], " & _
				"[BufferDirection], " & _
				"[BufferLatitude], " & _
				"[BufferLongitude], " & _
				"[BufferCreated], " & _
				"[BufferIsSent], " & _
				"[BufferSentDateTime] " & _
				"FROM [hBuffer]"

			' See if there are additional parameters and, if so, add WHERE clauses
			' Use of .NET 3 List(Of) simplifies appending a WHERE clause
			For Each oParam As SqlParameter In aspParams
				If Not oParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
				End If
				' DBNull.Value is not a String, so it takes "=" and matches no row.
				If TypeOf oParam.Value Is String Then
					aListOfWhereClauses.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
				Else
					aListOfWhereClauses.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
				End If
			Next

			' Build WHERE clauses
			If aListOfWhereClauses.Count > 0 Then
				strSQL &= " WHERE " & Join(aListOfWhereClauses.ToArray(), " AND ")
			End If

			' Use base class' connection and transaction - DO NOT nest Using constructs. 
			Using scoCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				scoCommand.Parameters.AddRange(aspParams)
				Using sdaDataAdapter As New SqlDataAdapter(scoCommand)
					GetDataTableLike = New clsDthBuffer

					' Make the data adaptor do all the work!
					sdaDataAdapter.Fill(GetDataTableLike)

				End Using
			End Using

		Catch exThread As System.Threading.ThreadAbortException

			' Do not log a ThreadAbortException, just let it go...
			Throw ' as per Microsoft's recommendation

		Catch ex As Exception

			' Pass exception back to the user
			Throw New ApplicationException("clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)

		End Try

	End Function

	' ---------------------------------------------------------------------------------------
	' GetDataTableLikeSort
	'
	''' <summary>
	''' Retrieves records into a DataTable from the hBuffer table that match the supplied criteria, sorting by column(s) as requested.
	''' </summary>
	''' <param name="strOrderBy">The column name(s) to order by.</param>
	''' <param name="scConnection">.NET SqlConnection.</param>
	''' <param name="stTransaction">.NET SqlTransaction.</param>
	''' <param name="aspParams">One or more unnamed SqlParameter's to locate the specific record. Each added as 'AND' condition. Will use 'LIKE' instead of '=' for String values. Use GetDataTableSort for named, custom selects.</param>
	''' <return>Returns a populated instance of clsDthBuffer.</return>
	''' <remarks>An error in this method will throw an exception.</remarks>
	' ---------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
	                                                      ByVal scConnection As SqlConnection, _
	                                                      ByVal stTransaction As SqlTransaction, _
	                                                      ByVal ParamArray aspParams() As SqlParameter) As clsDbhBuffer.clsDthBuffer

		Dim aListOfWhereClauses As New List(Of String)
		Dim strSQL As String

		' WHERE is built first with LIKE for String values, then the sort string is checked and
		' appended after it.
		Try

			' Initialise variables
			strSQL = "SELECT " & _
				"[BufferID], " & _
				"[BufferBatch], " & _
				"[BufferRFID], " & _
				"[BufferReaderName], " & _
				"[BufferReaderCode], " & _
				"[BufferDirection], " & _
				"[BufferLatitude], " & _
				"[BufferLongitude], " & _
				"[BufferCreated], " & _
				"[BufferIsSent], " & _
				"[BufferSentDateTime] " & _
				"FROM [hBuffer]"

			' See if there are additional parameters and, if so, add WHERE clauses
			' Use of .NET 3 List(Of) simplifies appending a WHERE clause
			For Each oParam As SqlParameter In aspParams
				If Not oParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
				End If
				If TypeOf oParam.Value Is String Then
					aListOfWhereClauses.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
				Else
					aListOfWhereClauses.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
				End If
			Next

			' Build WHERE clauses
			If aListOfWhereClauses.Count > 0 Then
				strSQL &= " WHERE " & Join(aListOfWhereClauses.ToArray(), " AND ")
			End If

			' Only column names, brackets, commas and ASC/DESC are allowed in the sort clause
			CheckOrderBy(strOrderBy)
			' Example: "... WHERE [BufferRFID] LIKE @BufferRFID ORDER BY [BufferCreated] DESC".
			strSQL &= " ORDER BY " & strOrderBy

			' Use base class' connection and transaction - DO NOT nest Using constructs. 
			Using scoCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				scoCommand.Parameters.AddRange(aspParams)
				Using sdaDataAdapter As New SqlDataAdapter(scoCommand)
					GetDataTableLikeSort = New clsDthBuffer

					' Make the data adaptor do all the work!
					sdaDataAdapter.Fill(GetDataTableLikeSort)

				End Using
			End Using

		Catch exThread As System.Threading.ThreadAbortException

			' Do not log a ThreadAbortException, just let it go...
			Throw ' as per Microsoft's recommendation

		Catch ex As Exception

			' Pass exception back to the user
			Throw New ApplicationException("clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)

		End Try

	End Function

	' ---------------------------------------------------------------------------------------
	' GetDataTable
	'
	''' <summary>
	''' Retrieves the specified record into a DataTable from the hBuffer table.
	''' </summary>
	''' <param name="scConnection">.NET SqlConnection.</param>
	''' <param name="stTransaction">.NET SqlTransaction.</param>
	''' <param name="guidBufferID"></param>
	''' <return>Returns a populated instance of clsDthBuffer.</return>
	''' <remarks>Use this method to return the row with the given ID. An error in this method will throw an exception.</remarks>
	' ---------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
	                                              ByVal stTransaction As SqlTransaction, _
	                                              ByVal guidBufferID As Guid) As clsDbhBuffer.clsDthBuffer

		' Returns an empty table, not Nothing, when no row has this BufferID.
		Try

			' Initialise variables
			Dim strSQL As String = "SELECT " & _
				"[BufferID], " & _
				"[BufferBatch], " & _
				"[BufferRFID], " & _
				"[BufferReaderName], " & _
				"[BufferReaderCode], " & _
				"[BufferDirection], " & _
				"[BufferLatitude], " & _
				"[BufferLongitude], " & _
				"[BufferCreated], " & _
				"[BufferIsSent], " & _
				"[BufferSentDateTime] " & _
				"FROM [hBuffer] " & _
				"WHERE [BufferID] = @BufferID"

			' Use base class' connection and transaction - DO NOT nest Using constructs. 
			Using scoCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid.
				scoCommand.Parameters.AddWithValue("@BufferID", guidBufferID)
				Using sdaDataAdapter As New SqlDataAdapter(scoCommand)
					GetDataTable = New clsDthBuffer

					' Make the data adaptor do all the work!
					sdaDataAdapter.Fill(GetDataTable)

				End Using
			End Using

		Catch exThread As System.Threading.ThreadAbortException

			' Do not log a ThreadAbortException, just let it go...
			Throw ' as per Microsoft's recommendation

		Catch ex As Exception

			' Pass exception back to the user
			Throw New ApplicationException("clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)

		End Try

	End Function

End Class
