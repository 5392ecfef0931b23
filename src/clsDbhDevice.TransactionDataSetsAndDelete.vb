' Reads rows of the hDevice table into either the typed table clsDbhDevice.clsDthDevice or the
' typed data set clsDshDevice, and deletes rows by DeviceID. Every reader starts from the same
' fourteen-column SELECT. It may then add a WHERE clause built from the caller's SqlParameter
' names: equality only, or LIKE for string values in the Like variants. It may also append an
' ORDER BY passed through CheckOrderByClause, and it then fills a new result object through a
' SqlDataAdapter. The readers run on the caller's connection and transaction, so a transaction,
' when given, must belong to that connection. Any failure except ThreadAbortException is rethrown
' as an ApplicationException naming the table, with the original kept as the inner exception, and
' the two Delete overloads differ in whose connection they use.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbhDevice

    ''' <summary>
    ''' Returns the matching hDevice rows as a new typed table. Each parameter becomes one condition
    ''' on the column whose name is the parameter name without its '@', and the conditions are
    ''' joined with AND. With no parameters there is no WHERE clause and every row is returned.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbhDevice.clsDthDevice
        ' The name check below also runs inside this Try, so its missing-'@' ApplicationException
        ' is caught by the general handler and wrapped a second time with the table prefix.
        Try
            Dim strSQL As String '----- store SQL code here
            Dim astrWhere As New List(Of String) '----- list of fields to include in WHERE clause
            Dim aspParam As SqlParameter 

            '----- build initial select statement; add fields selected in designer
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

            '----- add WHERE clause
            For Each aspParam In aspParams
                ' The parameter name serves as both the column name and the SQL placeholder, so it
                ' must carry the '@' prefix that SqlClient placeholders use. The check fails
                ' before any SQL is sent.
                If Not aspParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                End If
                ' LIKE or = is chosen from the runtime type of Value, not from DbType. A String
                ' picks LIKE; anything else, including Nothing and DBNull, picks =. For example,
                ' @DeviceName = "Gate%" gives [DeviceName] LIKE @DeviceName, while @DeviceIsActive
                ' = True gives [DeviceIsActive] = @DeviceIsActive.
                If TypeOf aspParam.Value Is String Then
                    ' Trim strips '@' from both ends of the name, so "@DeviceName" becomes the
                    ' bracketed column [DeviceName]. The value itself stays a bound parameter and
                    ' is never pasted into the SQL text.
                    astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                Else
                    ' A DBNull value compared with = matches no rows under SQL Server's default
                    ' ANSI_NULLS behaviour, so this path cannot select rows whose column is NULL.
                    astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                End If
            Next
            ' With an empty parameter array the list stays empty and the WHERE keyword is left out
            ' entirely, so the SQL never ends with a dangling WHERE.
            If astrWhere.Count > 0 Then
                ' Join is the Visual Basic runtime function. With two parameters the text added
                ' is, for example, " WHERE [DeviceName] LIKE @DeviceName AND [DeviceIsActive] =
                ' @DeviceIsActive".
                strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
            End If

            '----- now fill adapter based on command
            Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                ' The caller's own SqlParameter objects are attached to this command, and their
                ' names match the placeholders written above by construction. Column names are not
                ' checked against the SELECT list, so an unknown one surfaces as a SQL error from
                ' Fill and is wrapped like any other.
                scmdSelect.Parameters.AddRange(aspParams)
                ' Only the select command is given to the adapter; it has no insert, update or
                ' delete commands, so here it is used for reading alone.
                Using sdaAdapter As New SqlDataAdapter(scmdSelect)
                    ' Assigning to the function name sets the return value. A new table is created
                    ' on every call, so rows from earlier calls never mix into the result.
                    GetDataTableLike = New clsDbhDevice.clsDthDevice
                    ' Fill opens the connection itself if it is closed, and closes it again
                    ' afterwards. A transaction passed in must belong to this same connection, or
                    ' the command fails when it is executed.
                    sdaAdapter.Fill(GetDataTableLike)
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            ' ThreadAbortException is rethrown unchanged, so an abort passes through without being
            ' wrapped as a data error by the handler below.
            Throw
        Catch ex As Exception
            ' Every other failure is wrapped, with the original kept as InnerException and its
            ' message appended. The label reads GetDataTable, as it does in the other typed-table
            ' readers.
            Throw New ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same filter as GetDataTableLike, plus a sort. strOrderBy is not bound as a
    ''' parameter: it is passed through CheckOrderByClause, and the result is concatenated into the
    ''' SQL text.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbhDevice.clsDthDevice
        Try
            Dim strSQL As String '----- store SQL code here
            Dim astrWhere As New List(Of String) '----- list of fields to include in WHERE clause
            Dim aspParam As SqlParameter 

            '----- build initial select statement; add fields selected in designer
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

            '----- add WHERE clause
            For Each aspParam In aspParams
                If Not aspParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                End If
                If TypeOf aspParam.Value Is String Then
                    astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                Else
                    astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                End If
            Next
            ' The ORDER BY below is appended after the WHERE clause, the order SQL requires. The
            ' keyword is added in every case, so this method always needs a usable strOrderBy.
            If astrWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
            End If

            '----- add ORDER BY clause
            strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)

            '----- now fill adapter based on command
            Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                scmdSelect.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scmdSelect)
                    GetDataTableLikeSort = New clsDbhDevice.clsDthDevice
                    sdaAdapter.Fill(GetDataTableLikeSort)
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Looks up rows by exact DeviceID with a fixed WHERE clause. When no row has that ID, the
    ''' table comes back empty and no error is raised.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidDeviceID As Guid) As clsDbhDevice.clsDthDevice
        Try
            Dim strSQL As String

            '----- build initial select statement; add fields selected in designer
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice] WHERE [DeviceID] = @DeviceID"

            '----- now fill adapter based on command
            Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                ' AddWithValue infers the SQL type from the Guid argument, so @DeviceID is sent as
                ' a uniqueidentifier that matches the placeholder in the fixed WHERE clause.
                scmdSelect.Parameters.AddWithValue("@DeviceID", guidDeviceID)
                Using sdaAdapter As New SqlDataAdapter(scmdSelect)
                    GetDataTable = New clsDbhDevice.clsDthDevice
                    sdaAdapter.Fill(GetDataTable)
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Performs the same single-ID lookup as GetDataTable, with the ORDER BY built from strOrderBy
    ''' by CheckOrderByClause appended after the fixed WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidDeviceID As Guid) As clsDbhDevice.clsDthDevice
        Try
            Dim strSQL As String

            '----- build initial select statement; add fields selected in designer
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice] WHERE [DeviceID] = @DeviceID"

            '----- add ORDER BY clause
            strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)

            '----- now fill adapter based on command
            Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                scmdSelect.Parameters.AddWithValue("@DeviceID", guidDeviceID)
                Using sdaAdapter As New SqlDataAdapter(scmdSelect)
                    GetDataTableSort = New clsDbhDevice.clsDthDevice
                    sdaAdapter.Fill(GetDataTableSort)
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns every row of hDevice, unfiltered, in a new clsDshDevice. When only a connection and
    ''' a transaction are passed, Visual Basic picks this overload over the ParamArray one, which
    ''' would build the same SQL.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDshDevice
        Try
            Dim strSQL As String

            '----- build initial select statement; add fields selected in designer
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

            '----- now fill adapter based on command
            Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New SqlDataAdapter(scmdSelect)
                    GetDataSet = New clsDshDevice
                    ' Fill with a source-table name puts the rows into the data set's table called
                    ' hDevice, and creates that table if the data set has none by that name.
                    sdaAdapter.Fill(GetDataSet, "hDevice")
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            ' The label is GetDataSet here and in the other data-set readers, except GetRecord and
            ' GetRecordLike.
            Throw New ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Performs an unfiltered read like GetDataSet, sorted by whatever clause CheckOrderByClause
    ''' returns for strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDshDevice
        Try
            Dim strSQL As String

            '----- build initial select statement; add fields selected in designer
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

            '----- add ORDER BY clause
            strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)

            '----- now fill adapter based on command
            Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New SqlDataAdapter(scmdSelect)
                    GetDataSetSort = New clsDshDevice
                    sdaAdapter.Fill(GetDataSetSort, "hDevice")
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Unlike the Like variants, this method turns every parameter into an equality test whatever
    ''' its value type. A string such as "Gate%" must therefore match the column exactly, percent
    ''' sign included.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDshDevice
        Try
            Dim strSQL As String '----- store SQL code here
            Dim astrWhere As New List(Of String) '----- list of fields to include in WHERE clause
            Dim aspParam As SqlParameter 

            '----- build initial select statement; add fields selected in designer
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

            '----- add WHERE clause
            For Each aspParam In aspParams
                If Not aspParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                End If
                ' For example, @DeviceCode with any value, string or not, gives [DeviceCode] =
                ' @DeviceCode.
                astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
            Next
            If astrWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
            End If

            '----- now fill adapter based on command
            Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                scmdSelect.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scmdSelect)
                    GetDataSet = New clsDshDevice
                    sdaAdapter.Fill(GetDataSet, "hDevice")
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Combines the equality filter of the ParamArray GetDataSet with the ORDER BY of
    ''' GetDataSetSort. With no parameters it returns every row, sorted.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDshDevice
        Try
            Dim strSQL As String '----- store SQL code here
            Dim astrWhere As New List(Of String) '----- list of fields to include in WHERE clause
            Dim aspParam As SqlParameter 

            '----- build initial select statement; add fields selected in designer
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

            '----- add WHERE clause
            For Each aspParam In aspParams
                If Not aspParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                End If
                astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
            Next
            If astrWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
            End If

            '----- add ORDER BY clause
            strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)

            '----- now fill adapter based on command
            Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                scmdSelect.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scmdSelect)
                    GetDataSetSort = New clsDshDevice
                    sdaAdapter.Fill(GetDataSetSort, "hDevice")
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Data-set counterpart of GetDataTableLike: it builds the SQL the same way, but the rows go
    ''' into the hDevice table of a new clsDshDevice.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDshDevice
        Try
            Dim strSQL As String '----- store SQL code here
            Dim astrWhere As New List(Of String) '----- list of fields to include in WHERE clause
            Dim aspParam As SqlParameter 

            '----- build initial select statement; add fields selected in designer
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

            '----- add WHERE clause
            For Each aspParam In aspParams
                If Not aspParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                End If
                ' Makes the same per-value choice as in GetDataTableLike: only a String Value gets
                ' LIKE.
                If TypeOf aspParam.Value Is String Then
                    astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                Else
                    astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                End If
            Next
            If astrWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
            End If

            '----- now fill adapter based on command
            Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                scmdSelect.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scmdSelect)
                    GetDataSetLike = New clsDshDevice
                    sdaAdapter.Fill(GetDataSetLike, "hDevice")
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Combines the LIKE/= filter with a sort. When no parameter holds a String value, the SQL it
    ''' builds is the same as that of the ParamArray GetDataSetSort.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDshDevice
        Try
            Dim strSQL As String '----- store SQL code here
            Dim astrWhere As New List(Of String) '----- list of fields to include in WHERE clause
            Dim aspParam As SqlParameter 

            '----- build initial select statement; add fields selected in designer
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

            '----- add WHERE clause
            For Each aspParam In aspParams
                If Not aspParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                End If
                If TypeOf aspParam.Value Is String Then
                    astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                Else
                    astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                End If
            Next
            If astrWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
            End If

            '----- add ORDER BY clause
            strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)

            '----- now fill adapter based on command
            Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                scmdSelect.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scmdSelect)
                    GetDataSetLikeSort = New clsDshDevice
                    sdaAdapter.Fill(GetDataSetLikeSort, "hDevice")
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Single-ID lookup into a data set. A Guid argument selects this overload rather than the
    ''' ParamArray one, because a Guid is not a SqlParameter.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidDeviceID As Guid) As clsDshDevice
        Try
            Dim strSQL As String

            '----- build initial select statement; add fields selected in designer
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice] WHERE [DeviceID] = @DeviceID"

            '----- now fill adapter based on command
            Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                scmdSelect.Parameters.AddWithValue("@DeviceID", guidDeviceID)
                Using sdaAdapter As New SqlDataAdapter(scmdSelect)
                    GetDataSet = New clsDshDevice
                    sdaAdapter.Fill(GetDataSet, "hDevice")
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Issues the same query as the Guid overload of GetDataSet and returns the same kind of
    ''' object; only the error label differs. The result may hold zero rows, so a caller must check
    ''' the row count before reading a record.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidDeviceID As Guid) As clsDshDevice
        Try
            Dim strSQL As String

            '----- build initial select statement; add fields selected in designer
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice] WHERE [DeviceID] = @DeviceID"

            '----- now fill adapter based on command
            Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                scmdSelect.Parameters.AddWithValue("@DeviceID", guidDeviceID)
                Using sdaAdapter As New SqlDataAdapter(scmdSelect)
                    GetRecord = New clsDshDevice
                    sdaAdapter.Fill(GetRecord, "hDevice")
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetRecord: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Uses an equality-only filter like the ParamArray GetDataSet. Nothing limits the result to
    ''' one row, so a filter that matches several rows returns all of them.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDshDevice
        Try
            Dim strSQL As String '----- store SQL code here
            Dim astrWhere As New List(Of String) '----- list of fields to include in WHERE clause
            Dim aspParam As SqlParameter 

            '----- build initial select statement; add fields selected in designer
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

            '----- add WHERE clause
            For Each aspParam In aspParams
                If Not aspParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                End If
                astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
            Next
            If astrWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
            End If

            '----- now fill adapter based on command
            Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                scmdSelect.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scmdSelect)
                    GetRecord = New clsDshDevice
                    sdaAdapter.Fill(GetRecord, "hDevice")
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetRecord: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' LIKE variant of the ParamArray GetRecord. A string pattern can match many rows, and all of
    ''' them are returned.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDshDevice
        Try
            Dim strSQL As String '----- store SQL code here
            Dim astrWhere As New List(Of String) '----- list of fields to include in WHERE clause
            Dim aspParam As SqlParameter 

            '----- build initial select statement; add fields selected in designer
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

            '----- add WHERE clause
            For Each aspParam In aspParams
                If Not aspParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                End If
                If TypeOf aspParam.Value Is String Then
                    astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                Else
                    astrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                End If
            Next
            If astrWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
            End If

            '----- now fill adapter based on command
            Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                scmdSelect.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scmdSelect)
                    GetRecordLike = New clsDshDevice
                    sdaAdapter.Fill(GetRecordLike, "hDevice")
                End Using
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetRecord: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Deletes by DeviceID on a connection of its own, opened from g_strConnectionString, so the
    ''' delete runs outside any transaction the caller holds on another connection. Deleting an ID
    ''' that does not exist is not treated as an error.
    ''' </summary>
    Friend Shared Sub Delete(ByVal guidDeviceID As Guid)
        Try
            Dim strSQL As String

            '----- build SQL code
            strSQL = "DELETE FROM [hDevice] WHERE [DeviceID] = @DeviceID"

            '----- now delete; create new connection so transaction
            '----- isn't required
            Using sconConnection As New SqlConnection(g_strConnectionString)
                ' The connection must be opened explicitly here, because ExecuteNonQuery does not
                ' open it the way a data adapter's Fill does.
                sconConnection.Open()
                Using scmdDelete As New SqlCommand(strSQL, sconConnection)
                    scmdDelete.Parameters.AddWithValue("@DeviceID", guidDeviceID)
                    ' The affected-row count returned by ExecuteNonQuery is discarded, so the
                    ' caller cannot tell whether any row was removed.
                    scmdDelete.ExecuteNonQuery()
                End Using
                ' Close is called explicitly, but leaving the Using block would also close the
                ' connection, including when ExecuteNonQuery throws.
                sconConnection.Close()
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.Delete: Error deleting data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the caller's connection, which must already be open, and sets no transaction on the
    ''' command. If that connection has a pending local transaction, SqlClient refuses to execute
    ''' the command.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidDeviceID As Guid)
        Try
            Dim strSQL As String

            '----- build SQL code
            strSQL = "DELETE FROM [hDevice] WHERE [DeviceID] = @DeviceID"

            '----- now delete
            Using scmdDelete As New SqlCommand(strSQL, scConnection)
                scmdDelete.Parameters.AddWithValue("@DeviceID", guidDeviceID)
                ' As in the other overload, the number of rows deleted is not returned, so zero
                ' matches and one match look the same to the caller.
                scmdDelete.ExecuteNonQuery()
            End Using
        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.Delete: Error deleting data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Sub

End Class
