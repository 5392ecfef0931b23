Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Partial Friend NotInheritable Class clsDbhDevice

    #Region " Methods "

    ''' <summary>
    ''' Retrieves data from the database and encapsulates it within a clsDshDevice object that is returned.
    ''' WARNING: This method opens its own connection to the database leveraging the connection object referenced by the DbConnection object.
    ''' This method should NOT be used during a database transaction due to the fact this may lead to deadlock issues and could compromise the integrity of the data!
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object to connect with.</param>
    ''' <param name="aspParams">The SqlParameter array containing the parameters to retrieve the records.</param>
    ''' <returns>clsDshDevice</returns>
    ''' <exception cref="System.ApplicationException"></exception>
    ''' <exception cref="System.Threading.ThreadAbortException">May occur while the underlying sql command is executed.</exception>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSetLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDshDevice
        ' Reads [hDevice] filtered by the given parameters and returns a new clsDshDevice. The
        ' command carries no transaction, so it fails on a connection that has a pending local
        ' transaction. Passing Nothing in place of no arguments fails in the loop and is reported
        ' as the wrapped ApplicationException.
        Dim sSQL As String
        Dim dsDevice As clsDshDevice
        Try
            ' SQL query string to obtain all records
            Dim listWhere As New System.Collections.Generic.List(Of String)
            sSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"
            For Each parameter As System.Data.SqlClient.SqlParameter In aspParams
                ' The column name is taken from the parameter name, so each parameter must be
                ' named exactly like an [hDevice] column, with "@" in front. This check runs
                ' before any SQL is built. Its ApplicationException is caught by the general
                ' handler below and reaches the caller wrapped in a second ApplicationException.
                If Not parameter.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
                End If
                If TypeOf parameter.Value Is String Then
                    ' A String value turns the condition into LIKE, so the caller's value is used
                    ' as a pattern. "%" and "_" act as wildcards, and a value without them matches
                    ' only the whole column text. Example: @DeviceName = "Gate%" gives
                    ' "[DeviceName] LIKE @DeviceName", which matches "Gate 1" and "Gate B".
                    listWhere.Add("[" & parameter.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & parameter.ParameterName)
                Else
                    ' Every value that is not a String becomes an equality test, and that includes
                    ' DBNull.Value. Under SQL Server's default ANSI_NULLS ON, "= NULL" matches no
                    ' row, so a DBNull filter gives an empty result rather than the rows whose
                    ' column is null.
                    listWhere.Add("[" & parameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & parameter.ParameterName)
                End If
            Next
            ' The conditions are joined with AND, so every filter must hold. With no parameters no
            ' WHERE is added and the whole table is read. Example: @DeviceName = "Gate%" and
            ' @DeviceIsActive = True give " WHERE [DeviceName] LIKE @DeviceName AND
            ' [DeviceIsActive] = @DeviceIsActive".
            If listWhere.Count > 0 Then sSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")

            ' AddRange puts the caller's own SqlParameter objects into this command's collection.
            ' A SqlParameter can belong to only one collection at a time, so the same instances
            ' cannot be passed to a later call, and each call needs fresh parameters.
            Using sqlCmd As New System.Data.SqlClient.SqlCommand(sSQL, scConnection)
                ' Fill in the parameters
                sqlCmd.Parameters.AddRange(aspParams)
                ' Create data adapter
                Using sdaDevice As New System.Data.SqlClient.SqlDataAdapter(sqlCmd)
                    ' A new set is made on every call, so the result never holds rows from earlier
                    ' calls. Fill loads the rows into the set's table named "hDevice". It opens
                    ' the connection if it is closed and closes it again afterwards, and it leaves
                    ' an already open connection open.
                    dsDevice = New clsDshDevice
                    ' Retrieve record
                    sdaDevice.Fill(dsDevice, "hDevice")
                End Using
            End Using

        Catch exThreadAbort As Threading.ThreadAbortException
            ' The abort is caught on its own so that it reaches the caller as a
            ' ThreadAbortException and is not wrapped by the general handler below.
            Throw 'Ignore this error.
        Catch Exp As Exception
            ' Every other failure is rethrown as an ApplicationException that holds the original
            ' as InnerException. This includes the validation errors raised above.
            Throw New System.ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & Exp.Message, Exp)
        End Try

        ' This line is reached only after the fill has run, so the result is never Nothing. An
        ' empty table in it means no row matched.
        Return dsDevice
    End Function

    ''' <summary>
    ''' Retrieves data from the database and encapsulates it within a clsDshDevice object that is returned.
    ''' WARNING: This method opens its own connection to the database leveraging the connection object referenced by the DbConnection object.
    ''' This method should NOT be used during a database transaction due to the fact this may lead to deadlock issues and could compromise the integrity of the data!
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object to connect with.</param>
    ''' <param name="aspParams">The SqlParameter array containing the parameters to retrieve the records.</param>
    ''' <returns>clsDshDevice</returns>
    ''' <exception cref="System.ApplicationException"></exception>
    ''' <exception cref="System.Threading.ThreadAbortException">May occur while the underlying sql command is executed.</exception>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDshDevice
        ' Uses the same filter rules as GetDataSetLike, with the rows sorted by strOrderBy. The
        ' parameter names are checked first, then the order text, and both checks run before any
        ' database call.
        Dim sSQL As String
        Dim dsDevice As clsDshDevice
        Try
            ' SQL query string to obtain all records
            Dim listWhere As New System.Collections.Generic.List(Of String)
            sSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"
            For Each parameter As System.Data.SqlClient.SqlParameter In aspParams
                If Not parameter.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
                End If
                If TypeOf parameter.Value Is String Then
                    listWhere.Add("[" & parameter.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & parameter.ParameterName)
                Else
                    listWhere.Add("[" & parameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & parameter.ParameterName)
                End If
            Next
            ' The WHERE clause is complete here, and the order text is checked and appended after
            ' it. ORDER BY must follow WHERE in the SQL text.
            If listWhere.Count > 0 Then sSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
            ' Only column names, brackets, commas and sort directions are allowed in the ORDER BY clause
            CheckOrderByClause(If(strOrderBy, ""))
            ' strOrderBy goes into the SQL text as raw text, because column names and sort
            ' directions cannot be passed as parameters. This is why the check above must stay in
            ' front of this line. Example: "[DeviceName] DESC, DeviceCode" passes, while a value
            ' containing a quote, semicolon, dash or parenthesis fails, and so do Nothing and "".
            sSQL &= " ORDER BY " & strOrderBy

            Using sqlCmd As New System.Data.SqlClient.SqlCommand(sSQL, scConnection)
                ' Fill in the parameters
                sqlCmd.Parameters.AddRange(aspParams)
                ' Create data adapter
                Using sdaDevice As New System.Data.SqlClient.SqlDataAdapter(sqlCmd)
                    dsDevice = New clsDshDevice
                    ' Retrieve record
                    sdaDevice.Fill(dsDevice, "hDevice")
                End Using
            End Using

        Catch exThreadAbort As Threading.ThreadAbortException
            Throw 'Ignore this error.
        Catch Exp As Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & Exp.Message, Exp)
        End Try

        Return dsDevice
    End Function

    ''' <summary>
    ''' Retrieves data from the database and encapsulates it within a clsDshDevice object that is returned.
    ''' WARNING: This method opens its own connection to the database leveraging the connection object referenced by the DbConnection object.
    ''' This method should NOT be used during a database transaction due to the fact this may lead to deadlock issues and could compromise the integrity of the data!
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object to connect with.</param>
    ''' <param name="guidDeviceID">The [DeviceID] (guid) value used to retrieve the record.</param>
    ''' <returns>clsDshDevice</returns>
    ''' <exception cref="System.ApplicationException"></exception>
    ''' <exception cref="System.Threading.ThreadAbortException">May occur while the underlying sql command is executed.</exception>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal guidDeviceID As System.Guid) As clsDshDevice
        ' AddWithValue with a Guid sends the value as uniqueidentifier. Every row with that
        ' DeviceID is loaded into a new clsDshDevice.
        Dim sSQL As String
        Dim dsDevice As clsDshDevice
        Try
            ' SQL query string to obtain the record
            sSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice] WHERE [DeviceID] = @DeviceID"
            Using sqlCmd As New System.Data.SqlClient.SqlCommand(sSQL, scConnection)
                ' Create parameter
                sqlCmd.Parameters.AddWithValue("@DeviceID", guidDeviceID)
                ' Create data adapter
                Using sdaDevice As New System.Data.SqlClient.SqlDataAdapter(sqlCmd)
                    dsDevice = New clsDshDevice
                    ' Retrieve record
                    sdaDevice.Fill(dsDevice, "hDevice")
                End Using
            End Using

        Catch exThreadAbort As Threading.ThreadAbortException
            Throw 'Ignore this error.
        Catch Exp As Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & Exp.Message, Exp)
        End Try

        Return dsDevice
    End Function

    ''' <summary>
    ''' Retrieves data from the database and encapsulates it within a clsDshDevice object that is returned.
    ''' WARNING: This method opens its own connection to the database leveraging the connection object referenced by the DbConnection object.
    ''' This method should NOT be used during a database transaction due to the fact this may lead to deadlock issues and could compromise the integrity of the data!
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object to connect with.</param>
    ''' <param name="guidDeviceID">The [DeviceID] (guid) value used to retrieve the record.</param>
    ''' <returns>clsDshDevice</returns>
    ''' <exception cref="System.ApplicationException"></exception>
    ''' <exception cref="System.Threading.ThreadAbortException">May occur while the underlying sql command is executed.</exception>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal guidDeviceID As System.Guid) As clsDshDevice
        ' Filters on DeviceID alone and sorts by strOrderBy. The order text is checked before the
        ' SQL string is built, so an invalid value fails without touching the database.
        Dim sSQL As String
        Dim dsDevice As clsDshDevice
        Try
            ' Only column names, brackets, commas and sort directions are allowed in the ORDER BY clause
            CheckOrderByClause(If(strOrderBy, ""))
            ' SQL query string to obtain the record
            sSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice] WHERE [DeviceID] = @DeviceID ORDER BY " & strOrderBy
            ' The SQL text already holds strOrderBy here. It is safe to send only because the
            ' check above ran first.
            Using sqlCmd As New System.Data.SqlClient.SqlCommand(sSQL, scConnection)
                ' Create parameter
                sqlCmd.Parameters.AddWithValue("@DeviceID", guidDeviceID)
                ' Create data adapter
                Using sdaDevice As New System.Data.SqlClient.SqlDataAdapter(sqlCmd)
                    dsDevice = New clsDshDevice
                    ' Retrieve record
                    sdaDevice.Fill(dsDevice, "hDevice")
                End Using
            End Using

        Catch exThreadAbort As Threading.ThreadAbortException
            Throw 'Ignore this error.
        Catch Exp As Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & Exp.Message, Exp)
        End Try

        Return dsDevice
    End Function

    ''' <summary>
    ''' Retrieves data from the database and encapsulates it within a clsDshDevice object that is returned.
    ''' WARNING: This method opens its own connection to the database leveraging the connection object referenced by the DbConnection object.
    ''' This method should NOT be used during a database transaction due to the fact this may lead to deadlock issues and could compromise the integrity of the data!
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object to connect with.</param>
    ''' <param name="guidDeviceID">The [DeviceID] (guid) value used to retrieve the record.</param>
    ''' <returns>clsDshDevice</returns>
    ''' <exception cref="System.ApplicationException"></exception>
    ''' <exception cref="System.Threading.ThreadAbortException">May occur while the underlying sql command is executed.</exception>
    ''' <remarks></remarks>
    Friend Shared Function GetRecord(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal guidDeviceID As System.Guid) As clsDshDevice
        ' Runs the same query as GetDataSet for one DeviceID. The result is a whole clsDshDevice,
        ' and nothing limits it to one row.
        Dim sSQL As String
        Dim dsDevice As clsDshDevice

        Try
            ' SQL query string to obtain the record
            sSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice] WHERE [DeviceID] = @DeviceID"
            Using sqlCmd As New System.Data.SqlClient.SqlCommand(sSQL, scConnection)
                ' Create parameter
                sqlCmd.Parameters.AddWithValue("@DeviceID", guidDeviceID)
                ' Create data adapter
                Using sdaDevice As New System.Data.SqlClient.SqlDataAdapter(sqlCmd)
                    dsDevice = New clsDshDevice
                    ' Retrieve record
                    sdaDevice.Fill(dsDevice, "hDevice")
                End Using
            End Using

        Catch exThreadAbort As Threading.ThreadAbortException
            Throw 'Ignore this error.
        Catch Exp As Exception
            Throw New System.ApplicationException("clsDbhDevice.GetRecord: Error retrieving data from table ""hDevice"": " & Exp.Message, Exp)
        End Try

        Return dsDevice
    End Function

    ''' <summary>
    ''' Retrieves data from the database and encapsulates it within a clsDshDevice object that is returned.
    ''' WARNING: This method opens its own connection to the database leveraging the connection object referenced by the DbConnection object.
    ''' This method should NOT be used during a database transaction due to the fact this may lead to deadlock issues and could compromise the integrity of the data!
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object to connect with.</param>
    ''' <param name="aspParams">The SqlParameter array containing the parameters to retrieve the records.</param>
    ''' <returns>clsDshDevice</returns>
    ''' <exception cref="System.ApplicationException"></exception>
    ''' <exception cref="System.Threading.ThreadAbortException">May occur while the underlying sql command is executed.</exception>
    ''' <remarks></remarks>
    Friend Shared Function GetRecord(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDshDevice
        ' Unlike GetRecordLike, this compares every parameter with =, string values included. A
        ' "%" or "_" in a value is therefore matched as a literal character.
        Dim sSQL As String
        Dim dsDevice As clsDshDevice
        Try
            ' SQL query string to obtain all records
            Dim listWhere As New System.Collections.Generic.List(Of String)
            sSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"
            For Each parameter As System.Data.SqlClient.SqlParameter In aspParams
                If Not parameter.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
                End If
                ' Trim removes every "@" from both ends of the name. Example: "@DeviceCode"
                ' compares column [DeviceCode] with parameter @DeviceCode.
                listWhere.Add("[" & parameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & parameter.ParameterName)
            Next
            If listWhere.Count > 0 Then sSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")

            Using sqlCmd As New System.Data.SqlClient.SqlCommand(sSQL, scConnection)
                ' Fill in the parameters
                sqlCmd.Parameters.AddRange(aspParams)
                ' Create data adapter
                Using sdaDevice As New System.Data.SqlClient.SqlDataAdapter(sqlCmd)
                    dsDevice = New clsDshDevice
                    ' Retrieve record
                    sdaDevice.Fill(dsDevice, "hDevice")
                End Using
            End Using

        Catch exThreadAbort As Threading.ThreadAbortException
            Throw 'Ignore this error.
        Catch Exp As Exception
            Throw New System.ApplicationException("clsDbhDevice.GetRecord: Error retrieving data from table ""hDevice"": " & Exp.Message, Exp)
        End Try

        Return dsDevice
    End Function
    ''' <summary>
    ''' Uses the same filter rules as GetDataSetLike: string values become LIKE patterns, other
    ''' values become equality tests, and all are joined with AND. Returns a new clsDshDevice that
    ''' may hold any number of rows, or none.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDshDevice
        Dim sSQL As String
        Dim dsDevice As clsDshDevice
        Try
            ' SQL query string to obtain all records
            Dim listWhere As New System.Collections.Generic.List(Of String)
            sSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"
            For Each parameter As System.Data.SqlClient.SqlParameter In aspParams
                If Not parameter.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
                End If
                If TypeOf parameter.Value Is String Then
                    listWhere.Add("[" & parameter.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & parameter.ParameterName)
                Else
                    listWhere.Add("[" & parameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & parameter.ParameterName)
                End If
            Next
            If listWhere.Count > 0 Then sSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")

            Using sqlCmd As New System.Data.SqlClient.SqlCommand(sSQL, scConnection)
                ' Fill in the parameters
                sqlCmd.Parameters.AddRange(aspParams)
                ' Create data adapter
                Using sdaDevice As New System.Data.SqlClient.SqlDataAdapter(sqlCmd)
                    dsDevice = New clsDshDevice
                    ' Retrieve record
                    sdaDevice.Fill(dsDevice, "hDevice")
                End Using
            End Using

        Catch exThreadAbort As Threading.ThreadAbortException
            Throw 'Ignore this error.
        Catch Exp As Exception
            Throw New System.ApplicationException("clsDbhDevice.GetRecord: Error retrieving data from table ""hDevice"": " & Exp.Message, Exp)
        End Try

        Return dsDevice
    End Function

    ''' <summary>
    ''' Retrieves data from the database and returns the resulting DataRow instance to the calling method.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object to connect with.</param>
    ''' <param name="stTransaction">The SqlTransaction object to execute under.  If non transaction is to be used pass Nothing.</param>
    ''' <returns>clsDrhDevice</returns>
    ''' <exception cref="System.ApplicationException"></exception>
    ''' <exception cref="System.Threading.ThreadAbortException">May occur while the underlying sql command is executed.</exception>
    ''' <remarks></remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As clsDbhDevice.clsDrhDevice
        ' Reads the whole table and returns only its first row. The query has no ORDER BY, and
        ' without one SQL Server guarantees no row order, so which row comes first is not fixed.
        Dim sSQL As String
        Dim drDevice As clsDbhDevice.clsDrhDevice = Nothing
        Try
            ' SQL query string to obtain all records
            sSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"
            ' stTransaction must be the transaction pending on scConnection, or Nothing when none
            ' is pending. The command fails if it lacks the pending transaction or carries one
            ' that belongs to another connection.
            Using sqlCmd As New System.Data.SqlClient.SqlCommand(sSQL, scConnection, stTransaction)
                ' Create data adapter
                Using sdaDevice As New System.Data.SqlClient.SqlDataAdapter(sqlCmd)
                    Using dtDeviceTmp As New clsDbhDevice.clsDthDevice()
                        ' Retrieve record
                        sdaDevice.Fill(dtDeviceTmp)
                        ' Rows(0) is read only when a row exists, so an empty result returns
                        ' Nothing instead of throwing, and callers must test for Nothing.
                        If dtDeviceTmp.Rows.Count > 0 Then drDevice = dtDeviceTmp.Rows(0)
                    End Using
                End Using
            End Using

        Catch exThreadAbort As Threading.ThreadAbortException
            Throw 'Ignore this error.
        Catch Exp As Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataRow: Error retrieving data from table ""hDevice"": " & Exp.Message, Exp)
        End Try

        Return drDevice
    End Function

    ''' <summary>
    ''' Retrieves data from the database and returns the resulting DataRow instance to the calling method.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object to connect with.</param>
    ''' <param name="stTransaction">The SqlTransaction object to execute under.  If non transaction is to be used pass Nothing.</param>
    ''' <param name="aspParams">The SqlParameter array containing the parameters to retrieve the records.</param>
    ''' <returns>clsDrhDevice</returns>
    ''' <exception cref="System.ApplicationException"></exception>
    ''' <exception cref="System.Threading.ThreadAbortException">May occur while the underlying sql command is executed.</exception>
    ''' <remarks></remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDbhDevice.clsDrhDevice
        ' Tests every parameter for equality and joins the tests with AND. Returns only the first
        ' matching row, or Nothing. When several rows match, which one is returned is not fixed,
        ' because there is no ORDER BY.
        Dim sSQL As String
        Dim drDevice As clsDbhDevice.clsDrhDevice = Nothing
        Try
            ' SQL query string to obtain all records
            Dim listWhere As New System.Collections.Generic.List(Of String)
            sSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"
            For Each parameter As System.Data.SqlClient.SqlParameter In aspParams
                If Not parameter.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
                End If
                listWhere.Add("[" & parameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & parameter.ParameterName)
            Next
            If listWhere.Count > 0 Then sSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")

            Using sqlCmd As New System.Data.SqlClient.SqlCommand(sSQL, scConnection, stTransaction)
                ' Fill in the parameters
                sqlCmd.Parameters.AddRange(aspParams)
                ' Create data adapter
                Using sdaDevice As New System.Data.SqlClient.SqlDataAdapter(sqlCmd)
                    Using dtDeviceTmp As New clsDbhDevice.clsDthDevice
                        ' Retrieve record
                        sdaDevice.Fill(dtDeviceTmp)
                        ' If several rows match, only the first is kept and the rest are discarded
                        ' without notice.
                        If dtDeviceTmp.Rows.Count > 0 Then drDevice = dtDeviceTmp.Rows(0)
                    End Using
                End Using
            End Using

        Catch exThreadAbort As Threading.ThreadAbortException
            Throw 'Ignore this error.
        Catch Exp As Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataRow: Error retrieving data from table ""hDevice"": " & Exp.Message, Exp)
        End Try

        Return drDevice
    End Function
    ''' <summary>
    ''' Uses LIKE for string values and = for others, as GetDataSetLike does, but returns only the
    ''' first matching row, or Nothing. A pattern such as "Gate%" can match several devices, and the
    ''' one returned is not fixed, because there is no ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDbhDevice.clsDrhDevice
        Dim sSQL As String
        Dim drDevice As clsDbhDevice.clsDrhDevice = Nothing
        Try
            ' SQL query string to obtain all records
            Dim listWhere As New System.Collections.Generic.List(Of String)
            sSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"
            For Each parameter As System.Data.SqlClient.SqlParameter In aspParams
                If Not parameter.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
                End If
                If TypeOf parameter.Value Is String Then
                    listWhere.Add("[" & parameter.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & parameter.ParameterName)
                Else
                    listWhere.Add("[" & parameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & parameter.ParameterName)
                End If
            Next
            If listWhere.Count > 0 Then sSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")

            Using sqlCmd As New System.Data.SqlClient.SqlCommand(sSQL, scConnection, stTransaction)
                ' Fill in the parameters
                sqlCmd.Parameters.AddRange(aspParams)
                ' Create data adapter
                Using sdaDevice As New System.Data.SqlClient.SqlDataAdapter(sqlCmd)
                    Using dtDeviceTmp As New clsDbhDevice.clsDthDevice
                        ' Retrieve record
                        sdaDevice.Fill(dtDeviceTmp)
                        ' Patterns can match several rows. Only the first is kept, and no error
                        ' signals that more matched.
                        If dtDeviceTmp.Rows.Count > 0 Then drDevice = dtDeviceTmp.Rows(0)
                    End Using
                End Using
            End Using

        Catch exThreadAbort As Threading.ThreadAbortException
            Throw 'Ignore this error.
        Catch Exp As Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataRow: Error retrieving data from table ""hDevice"": " & Exp.Message, Exp)
        End Try

        Return drDevice
    End Function

    ''' <summary>
    ''' Retrieves data from the database and returns the resulting DataRow instance to the calling method.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object to connect with.</param>
    ''' <param name="stTransaction">The SqlTransaction object to execute under.  If non transaction is to be used pass Nothing.</param>
    ''' <param name="guidDeviceID">The [DeviceID] (guid) value used to retrieve the record.</param>
    ''' <returns>clsDrhDevice</returns>
    ''' <exception cref="System.ApplicationException"></exception>
    ''' <exception cref="System.Threading.ThreadAbortException">May occur while the underlying sql command is executed.</exception>
    ''' <remarks></remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal guidDeviceID As System.Guid) As clsDbhDevice.clsDrhDevice
        ' Returns the row with this DeviceID, or Nothing when no row has it. If several rows share
        ' the ID, only the first is returned.
        Dim sSQL As String
        Dim drDevice As clsDbhDevice.clsDrhDevice = Nothing
        Try
            ' SQL query string to obtain the record
            sSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice] WHERE [DeviceID] = @DeviceID"
            Using sqlCmd As New System.Data.SqlClient.SqlCommand(sSQL, scConnection, stTransaction)
                ' Create parameter
                sqlCmd.Parameters.AddWithValue("@DeviceID", guidDeviceID)
                ' Create data adapter
                Using sdaDevice As New System.Data.SqlClient.SqlDataAdapter(sqlCmd)
                    Using dtDeviceTmp As New clsDbhDevice.clsDthDevice()
                        ' Retrieve record
                        sdaDevice.Fill(dtDeviceTmp)
                        ' Nothing is returned when no row has this DeviceID, so an unknown ID
                        ' never raises an error.
                        If dtDeviceTmp.Rows.Count > 0 Then drDevice = dtDeviceTmp.Rows(0)
                    End Using
                End Using
            End Using

        Catch exThreadAbort As Threading.ThreadAbortException
            Throw 'Ignore this error.
        Catch Exp As Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataRow: Error retrieving data from table ""hDevice"": " & Exp.Message, Exp)
        End Try

        Return drDevice
    End Function

    ''' <summary>
    ''' Retrieves data from the database and returns the resulting DataTable instance to the calling method.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object to connect with.</param>
    ''' <param name="stTransaction">The SqlTransaction object to execute under.  If non transaction is to be used pass Nothing.</param>
    ''' <returns>clsDthDevice</returns>
    ''' <exception cref="System.ApplicationException"></exception>
    ''' <exception cref="System.Threading.ThreadAbortException">May occur while the underlying sql command is executed.</exception>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As clsDbhDevice.clsDthDevice
        ' Returns every device row in a new clsDthDevice and never returns Nothing. An empty table
        ' means [hDevice] has no rows.
        Dim sSQL As String
        Dim dtDevice As clsDbhDevice.clsDthDevice
        Try
            ' SQL query string to obtain all records
            sSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"
            Using sqlCmd As New System.Data.SqlClient.SqlCommand(sSQL, scConnection, stTransaction)
                ' Create data adapter
                Using sdaDevice As New System.Data.SqlClient.SqlDataAdapter(sqlCmd)
                    ' The table is created inside the Using blocks, after the command and adapter
                    ' exist. Any failure before Fill therefore goes to the handler below, and no
                    ' half-filled table is returned.
                    dtDevice = New clsDbhDevice.clsDthDevice
                    ' Retrieve record
                    sdaDevice.Fill(dtDevice)
                End Using
            End Using

        Catch exThreadAbort As Threading.ThreadAbortException
            Throw 'Ignore this error.
        Catch Exp As Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & Exp.Message, Exp)
        End Try

        Return dtDevice
    End Function

    ''' <summary>
    ''' Returns the whole table sorted by strOrderBy. A column name can pass the text check and
    ''' still be missing from [hDevice]. In that case the query fails at the server and is reported
    ''' wrapped in an ApplicationException.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As clsDbhDevice.clsDthDevice
        Dim sSQL As String
        Dim dtDevice As clsDbhDevice.clsDthDevice
        Try
            ' Only column names, brackets, commas and sort directions are allowed in the ORDER BY clause
            CheckOrderByClause(If(strOrderBy, ""))
            ' SQL query string to obtain all records
            sSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice] ORDER BY " & strOrderBy
            Using sqlCmd As New System.Data.SqlClient.SqlCommand(sSQL, scConnection, stTransaction)
                ' Create data adapter
                Using sdaDevice As New System.Data.SqlClient.SqlDataAdapter(sqlCmd)
                    dtDevice = New clsDbhDevice.clsDthDevice
                    ' Retrieve record
                    sdaDevice.Fill(dtDevice)
                End Using
            End Using

        Catch exThreadAbort As Threading.ThreadAbortException
            Throw 'Ignore this error.
        Catch Exp As Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & Exp.Message, Exp)
        End Try

        Return dtDevice
    End Function

    ''' <summary>
    ''' Retrieves data from the database and returns the resulting DataTable instance to the calling method.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object to connect with.</param>
    ''' <param name="stTransaction">The SqlTransaction object to execute under.  If non transaction is to be used pass Nothing.</param>
    ''' <param name="aspParams">The SqlParameter array containing the parameters to retrieve the records.</param>
    ''' <returns>clsDthDevice</returns>
    ''' <exception cref="System.ApplicationException"></exception>
    ''' <exception cref="System.Threading.ThreadAbortException">May occur while the underlying sql command is executed.</exception>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDbhDevice.clsDthDevice
        ' Tests each parameter for equality and joins the tests with AND. With no parameters every
        ' row is returned, and the result is a new table even when no row matches.
        Dim sSQL As String
        Dim dtDevice As clsDbhDevice.clsDthDevice
        Try
            ' SQL query string to obtain all records
            Dim listWhere As New System.Collections.Generic.List(Of String)
            sSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"
            For Each parameter As System.Data.SqlClient.SqlParameter In aspParams
                If Not parameter.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
                End If
                listWhere.Add("[" & parameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & parameter.ParameterName)
            Next
            If listWhere.Count > 0 Then sSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")

            Using sqlCmd As New System.Data.SqlClient.SqlCommand(sSQL, scConnection, stTransaction)
                ' Fill in the parameters
                sqlCmd.Parameters.AddRange(aspParams)
                ' Create data adapter
                Using sdaDevice As New System.Data.SqlClient.SqlDataAdapter(sqlCmd)
                    dtDevice = New clsDbhDevice.clsDthDevice
                    ' Retrieve record
                    sdaDevice.Fill(dtDevice)
                End Using
            End Using

        Catch exThreadAbort As Threading.ThreadAbortException
            Throw 'Ignore this error.
        Catch Exp As Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & Exp.Message, Exp)
        End Try

        Return dtDevice
    End Function

    ''' <summary>
    ''' Applies the equality filters of GetDataTable plus a checked ORDER BY. An invalid parameter
    ''' name or order text is rejected before the command is created.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDbhDevice.clsDthDevice
        Dim sSQL As String
        Dim dtDevice As clsDbhDevice.clsDthDevice
        Try
            ' SQL query string to obtain all records
            Dim listWhere As New System.Collections.Generic.List(Of String)
            sSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"
            For Each parameter As System.Data.SqlClient.SqlParameter In aspParams
                If Not parameter.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
                End If
                listWhere.Add("[" & parameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & parameter.ParameterName)
            Next
            If listWhere.Count > 0 Then sSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
            ' Only column names, brackets, commas and sort directions are allowed in the ORDER BY clause
            CheckOrderByClause(If(strOrderBy, ""))
            sSQL &= " ORDER BY " & strOrderBy
            Using sqlCmd As New System.Data.SqlClient.SqlCommand(sSQL, scConnection, stTransaction)
                ' Fill in the parameters
                sqlCmd.Parameters.AddRange(aspParams)
                ' Create data adapter
                Using sdaDevice As New System.Data.SqlClient.SqlDataAdapter(sqlCmd)
                    ' Returns a new table per call. The rows are ordered by strOrderBy, and rows
                    ' that tie on it have no fixed order between them.
                    dtDevice = New clsDbhDevice.clsDthDevice
                    ' Retrieve record
                    sdaDevice.Fill(dtDevice)
                End Using
            End Using

        Catch exThreadAbort As Threading.ThreadAbortException
            Throw 'Ignore this error.
        Catch Exp As Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & Exp.Message, Exp)
        End Try

        Return dtDevice
    End Function

#End Region

End Class
