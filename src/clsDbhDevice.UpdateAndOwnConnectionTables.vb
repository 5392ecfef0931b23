' Reads and writes rows of the hDevice table through SqlClient. The Update overloads change the
' row whose DeviceID matches, either setting all thirteen other columns or only the columns named
' by caller-built SqlParameters. They run on a connection the caller supplies, optionally inside
' the caller's transaction. The GetDataRow and GetDataTable families instead open their own
' connection from mdlDeclaration.g_strConnectionString, filter by equality or LIKE on the
' parameter names, and sort through CheckOrderByClause. In each method a thread abort is rethrown
' unchanged, and any other failure is rethrown as an ApplicationException that keeps the original
' as InnerException.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbhDevice

#Region "Update Methods"

	''' <summary>
	''' Overwrites every non-key column of the row keyed by guidDeviceID, so a caller changing one
	''' field must pass the current values of the others, for example as read through
	''' GetDataRow(Guid). The connection must already be open, because ExecuteNonQuery requires it;
	''' this method neither opens nor closes it.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
		ByVal guidDeviceID As Guid, _
		ByVal strDeviceName As String, _
		ByVal strDeviceIPAddress As String, _
		ByVal intDeviceCode As Integer, _
		ByVal strDeviceMACAddress As String, _
		ByVal strDeviceUserName As String, _
		ByVal strDevicePassword As String, _
		ByVal strDeviceLocation As String, _
		ByVal strDeviceIsIn As String, _
		ByVal dtDeviceCreated As Date, _
		ByVal blnDeviceIsActive As Boolean, _
		ByVal blnDeviceIsNew As Boolean, _
		ByVal intDevicePEPortEntry As Integer, _
		ByVal intDevicePEPortExit As Integer)

		' Each placeholder here must have a matching parameter added below; a placeholder with no
		' parameter makes the server reject the statement.
		Dim strSQL As String = "UPDATE [hDevice] SET [DeviceName] = @DeviceName, [DeviceIPAddress] = @DeviceIPAddress, [DeviceCode] = @DeviceCode, [DeviceMACAddress] = @DeviceMACAddress, [DeviceUserName] = @DeviceUserName, [DevicePassword] = @DevicePassword, [DeviceLocation] = @DeviceLocation, [DeviceIsIn] = @DeviceIsIn, [DeviceCreated] = @DeviceCreated, [DeviceIsActive] = @DeviceIsActive, [DeviceIsNew] = @DeviceIsNew, [DevicePEPortEntry] = @DevicePEPortEntry, [DevicePEPortExit] = @DevicePEPortExit WHERE [DeviceID] = @DeviceID"

		Try

			Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
				' Parameters are bound by name, so their order need not follow the SQL text. A
				' string argument of Nothing leaves its parameter without a value, which SqlClient
				' rejects at execution rather than storing NULL.
				scCommand.Parameters.Add("@DeviceID", SqlDbType.UniqueIdentifier).Value = guidDeviceID
				scCommand.Parameters.Add("@DeviceName", SqlDbType.NVarChar).Value = strDeviceName
				scCommand.Parameters.Add("@DeviceIPAddress", SqlDbType.NVarChar).Value = strDeviceIPAddress
				scCommand.Parameters.Add("@DeviceCode", SqlDbType.Int).Value = intDeviceCode
				scCommand.Parameters.Add("@DeviceMACAddress", SqlDbType.NVarChar).Value = strDeviceMACAddress
				scCommand.Parameters.Add("@DeviceUserName", SqlDbType.NVarChar).Value = strDeviceUserName
				scCommand.Parameters.Add("@DevicePassword", SqlDbType.NVarChar).Value = strDevicePassword
				scCommand.Parameters.Add("@DeviceLocation", SqlDbType.NVarChar).Value = strDeviceLocation
				scCommand.Parameters.Add("@DeviceIsIn", SqlDbType.NVarChar).Value = strDeviceIsIn
				' SQL datetime cannot hold dates before 1753, so an unset Date (Date.MinValue)
				' fails here and comes back wrapped by the Catch below.
				scCommand.Parameters.Add("@DeviceCreated", SqlDbType.DateTime).Value = dtDeviceCreated
				scCommand.Parameters.Add("@DeviceIsActive", SqlDbType.Bit).Value = blnDeviceIsActive
				scCommand.Parameters.Add("@DeviceIsNew", SqlDbType.Bit).Value = blnDeviceIsNew
				scCommand.Parameters.Add("@DevicePEPortEntry", SqlDbType.Int).Value = intDevicePEPortEntry
				scCommand.Parameters.Add("@DevicePEPortExit", SqlDbType.Int).Value = intDevicePEPortExit

				' The affected-row count is discarded, so a DeviceID that matches no row updates
				' nothing and raises no error.
				scCommand.ExecuteNonQuery()
			End Using

		Catch ex As Threading.ThreadAbortException

			' A thread abort is passed on as is, so it is never wrapped in the
			' ApplicationException below.
			Throw

		Catch ex As Exception

			' Server errors and binding errors both end up here, reported with the method and
			' table name and the original exception kept as InnerException.
			Throw New ApplicationException( _
				"clsDbhDevice.Update: Error updating record in table ""hDevice"": " & ex.Message, ex)

		End Try

	End Sub

	Friend Shared Sub Update( _
		ByVal scConnection As SqlClient.SqlConnection, _
		ByVal guidDeviceID As Guid, _
		ByVal ParamArray aspParams() As SqlClient.SqlParameter)

		Dim strSql As String
		Dim liSetClauses As New List(Of String)

		Try

			' For each parameter, verify the name and build
			' the set clause of the update statement.
			For Each spParam As SqlParameter In aspParams
				' This check runs inside the Try, so the caller receives its ApplicationException
				' wrapped once more by the Catch below, with this message as InnerException.
				If spParam.ParameterName.StartsWith("@") = False Then _
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				' TrimStart strips the leading '@' to get the column name. With @DeviceName and
				' @DeviceIsActive, the list becomes "[DeviceName] = @DeviceName" and
				' "[DeviceIsActive] = @DeviceIsActive", joined below with commas.
				liSetClauses.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
			Next

			' Build the UPDATE statement.
			strSql = "UPDATE [hDevice] SET " & String.Join(", ", liSetClauses.ToArray) & " WHERE [DeviceID] = @DeviceID"

			' Create the command and add parameters.
			Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
				' @DeviceID is supplied by this method from guidDeviceID rather than taken from
				' aspParams, because the WHERE clause depends on it.
				scCommand.Parameters.Add("@DeviceID", SqlDbType.UniqueIdentifier).Value = guidDeviceID
				' AddRange attaches the caller's own SqlParameter objects. SqlClient refuses a
				' parameter that already belongs to another command's collection, so pass fresh
				' objects to each call.
				scCommand.Parameters.AddRange(aspParams)

				' Execute the update.
				scCommand.ExecuteNonQuery()
			End Using

		Catch ex As Threading.ThreadAbortException

			Throw

		Catch ex As Exception

			Throw New ApplicationException("clsDbhDevice.Update: Error updating record in table ""hDevice"": " & ex.Message, ex)

		End Try

	End Sub

	''' <summary>
	''' Same full-column update as the first overload, but the command is enlisted in stTransaction,
	''' which must belong to scConnection. SqlClient requires this when the connection has a pending
	''' local transaction. The change stays uncommitted until the caller commits or rolls back.
	''' </summary>
	Friend Shared Sub Update( _
		ByVal scConnection As SqlClient.SqlConnection, _
		ByVal stTransaction As SqlClient.SqlTransaction, _
		ByVal guidDeviceID As Guid, _
		ByVal strDeviceName As String, _
		ByVal strDeviceIPAddress As String, _
		ByVal intDeviceCode As Integer, _
		ByVal strDeviceMACAddress As String, _
		ByVal strDeviceUserName As String, _
		ByVal strDevicePassword As String, _
		ByVal strDeviceLocation As String, _
		ByVal strDeviceIsIn As String, _
		ByVal dtDeviceCreated As Date, _
		ByVal blnDeviceIsActive As Boolean, _
		ByVal blnDeviceIsNew As Boolean, _
		ByVal intDevicePEPortEntry As Integer, _
		ByVal intDevicePEPortExit As Integer)

		Dim strSQL As String = "UPDATE [hDevice] SET [DeviceName] = @DeviceName, [DeviceIPAddress] = @DeviceIPAddress, [DeviceCode] = @DeviceCode, [DeviceMACAddress] = @DeviceMACAddress, [DeviceUserName] = @DeviceUserName, [DevicePassword] = @DevicePassword, [DeviceLocation] = @DeviceLocation, [DeviceIsIn] = @DeviceIsIn, [DeviceCreated] = @DeviceCreated, [DeviceIsActive] = @DeviceIsActive, [DeviceIsNew] = @DeviceIsNew, [DevicePEPortEntry] = @DevicePEPortEntry, [DevicePEPortExit] = @DevicePEPortExit WHERE [DeviceID] = @DeviceID"

		Try

			Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
				scCommand.Parameters.Add("@DeviceID", SqlDbType.UniqueIdentifier).Value = guidDeviceID
				scCommand.Parameters.Add("@DeviceName", SqlDbType.NVarChar).Value = strDeviceName
				scCommand.Parameters.Add("@DeviceIPAddress", SqlDbType.NVarChar).Value = strDeviceIPAddress
				scCommand.Parameters.Add("@DeviceCode", SqlDbType.Int).Value = intDeviceCode
				scCommand.Parameters.Add("@DeviceMACAddress", SqlDbType.NVarChar).Value = strDeviceMACAddress
				scCommand.Parameters.Add("@DeviceUserName", SqlDbType.NVarChar).Value = strDeviceUserName
				scCommand.Parameters.Add("@DevicePassword", SqlDbType.NVarChar).Value = strDevicePassword
				scCommand.Parameters.Add("@DeviceLocation", SqlDbType.NVarChar).Value = strDeviceLocation
				scCommand.Parameters.Add("@DeviceIsIn", SqlDbType.NVarChar).Value = strDeviceIsIn
				scCommand.Parameters.Add("@DeviceCreated", SqlDbType.DateTime).Value = dtDeviceCreated
				scCommand.Parameters.Add("@DeviceIsActive", SqlDbType.Bit).Value = blnDeviceIsActive
				scCommand.Parameters.Add("@DeviceIsNew", SqlDbType.Bit).Value = blnDeviceIsNew
				scCommand.Parameters.Add("@DevicePEPortEntry", SqlDbType.Int).Value = intDevicePEPortEntry
				scCommand.Parameters.Add("@DevicePEPortExit", SqlDbType.Int).Value = intDevicePEPortExit

				' No rollback happens here on failure; the caller decides what to do with the
				' transaction after catching the wrapped exception.
				scCommand.ExecuteNonQuery()
			End Using

		Catch ex As Threading.ThreadAbortException

			Throw

		Catch ex As Exception

			Throw New ApplicationException( _
				"clsDbhDevice.Update: Error updating record in table ""hDevice"": " & ex.Message, ex)

		End Try

	End Sub

	''' <summary>
	''' Partial update within stTransaction. It builds the SET list exactly as the non-transactional
	''' ParamArray overload does, so the same naming rule, '@' check and empty-list case apply.
	''' </summary>
	Friend Shared Sub Update( _
		ByVal scConnection As SqlClient.SqlConnection, _
		ByVal stTransaction As SqlClient.SqlTransaction, _
		ByVal guidDeviceID As Guid, _
		ByVal ParamArray aspParams() As SqlClient.SqlParameter)

		Dim strSql As String
		Dim liSetClauses As New List(Of String)

		Try

			' For each parameter, verify the name and build
			' the set clause of the update statement.
			For Each spParam As SqlParameter In aspParams
				If spParam.ParameterName.StartsWith("@") = False Then _
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				liSetClauses.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
			Next

			' Build the UPDATE statement.
			strSql = "UPDATE [hDevice] SET " & String.Join(", ", liSetClauses.ToArray) & " WHERE [DeviceID] = @DeviceID"

			' Create the command and add parameters.
			Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
				scCommand.Parameters.Add("@DeviceID", SqlDbType.UniqueIdentifier).Value = guidDeviceID
				' These caller parameters run under the same transaction as @DeviceID because they
				' belong to the same command.
				scCommand.Parameters.AddRange(aspParams)

				' Execute the update.
				scCommand.ExecuteNonQuery()
			End Using

		Catch ex As Threading.ThreadAbortException

			Throw

		Catch ex As Exception

			Throw New ApplicationException("clsDbhDevice.Update: Error updating record in table ""hDevice"": " & ex.Message, ex)

		End Try

	End Sub

#End Region

#Region "GetDataRow Methods"

	''' <summary>
	''' Get first row in the <c>DataTable</c>.
	''' </summary>
	Friend Shared Function GetDataRow() As clsDrhDevice

		' Stays Nothing when the table has no rows, so callers must test the result before using
		' it.
		Dim drhDevice As clsDrhDevice = Nothing

		Try

			' There is no ORDER BY, so which row counts as first is left to the server and may
			' differ between calls.
			Dim strSql As String = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

			' Each read opens its own connection rather than using a caller's, so reads never see
			' uncommitted changes made through a transaction passed to Update.
			Using scConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)

				scConnection.Open()

				' Retrieve the data.
				Using scCommand As New SqlCommand(strSql, scConnection)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Using dthDevice As New clsDthDevice()
							' Fill loads every row of hDevice even though only the first is kept.
							sdaAdapter.Fill(dthDevice)
							If dthDevice.Rows.Count > 0 Then drhDevice = dthDevice.Rows(0)
						End Using
					End Using
				End Using

				scConnection.Close()

			End Using

		Catch ex As Threading.ThreadAbortException

			Throw

		Catch ex As Exception

			Throw New ApplicationException( _
				"clsDbhDevice.GetDataRow: Error retrieving data from table ""hDevice"": " & ex.Message, ex)

		End Try

		Return drhDevice

	End Function

	''' <summary>
	''' Get first row in the <c>DataTable</c> based on the specified criteria.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrhDevice

		Dim drhDevice As clsDrhDevice = Nothing

		Try

			Dim strSql As String
			Dim liWhereClauses As New List(Of String)

			' Build the SELECT statement.
			strSql = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

			' For each parameter, confirm the name and build
			' the where clause of the SELECT statement.
			For Each spParam As SqlClient.SqlParameter In aspParams
				If spParam.ParameterName.StartsWith("@") = False Then _
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				' Trim removes '@' from both ends, so '@DeviceCode' gives "[DeviceCode] =
				' @DeviceCode". Clauses are joined with AND, so @DeviceCode = 5 together with
				' @DeviceIsActive = True matches only rows satisfying both.
				liWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
			Next

			' Add where clauses to SELECT statement.
			If liWhereClauses.Count > 0 Then strSql &= " WHERE " & Join(liWhereClauses.ToArray, " AND ")

			Using scConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)

				scConnection.Open()

				' Retrieve the data.
				Using scCommand As New SqlCommand(strSql, scConnection)
					' The parameters are attached only after the SQL is built. Their names always
					' agree with the clauses because both come from ParameterName.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Using dthDevice As New clsDthDevice()
							sdaAdapter.Fill(dthDevice)
							If dthDevice.Rows.Count > 0 Then drhDevice = dthDevice.Rows(0)
						End Using
					End Using
				End Using

				scConnection.Close()

			End Using

		Catch ex As Threading.ThreadAbortException

			Throw

		Catch ex As Exception

			Throw New ApplicationException( _
				"clsDbhDevice.GetDataRow: Error retrieving data from table ""hDevice"": " & ex.Message, ex)

		End Try

		Return drhDevice

	End Function

	''' <summary>
	''' Get first row in the <c>DataTable</c> based on the specified criteria. Uses the LIKE operator.
	''' </summary>
	Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrhDevice

		Dim drhDevice As clsDrhDevice = Nothing

		Try

			Dim strSql As String
			Dim liWhereClauses As New List(Of String)

			' Build the SELECT statement.
			strSql = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

			' For each parameter, confirm the name and build
			' the where clause of the SELECT statement.
			For Each spParam As SqlClient.SqlParameter In aspParams
				If spParam.ParameterName.StartsWith("@") = False Then _
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				' String values are compared with LIKE, so the caller supplies the wildcards:
				' Value "Lobby%" matches any value starting with Lobby, and a string without
				' wildcards acts like equality. Other values, including Nothing and DBNull.Value,
				' take the = branch.
				If TypeOf spParam.Value Is String Then
					liWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
				Else
					liWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				End If
			Next

			' Add where clauses to SELECT statement.
			If liWhereClauses.Count > 0 Then strSql &= " WHERE " & Join(liWhereClauses.ToArray, " AND ")

			Using scConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)

				scConnection.Open()

				' Retrieve the data.
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Using dthDevice As New clsDthDevice()
							sdaAdapter.Fill(dthDevice)
							If dthDevice.Rows.Count > 0 Then drhDevice = dthDevice.Rows(0)
						End Using
					End Using
				End Using

				scConnection.Close()

			End Using

		Catch ex As Threading.ThreadAbortException

			Throw

		Catch ex As Exception

			Throw New ApplicationException( _
				"clsDbhDevice.GetDataRow: Error retrieving data from table ""hDevice"": " & ex.Message, ex)

		End Try

		Return drhDevice

	End Function

	''' <summary>
	''' Get row in the <c>DataTable</c> specified by ID.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal guidDeviceID As Guid) As clsDrhDevice

		Dim drhDevice As clsDrhDevice = Nothing

		Try

			Dim strSql As String = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice] WHERE [DeviceID] = @DeviceID"

			Using scConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)

				scConnection.Open()

				' Retrieve the row.
				Using scCommand As New SqlCommand(strSql, scConnection)
					' AddWithValue infers UniqueIdentifier from the Guid, matching the type the
					' Update methods set explicitly.
					scCommand.Parameters.AddWithValue("@DeviceID", guidDeviceID)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Using dthDevice As New clsDthDevice()
							sdaAdapter.Fill(dthDevice)
							' Nothing here means no device has that ID.
							If dthDevice.Rows.Count > 0 Then drhDevice = dthDevice.Rows(0)
						End Using
					End Using
				End Using

				scConnection.Close()

			End Using

		Catch ex As Threading.ThreadAbortException

			Throw

		Catch ex As Exception

			Throw New ApplicationException( _
				"clsDbhDevice.GetDataRow: Error retrieving data from table ""hDevice"": " & ex.Message, ex)

		End Try

		Return drhDevice

	End Function

#End Region

#Region "GetDataTable Methods"

	''' <summary>
	''' Get all the records in the <c>DataTable</c>.
	''' </summary>
	Friend Shared Function GetDataTable() As clsDthDevice

		' This is assigned only inside the Try, and both Catch blocks end by throwing, so the
		' Return is reached only after the table has been filled.
		Dim dthDevice As clsDthDevice

		Try

			Dim strSql As String = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

			Using scConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)

				scConnection.Open()

				' Retrieve the data.
				Using scCommand As New SqlCommand(strSql, scConnection)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						' The table is created here and returned, not disposed as in the
						' GetDataRow methods, so the caller owns it.
						dthDevice = New clsDthDevice()
						' An empty hDevice table yields an empty clsDthDevice, not Nothing.
						sdaAdapter.Fill(dthDevice)
					End Using
				End Using

				scConnection.Close()

			End Using

		Catch ex As Threading.ThreadAbortException

			Throw

		Catch ex As Exception

			Throw New ApplicationException( _
				"clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & ex.Message, ex)

		End Try

		Return dthDevice

	End Function

	''' <summary>
	''' Get the records in the <c>DataTable</c> sorted based on expression.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDthDevice

		Dim dthDevice As clsDthDevice

		Try

			' strOrderBy is appended as CheckOrderByClause rebuilds it, so it must be a valid
			' ORDER BY list over hDevice columns, e.g. "[DeviceName] DESC". An empty string is
			' refused by that check.
			Dim strSql As String = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice] ORDER BY " & CheckOrderByClause(strOrderBy)

			Using scConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)

				scConnection.Open()

				' Retrieve the data.
				Using scCommand As New SqlCommand(strSql, scConnection)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						dthDevice = New clsDthDevice()
						sdaAdapter.Fill(dthDevice)
					End Using
				End Using

				scConnection.Close()

			End Using

		Catch ex As Threading.ThreadAbortException

			Throw

		Catch ex As Exception

			Throw New ApplicationException( _
				"clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & ex.Message, ex)

		End Try

		Return dthDevice

	End Function

	''' <summary>
	''' Get the records in the table based on the specified criteria.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDthDevice

		Dim dthDevice As clsDthDevice

		Try

			Dim strSql As String
			Dim liWhereClauses As New List(Of String)

			' Build the SELECT statement.
			strSql = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

			' For each parameter, confirm the name and build
			' the where clause of the SELECT statement.
			For Each spParam As SqlParameter In aspParams

				If spParam.ParameterName.StartsWith("@") = False Then _
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

				' Each parameter adds an equality test, and the tests are combined with AND. For
				' example, @DeviceIsActive = True returns only active rows.
				liWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

			Next

			' Add where clauses to SELECT statement.
			If liWhereClauses.Count > 0 Then strSql &= " WHERE " & Join(liWhereClauses.ToArray, " AND ")

			Using scConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)

				scConnection.Open()

				' Retrieve the data.
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						dthDevice = New clsDthDevice()
						sdaAdapter.Fill(dthDevice)
					End Using
				End Using

				scConnection.Close()

			End Using

		Catch ex As Threading.ThreadAbortException

			Throw

		Catch ex As Exception

			Throw New ApplicationException( _
				"clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & ex.Message, ex)

		End Try

		Return dthDevice

	End Function

	''' <summary>
	''' Get the records in the table based on the specified criteria with sorting based on expression.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDthDevice

		Dim dthDevice As clsDthDevice

		Try

			Dim strSql As String
			Dim liWhereClauses As New List(Of String)

			' Build the SELECT statement.
			strSql = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

			' For each parameter, confirm the name and build
			' the where clause of the SELECT statement.
			For Each spParam As SqlParameter In aspParams

				If spParam.ParameterName.StartsWith("@") = False Then _
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

				' Filtering is equality only here. A wildcard in a string value is compared
				' literally, unlike in GetDataTableLike.
				liWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

			Next

			' Add where clauses to SELECT statement.
			If liWhereClauses.Count > 0 Then strSql &= " WHERE " & Join(liWhereClauses.ToArray, " AND ")

			' Add sorting expression to the SELECT statement.
			strSql &= " ORDER BY " & CheckOrderByClause(strOrderBy)

			' The WHERE clause was appended before ORDER BY, as SQL requires, and strOrderBy went
			' through CheckOrderByClause just as in the single-argument overload.
			Using scConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)

				scConnection.Open()

				' Retrieve the data.
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						dthDevice = New clsDthDevice()
						sdaAdapter.Fill(dthDevice)
					End Using
				End Using

				scConnection.Close()

			End Using

		Catch ex As Threading.ThreadAbortException

			Throw

		Catch ex As Exception

			Throw New ApplicationException( _
				"clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & ex.Message, ex)

		End Try

		Return dthDevice

	End Function

	''' <summary>
	''' Get the records in the table based on the specified criteria. Uses the LIKE operator.
	''' </summary>
	Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDthDevice

		Dim dthDevice As clsDthDevice

		Try

			Dim strSql As String
			Dim liWhereClauses As New List(Of String)

			' Build the SELECT statement.
			strSql = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

			' For each parameter, confirm the name and build
			' the where clause of the SELECT statement.
			For Each spParam As SqlParameter In aspParams

				If spParam.ParameterName.StartsWith("@") = False Then _
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

				' Same LIKE-or-equals rule as GetDataRowLike, but every matching row is returned
				' instead of only the first.
				If TypeOf spParam.Value Is String Then
					liWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
				Else
					liWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				End If

			Next

			' Add where clauses to SELECT statement.
			If liWhereClauses.Count > 0 Then strSql &= " WHERE " & Join(liWhereClauses.ToArray, " AND ")

			Using scConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)

				scConnection.Open()

				' Retrieve the data.
				Using scCommand As New SqlCommand(strSql, scConnection)
					' The same parameter objects supply both the placeholders and the LIKE
					' patterns, so a pattern's wildcards must be in the Value the caller set.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						dthDevice = New clsDthDevice()
						sdaAdapter.Fill(dthDevice)
					End Using
				End Using

				scConnection.Close()

			End Using

		Catch ex As Threading.ThreadAbortException

			Throw

		Catch ex As Exception

			Throw New ApplicationException( _
				"clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & ex.Message, ex)

		End Try

		Return dthDevice

	End Function

#End Region

End Class
