' Reads and updates rows of the hBuffer table through ADO.NET, as one part of the partial class
' clsDbhBuffer. The three Update overloads write to the row whose BufferID matches, on a
' connection the caller has opened, with or without the caller's transaction. One overload writes
' every column from typed arguments; the other two write only the columns named by caller-supplied
' SqlParameter objects. The select functions each open their own connection from
' g_strConnectionString and build one SELECT over the same eleven columns, adding optional
' equality or LIKE filters and an optional ORDER BY. They fill a clsDthBuffer table and return it
' or its first row. Every method wraps failures in an ApplicationException that keeps the original
' as InnerException, but lets ThreadAbortException pass through unchanged.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbhBuffer
#Region " Methods "
	''' <summary>
	''' Writes only the columns named by the parameters, on a connection the caller has already
	''' opened. No transaction is attached, so if a local transaction is pending on that connection
	''' SqlClient refuses to run the command; use the transaction overload in that case.
	''' </summary>
	Friend Overloads Shared Sub Update(scConnection As SqlConnection, _
	 guidBufferID As Guid, _
	 ParamArray aspParams As SqlParameter())
		Dim strSQL As String
		Dim sslAssignments As New List(Of String)

		Try

			' Each parameter name doubles as the column name, so "@BufferRFID" becomes
			' "[BufferRFID] = @BufferRFID". A name without the leading @ is rejected before any
			' SQL is sent.
			For Each spParam As SqlParameter In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				' TrimStart strips only leading @ characters. The brackets quote the column name,
				' but the name itself is taken from the caller as it stands.
				sslAssignments.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
			Next

			' With @BufferBatch and @BufferIsSent the text is "UPDATE [hBuffer] SET [BufferBatch]
			' = @BufferBatch, [BufferIsSent] = @BufferIsSent WHERE [BufferID] = @BufferID". An
			' empty parameter list leaves the SET clause empty; the server rejects that statement,
			' and the error reaches the caller as ApplicationException.
			strSQL = "UPDATE [hBuffer] SET " & String.Join(", ", sslAssignments.ToArray()) & " WHERE [BufferID] = @BufferID"

			Using cmUpdate As New SqlCommand(strSQL, scConnection)
				' The key parameter is added here, so none of the caller's parameters may also be
				' named @BufferID, or that name would be declared twice.
				cmUpdate.Parameters.Add("@BufferID", SqlDbType.UniqueIdentifier).Value = guidBufferID
				' AddRange attaches the caller's own parameter objects to this command's
				' collection. ADO.NET rejects a parameter already held by another collection, so
				' each call needs fresh instances.
				cmUpdate.Parameters.AddRange(aspParams)
				' The affected-row count is discarded, so a BufferID that matches no row is not
				' reported as an error.
				cmUpdate.ExecuteNonQuery()
			End Using

		Catch tae As Threading.ThreadAbortException
			' Rethrown unchanged so that a thread abort is not wrapped as a database error by the
			' handler below.
			Throw
		Catch ex As Exception
			' Wraps every other failure, including the name check above, and keeps the original as
			' InnerException.
			Throw New ApplicationException("clsDbhBuffer.Update: Error updating record in table ""hBuffer"": " & ex.Message, ex)
		End Try

	End Sub

	''' <summary>
	''' Overwrites all ten non-key columns of the row inside stTransaction. The connection must be
	''' open and must be the one that stTransaction belongs to.
	''' </summary>
	Friend Overloads Shared Sub Update(scConnection As SqlConnection, _
	 stTransaction As SqlTransaction, _
	 guidBufferID As Guid, _
	 strBufferBatch As String, _
	 strBufferRFID As String, _
	 strBufferReaderName As String, _
	 strBufferReaderCode As String, _
	 strBufferDirection As String, _
	 decBufferLatitude As Decimal, _
	 decBufferLongitude As Decimal, _
	 dtBufferCreated As Date, _
	 blnBufferIsSent As Boolean?, _
	 dtBufferSentDateTime As Date?)
		Dim strSQL As String

		Try

			' The statement is fixed and writes every column on each call, so a caller changing
			' one field must pass the current values of all the others.
			strSQL = "UPDATE [hBuffer] SET [BufferBatch] = @BufferBatch, [BufferRFID] = @BufferRFID, [BufferReaderName] = @BufferReaderName, [BufferReaderCode] = @BufferReaderCode, [BufferDirection] = @BufferDirection, [BufferLatitude] = @BufferLatitude, [BufferLongitude] = @BufferLongitude, [BufferCreated] = @BufferCreated, [BufferIsSent] = @BufferIsSent, [BufferSentDateTime] = @BufferSentDateTime WHERE [BufferID] = @BufferID"

			Using cmUpdate As New SqlCommand(strSQL, scConnection, stTransaction)
				cmUpdate.Parameters.Add("@BufferID", SqlDbType.UniqueIdentifier).Value = guidBufferID
				' String arguments go in as given. A Nothing value is not converted to DBNull
				' here, so SqlClient treats the parameter as not supplied and the command fails;
				' callers must pass non-Nothing strings.
				cmUpdate.Parameters.Add("@BufferBatch", SqlDbType.NVarChar).Value = strBufferBatch
				cmUpdate.Parameters.Add("@BufferRFID", SqlDbType.NVarChar).Value = strBufferRFID
				cmUpdate.Parameters.Add("@BufferReaderName", SqlDbType.NVarChar).Value = strBufferReaderName
				cmUpdate.Parameters.Add("@BufferReaderCode", SqlDbType.NVarChar).Value = strBufferReaderCode
				cmUpdate.Parameters.Add("@BufferDirection", SqlDbType.NVarChar).Value = strBufferDirection
				' Precision and scale are not set, so SqlClient derives them from each decimal
				' value.
				cmUpdate.Parameters.Add("@BufferLatitude", SqlDbType.Decimal).Value = decBufferLatitude
				cmUpdate.Parameters.Add("@BufferLongitude", SqlDbType.Decimal).Value = decBufferLongitude
				' Sent as SQL datetime, so the value must lie within that type's range, which
				' starts in 1753; Date.MinValue would be rejected.
				cmUpdate.Parameters.Add("@BufferCreated", SqlDbType.DateTime).Value = dtBufferCreated
				' Boxing an empty Boolean? gives Nothing, which SqlClient would treat as a missing
				' parameter. DBNull is therefore set explicitly so that the column stores NULL.
				If Not blnBufferIsSent.HasValue() Then
					cmUpdate.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = DBNull.Value
				Else
					cmUpdate.Parameters.Add("@BufferIsSent", SqlDbType.Bit).Value = blnBufferIsSent
				End If
				' The same rule applies to the sent time: no value stores NULL, and a value is
				' sent as datetime.
				If Not dtBufferSentDateTime.HasValue() Then
					cmUpdate.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = DBNull.Value
				Else
					cmUpdate.Parameters.Add("@BufferSentDateTime", SqlDbType.DateTime).Value = dtBufferSentDateTime
				End If
				' No check is made on how many rows changed; a missing BufferID simply updates
				' nothing.
				cmUpdate.ExecuteNonQuery()
			End Using

		Catch tae As Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbhBuffer.Update: Error updating record in table ""hBuffer"": " & ex.Message, ex)
		End Try

	End Sub

	''' <summary>
	''' Performs the same column-by-parameter update as the first overload, but enlists it in
	''' stTransaction, so it commits or rolls back together with the caller's other work.
	''' </summary>
	Friend Overloads Shared Sub Update(scConnection As SqlConnection, _
	 stTransaction As SqlTransaction, _
	 guidBufferID As Guid, _
	 ParamArray aspParams As SqlParameter())
		Dim strSQL As String
		Dim sslAssignments As New List(Of String)

		Try

			For Each spParam As SqlParameter In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				sslAssignments.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
			Next

			' Builds the same text as the overload without a transaction. Only the command
			' construction below differs.
			strSQL = "UPDATE [hBuffer] SET " & String.Join(", ", sslAssignments.ToArray()) & " WHERE [BufferID] = @BufferID"

			Using cmUpdate As New SqlCommand(strSQL, scConnection, stTransaction)
				cmUpdate.Parameters.Add("@BufferID", SqlDbType.UniqueIdentifier).Value = guidBufferID
				cmUpdate.Parameters.AddRange(aspParams)
				cmUpdate.ExecuteNonQuery()
			End Using

		Catch tae As Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbhBuffer.Update: Error updating record in table ""hBuffer"": " & ex.Message, ex)
		End Try

	End Sub
#End Region

#Region " Select Methods "
	''' <summary>
	''' Returns the first record.
	''' </summary>
	Friend Overloads Shared Function GetDataRow() As clsDrhBuffer
		' Stays Nothing when the table has no rows, which is how callers detect an empty result.
		Dim drhResult As clsDrhBuffer = Nothing

		Try
			' There is no ORDER BY, so the row that comes first is whatever the server returns
			' first; the same row is not guaranteed between calls.
			Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

			Using scConnection As New SqlConnection(g_strConnectionString)
				' The connection is opened here and closed on success. If anything throws before
				' the Close, End Using still disposes the connection.
				scConnection.Open()
				Using cmSelect As New SqlCommand(strSQL, scConnection)
					Using daBuffer As New SqlDataAdapter(cmSelect)
						Using dthBuffer As New clsDthBuffer
							' Fill loads the result into the typed table, matching result columns
							' to table columns by name.
							daBuffer.Fill(dthBuffer)
							If (dthBuffer.Rows.Count > 0) Then
								' The DataRow is narrowed to clsDrhBuffer at run time, so the
								' typed table must create rows of that type. The row stays
								' referenced after the table's Using block ends.
								drhResult = dthBuffer.Rows(0)
							End If
						End Using
					End Using
				End Using
				scConnection.Close()
			End Using
		Catch tae As Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbhBuffer.GetDataRow: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
		End Try

		' Reached only after a successful query, because every failure path above throws.
		Return drhResult
	End Function

	''' <summary>
	''' Returns the first matching record.
	''' </summary>
	Friend Overloads Shared Function GetDataRow(ParamArray aspParams As SqlParameter()) As clsDrhBuffer
		Dim drhResult As clsDrhBuffer = Nothing

		Try

            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

            Dim sslConditions As New List(Of String)
            ' Conditions are joined with AND, one equality per parameter. For example,
            ' @BufferBatch and @BufferIsSent give "WHERE [BufferBatch] = @BufferBatch AND
            ' [BufferIsSent] = @BufferIsSent".
            For Each spParam As SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' Trim strips @ from both ends of the name, unlike the TrimStart used by Update. A
                ' parameter whose Value is DBNull yields "= NULL", which matches no rows under
                ' default ANSI null handling.
                sslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
            Next

            ' With no parameters no WHERE clause is added, so the call behaves like the
            ' parameterless overload.
            If (sslConditions.Count > 0) Then
                strSQL &= " WHERE " & Join(sslConditions.ToArray, " AND ")
            End If

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using cmSelect As New SqlCommand(strSQL, scConnection)
                    ' The caller's parameter objects become part of this command's collection, so
                    ' they cannot be passed to another call afterwards.
                    cmSelect.Parameters.AddRange(aspParams)
                    Using daBuffer As New SqlDataAdapter(cmSelect)
                        Using dthBuffer As New clsDthBuffer
                            daBuffer.Fill(dthBuffer)
                            If (dthBuffer.Rows.Count > 0) Then
                                ' Returns the first match in the server's order, because no sort
                                ' is applied.
                                drhResult = dthBuffer.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch tae As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataRow: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try

        Return drhResult
    End Function

    ''' <summary>
    ''' Returns the first matching record, comparing strings with LIKE.
    ''' </summary>
    Friend Overloads Shared Function GetDataRowLike(ParamArray aspParams As SqlParameter()) As clsDrhBuffer
        Dim drhResult As clsDrhBuffer = Nothing

        Try

            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

            Dim sslConditions As New List(Of String)
            For Each spParam As SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' Only values that are String at run time use LIKE, so the caller supplies any
                ' wildcards inside the value. For example, "AB%" for @BufferRFID matches every
                ' RFID starting with AB. Numbers, dates, Booleans and Guids always use equality.
                If (TypeOf spParam.Value Is String) Then
                    sslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                Else
                    sslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                End If
            Next

            If (sslConditions.Count > 0) Then
                strSQL &= " WHERE " & Join(sslConditions.ToArray, " AND ")
            End If

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using cmSelect As New SqlCommand(strSQL, scConnection)
                    cmSelect.Parameters.AddRange(aspParams)
                    Using daBuffer As New SqlDataAdapter(cmSelect)
                        Using dthBuffer As New clsDthBuffer
                            daBuffer.Fill(dthBuffer)
                            If (dthBuffer.Rows.Count > 0) Then
                                drhResult = dthBuffer.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch tae As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataRow: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try

        Return drhResult
    End Function

    ''' <summary>
    ''' Returns the record with the given key.
    ''' </summary>
    Friend Overloads Shared Function GetDataRow(guidBufferID As Guid) As clsDrhBuffer
		Dim drhResult As clsDrhBuffer = Nothing

		Try
			' Filtered on the key, so the result is the row for guidBufferID, or Nothing when no
			' such row exists.
			Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer] WHERE [BufferID] = @BufferID"

			Using scConnection As New SqlConnection(g_strConnectionString)
				scConnection.Open()
				Using cmSelect As New SqlCommand(strSQL, scConnection)
					' AddWithValue infers UniqueIdentifier from the Guid value's type.
					cmSelect.Parameters.AddWithValue("@BufferID", guidBufferID)
					Using daBuffer As New SqlDataAdapter(cmSelect)
						Using dthBuffer As New clsDthBuffer
							daBuffer.Fill(dthBuffer)
							If (dthBuffer.Rows.Count > 0) Then
								drhResult = dthBuffer.Rows(0)
							End If
						End Using
					End Using
				End Using
				scConnection.Close()
			End Using
		Catch tae As Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbhBuffer.GetDataRow: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
		End Try

		Return drhResult
	End Function

	''' <summary>
	''' Returns the entire datatable.
	''' </summary>
	Friend Overloads Shared Function GetDataTable() As clsDthBuffer
		Dim dthResult As clsDthBuffer

		Try
			' Loads every row of hBuffer into memory, so the size of the result grows with the
			' table.
			Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

			Using scConnection As New SqlConnection(g_strConnectionString)
				scConnection.Open()
				Using cmSelect As New SqlCommand(strSQL, scConnection)
					Using daBuffer As New SqlDataAdapter(cmSelect)
						' Created inside the Using blocks but not disposed by them, so the table
						' is handed to the caller, who then owns it.
						dthResult = New clsDthBuffer
						daBuffer.Fill(dthResult)
					End Using
				End Using
				scConnection.Close()
			End Using
		Catch tae As Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
		End Try

		' Reached only after Fill succeeds; on any failure the method throws instead of returning.
		Return dthResult
	End Function

	''' <summary>
	''' Returns the entire datatable, sorted.
	''' </summary>
	Friend Overloads Shared Function GetDataTableSort(strOrderBy As String) As clsDthBuffer
		Dim dthResult As clsDthBuffer

		Try
			' CheckOrderBy runs before anything else. If it throws, no connection is opened and
			' the error is wrapped below like any other failure.
			CheckOrderBy(strOrderBy)
			' The sort text is concatenated into the statement as written rather than sent as a
			' parameter, because column names cannot be passed as parameters.
			Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer] ORDER BY " & strOrderBy

			Using scConnection As New SqlConnection(g_strConnectionString)
				scConnection.Open()
				Using cmSelect As New SqlCommand(strSQL, scConnection)
					Using daBuffer As New SqlDataAdapter(cmSelect)
						dthResult = New clsDthBuffer
						daBuffer.Fill(dthResult)
					End Using
				End Using
				scConnection.Close()
			End Using
		Catch tae As Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
		End Try

		Return dthResult
	End Function

	''' <summary>
	''' Returns the matching records.
	''' </summary>
	Friend Overloads Shared Function GetDataTable(ParamArray aspParams As SqlParameter()) As clsDthBuffer
        Dim dthResult As clsDthBuffer
		
		Try
		
			Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"
		
			Dim sslConditions As New List(Of String)
			For Each spParam As SqlParameter In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				' Each parameter adds one equality condition and all of them are joined with AND.
				' An empty list adds no WHERE clause and returns the whole table.
				sslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
			Next
			
			If (sslConditions.Count > 0) Then
				strSQL &= " WHERE " & Join(sslConditions.ToArray, " AND ")
			End If
		
			Using scConnection As New SqlConnection(g_strConnectionString)
				scConnection.Open()
				Using cmSelect As New SqlCommand(strSQL, scConnection)
					' As with the single-row variant, the caller's parameter objects are attached
					' to this command and need fresh instances for each call.
					cmSelect.Parameters.AddRange(aspParams)
					Using daBuffer As New SqlDataAdapter(cmSelect)
						' The new table is returned to the caller undisposed; it holds zero rows
						' when nothing matches.
						dthResult = New clsDthBuffer
						daBuffer.Fill(dthResult)
					End Using
				End Using
				scConnection.Close()
			End Using
		Catch tae As Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
		End Try
		
		Return dthResult
	End Function

	''' <summary>
	''' Returns the matching records, sorted.
	''' </summary>
	Friend Overloads Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams As SqlParameter()) As clsDthBuffer
        Dim dthResult As clsDthBuffer

        Try

            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

            Dim sslConditions As New List(Of String)
            For Each spParam As SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                sslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
            Next

            If (sslConditions.Count > 0) Then
                strSQL &= " WHERE " & Join(sslConditions.ToArray, " AND ")
            End If

            ' The sort is checked and appended only after the WHERE clause, because SQL requires
            ' ORDER BY last, as in "... WHERE [BufferBatch] = @BufferBatch ORDER BY
            ' [BufferCreated] DESC".
            CheckOrderBy(strOrderBy)
            strSQL &= " ORDER BY " & strOrderBy

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using cmSelect As New SqlCommand(strSQL, scConnection)
                    cmSelect.Parameters.AddRange(aspParams)
                    Using daBuffer As New SqlDataAdapter(cmSelect)
                        dthResult = New clsDthBuffer
                        daBuffer.Fill(dthResult)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch tae As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try

        Return dthResult
    End Function

    ''' <summary>
    ''' Returns the matching records, comparing strings with LIKE.
    ''' </summary>
    Friend Overloads Shared Function GetDataTableLike(ParamArray aspParams As SqlParameter()) As clsDthBuffer
        Dim dthResult As clsDthBuffer

        Try

            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

            Dim sslConditions As New List(Of String)
            For Each spParam As SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' String values use LIKE and all others use equality. For example,
                ' @BufferReaderName = "Gate%" and @BufferIsSent = False give "WHERE
                ' [BufferReaderName] LIKE @BufferReaderName AND [BufferIsSent] = @BufferIsSent".
                If (TypeOf spParam.Value Is String) Then
                    sslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                Else
                    sslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                End If
            Next

            If (sslConditions.Count > 0) Then
                strSQL &= " WHERE " & Join(sslConditions.ToArray, " AND ")
            End If

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using cmSelect As New SqlCommand(strSQL, scConnection)
                    cmSelect.Parameters.AddRange(aspParams)
                    Using daBuffer As New SqlDataAdapter(cmSelect)
                        ' Without a sort, rows come back in the order the server returns them.
                        dthResult = New clsDthBuffer
                        daBuffer.Fill(dthResult)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch tae As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try

        Return dthResult
    End Function

    ''' <summary>
    ''' Returns the matching records, comparing strings with LIKE, sorted.
    ''' </summary>
    Friend Overloads Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams As SqlParameter()) As clsDthBuffer
        Dim dthResult As clsDthBuffer

        Try

            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

            Dim sslConditions As New List(Of String)
            For Each spParam As SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' Makes the same per-parameter choice between LIKE and equality as
                ' GetDataTableLike, based on the run-time type of each Value.
                If (TypeOf spParam.Value Is String) Then
                    sslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                Else
                    sslConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                End If
            Next

            If (sslConditions.Count > 0) Then
                strSQL &= " WHERE " & Join(sslConditions.ToArray, " AND ")
            End If

            ' The sort is appended after all conditions, which keeps WHERE ahead of ORDER BY.
            CheckOrderBy(strOrderBy)
            strSQL &= " ORDER BY " & strOrderBy

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using cmSelect As New SqlCommand(strSQL, scConnection)
                    cmSelect.Parameters.AddRange(aspParams)
                    Using daBuffer As New SqlDataAdapter(cmSelect)
                        dthResult = New clsDthBuffer
                        daBuffer.Fill(dthResult)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch tae As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try

        Return dthResult
    End Function

    ''' <summary>
    ''' Returns the records with the given key.
    ''' </summary>
    Friend Overloads Shared Function GetDataTable(guidBufferID As Guid) As clsDthBuffer
        Dim dthResult As clsDthBuffer

		Try
			' Uses the same key filter as GetDataRow(Guid), but returns a table, which has zero
			' rows when the key is absent, instead of Nothing.
			Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer] WHERE [BufferID] = @BufferID"

			Using scConnection As New SqlConnection(g_strConnectionString)
				scConnection.Open()
				Using cmSelect As New SqlCommand(strSQL, scConnection)
					cmSelect.Parameters.AddWithValue("@BufferID", guidBufferID)
					Using daBuffer As New SqlDataAdapter(cmSelect)
						dthResult = New clsDthBuffer
						' Each call fills a new table, so results from earlier calls are never
						' merged into it.
						daBuffer.Fill(dthResult)
					End Using
				End Using
				scConnection.Close()
			End Using
		Catch tae As Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
		End Try

		Return dthResult
	End Function
#End Region

End Class
