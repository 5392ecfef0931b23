' Reads rows of the hDevice table from SQL Server and hands them back as a clsDthDevice table, a
' clsDshDevice data set or a single clsDrhDevice row. Every method builds a SELECT of the same
' fourteen columns. Some add a WHERE, either from a Guid key or from caller-supplied
' SqlParameters, and the sorted variants add an ORDER BY after CheckOrderBy has seen the text.
' Each method except GetDataRow opens its own connection from the shared g_strConnectionString and
' fills the result through a SqlDataAdapter. In the parameter-driven methods the column name comes
' from the parameter name without its '@', and the Like variants compare String values with LIKE
' instead of '='. Failures are rethrown as ApplicationException with the original as
' InnerException, while ThreadAbortException passes through unchanged.
Imports System.Data.SqlClient
#Region "Structure: clsDbhDevice"
Partial Friend NotInheritable Class clsDbhDevice
#Region "Procedure: GetDataTableLikeSort"
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDthDevice
        Try
            ' The check sits inside Try, so a rejection from it reaches the caller wrapped in the
            ' ApplicationException below, with the check's own exception as InnerException. It
            ' runs before any SQL text or connection exists.
            CheckOrderBy(strOrderBy)
            ' Build Sql statement
            Dim strSQL As String
            ' Holds one condition per parameter. When no parameters are passed, the list stays
            ' empty, no WHERE is added and every row of hDevice is returned.
            Dim lstWheres As New List(Of String)
            strSQL _
             = "SELECT " & _
               "[DeviceID], " & _
               "[DeviceName], " & _
               "[DeviceIPAddress], " & _
               "[DeviceCode], " & _
               "[DeviceMACAddress], " & _
               "[DeviceUserName], " & _
               "[DevicePassword], " & _
               "[DeviceLocation], " & _
               "[DeviceIsIn], " & _
               "[DeviceCreated], " & _
               "[DeviceIsActive], " & _
               "[DeviceIsNew], " & _
               "[DevicePEPortEntry], " & _
               "[DevicePEPortExit] " & _
               "FROM [hDevice]"
            ' Parameters become conditions in the order given. Because all conditions are joined
            ' with AND, that order changes only the text of the statement, not which rows match.
            For Each scParam As SqlParameter In aspParams
                ' The '@' prefix is required because one name does two jobs: it is the placeholder
                ' in the SQL, and without the '@' it is the column name. A parameter named
                ' "DeviceName" is refused here, before anything is sent to the server.
                If Not scParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                End If
                ' TypeOf reads the runtime type of Value, so a String held in an Object still
                ' takes LIKE. For a Nothing or DBNull value TypeOf is False, and such a parameter
                ' falls to the '=' branch.
                If TypeOf scParam.Value Is String Then
                    ' Trim strips '@' from both ends of the name, so "@DeviceName" yields the
                    ' column [DeviceName]. The untrimmed name stays on the right of LIKE as the
                    ' placeholder that AddRange binds below.
                    lstWheres.Add("[" & _
                                  scParam.ParameterName.Trim(New Char() {"@"c}) & _
                                  "]" & _
                                  " LIKE " & _
                                  scParam.ParameterName)
                Else
                    ' Guid, Boolean, numeric and date values are compared exactly. Example:
                    ' "@DeviceID" holding a Guid gives "[DeviceID] = @DeviceID".
                    lstWheres.Add("[" & _
                                  scParam.ParameterName.Trim(New Char() {"@"c}) & _
                                  "]" & _
                                  " = " & _
                                  scParam.ParameterName)
                End If
            Next
            ' Join places " AND " only between conditions. With one condition the WHERE holds that
            ' condition alone; with two it reads "A AND B".
            If lstWheres.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWheres.ToArray, " AND ")
            End If
            ' The order text is appended exactly as written, after the optional WHERE. A null or
            ' empty strOrderBy leaves a bare "ORDER BY", which the server rejects when the command
            ' runs; that error comes back as the wrapped ApplicationException.
            strSQL &= " ORDER BY " & strOrderBy
            ' Create Connection
            Using scConnection As New SqlConnection(g_strConnectionString)
                ' The connection is opened here. SqlDataAdapter.Fill leaves a connection open if
                ' it was already open, so the Close below decides when it ends.
                scConnection.Open()
                ' Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The caller's own SqlParameter objects are attached to this command and
                    ' supply the values for the placeholders written into the WHERE. A
                    ' SqlParameter can sit in only one parameter collection at a time, so pass new
                    ' parameter objects on each call rather than ones already given to another
                    ' command.
                    scCommand.Parameters.AddRange(aspParams)
                    ' Create DataAdapter
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataTable
                        GetDataTableLikeSort = New clsDthDevice()
                        ' DataAdapter-Fill
                        sdaDataAdapter.Fill(GetDataTableLikeSort)
                    End Using
                End Using
                ' Runs only on the success path. If Open or Fill throws, this line is skipped and
                ' the Using block's Dispose closes the connection instead.
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            ' Rethrown as is, so a thread abort is not reported to callers as a data-retrieval
            ' error.
            Throw
        Catch ex As Exception
            ' Every other failure becomes an ApplicationException: SQL errors, a name without '@',
            ' a rejected order text. Its message carries the original message, and InnerException
            ' keeps the original exception with its stack trace.
            Throw New ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function
#End Region
#Region "Procedure: GetDataTable"
    ''' <summary>
    ''' Returns a clsDthDevice holding the rows whose DeviceID equals guidDeviceID. The table is
    ''' empty when no row has that ID. No ORDER BY is applied.
    ''' </summary>
    Friend Shared Function GetDataTable( _
     ByVal guidDeviceID As System.Guid _
    ) As clsDthDevice
        Try
            ' Build Sql statement
            Dim strSQL As String
            ' The key reaches the statement only through the @DeviceID placeholder. AddWithValue
            ' below infers the SQL type uniqueidentifier from the Guid.
            strSQL _
             = "SELECT " & _
               "[DeviceID], " & _
               "[DeviceName], " & _
               "[DeviceIPAddress], " & _
               "[DeviceCode], " & _
               "[DeviceMACAddress], " & _
               "[DeviceUserName], " & _
               "[DevicePassword], " & _
               "[DeviceLocation], " & _
               "[DeviceIsIn], " & _
               "[DeviceCreated], " & _
               "[DeviceIsActive], " & _
               "[DeviceIsNew], " & _
               "[DevicePEPortEntry], " & _
               "[DevicePEPortExit] " & _
               "FROM [hDevice] " & _
               "WHERE " & _
               "[DeviceID] = @DeviceID"
            ' Create Connection
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                ' Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Create & Set Parameters
                    scCommand.Parameters.AddWithValue("@DeviceID", guidDeviceID)
                    ' Create DataAdapter
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataTable
                        GetDataTable = New clsDthDevice()
                        ' DataAdapter-Fill
                        sdaDataAdapter.Fill(GetDataTable)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function
#End Region
#Region "Procedure: GetDataTableSort"
    ''' <summary>
    ''' Does the same key lookup as GetDataTable and adds a sort. The sort changes the result only
    ''' when more than one row carries the given DeviceID.
    ''' </summary>
    Friend Shared Function GetDataTableSort( _
     ByVal strOrderBy As String, _
     ByVal guidDeviceID As System.Guid _
    ) As clsDthDevice
        Try
            ' The order text is checked before it is built into the statement. As elsewhere, any
            ' rejection is wrapped by the Catch below.
            CheckOrderBy(strOrderBy)
            ' Build Sql statement
            Dim strSQL As String
            ' ORDER BY is part of the same concatenation and comes after the WHERE, because SQL
            ' requires the clauses in the order SELECT, FROM, WHERE, ORDER BY. The order text
            ' therefore ends the statement.
            strSQL _
             = "SELECT " & _
               "[DeviceID], " & _
               "[DeviceName], " & _
               "[DeviceIPAddress], " & _
               "[DeviceCode], " & _
               "[DeviceMACAddress], " & _
               "[DeviceUserName], " & _
               "[DevicePassword], " & _
               "[DeviceLocation], " & _
               "[DeviceIsIn], " & _
               "[DeviceCreated], " & _
               "[DeviceIsActive], " & _
               "[DeviceIsNew], " & _
               "[DevicePEPortEntry], " & _
               "[DevicePEPortExit] " & _
               "FROM [hDevice] " & _
               "WHERE " & _
               "[DeviceID] = @DeviceID " & _
               "ORDER BY " & strOrderBy
            ' Create Connection
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                ' Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Create & Set Parameters
                    scCommand.Parameters.AddWithValue("@DeviceID", guidDeviceID)
                    ' Create DataAdapter
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataTable
                        GetDataTableSort = New clsDthDevice()
                        ' DataAdapter-Fill
                        sdaDataAdapter.Fill(GetDataTableSort)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function
#End Region
#Region "Procedure: GetDataSet ( )"
    ''' <summary>
    ''' Returns every hDevice row, unfiltered and in no defined order, inside a clsDshDevice. Fill
    ''' with the name "hDevice" maps the result to the DataSet table of that name, adding such a
    ''' table if the DataSet has none.
    ''' </summary>
    Friend Shared Function GetDataSet( _
    ) As clsDshDevice
        Try
            ' Build Sql statement
            Dim strSQL As String
            ' No parameters are bound, so the command text is fixed and the whole table is read in
            ' one Fill.
            strSQL _
             = "SELECT " & _
               "[DeviceID], " & _
               "[DeviceName], " & _
               "[DeviceIPAddress], " & _
               "[DeviceCode], " & _
               "[DeviceMACAddress], " & _
               "[DeviceUserName], " & _
               "[DevicePassword], " & _
               "[DeviceLocation], " & _
               "[DeviceIsIn], " & _
               "[DeviceCreated], " & _
               "[DeviceIsActive], " & _
               "[DeviceIsNew], " & _
               "[DevicePEPortEntry], " & _
               "[DevicePEPortExit] " & _
               "FROM [hDevice]"
            ' Create Connection
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                ' Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Create DataAdapter
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetDataSet = New clsDshDevice()
                        ' DataAdapter-Fill
                        sdaDataAdapter.Fill(GetDataSet, "hDevice")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function
#End Region
#Region "Procedure: GetDataSet ( strOrderBy )"
    ''' <summary>
    ''' Returns every row sorted by strOrderBy. With no WHERE, the ORDER BY follows FROM directly,
    ''' so "[DeviceCreated] DESC" lists the newest creation dates first.
    ''' </summary>
    Friend Shared Function GetDataSetSort( _
     ByVal strOrderBy As String _
    ) As clsDshDevice
        Try
            ' A rejected order text stops the call here, before the connection is opened.
            CheckOrderBy(strOrderBy)
            ' Build Sql statement
            Dim strSQL As String
            strSQL _
             = "SELECT " & _
               "[DeviceID], " & _
               "[DeviceName], " & _
               "[DeviceIPAddress], " & _
               "[DeviceCode], " & _
               "[DeviceMACAddress], " & _
               "[DeviceUserName], " & _
               "[DevicePassword], " & _
               "[DeviceLocation], " & _
               "[DeviceIsIn], " & _
               "[DeviceCreated], " & _
               "[DeviceIsActive], " & _
               "[DeviceIsNew], " & _
               "[DevicePEPortEntry], " & _
               "[DevicePEPortExit] " & _
               "FROM [hDevice] " & _
               "ORDER BY " & strOrderBy
            ' Create Connection
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                ' Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Create DataAdapter
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetDataSetSort = New clsDshDevice()
                        ' DataAdapter-Fill
                        sdaDataAdapter.Fill(GetDataSetSort, "hDevice")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function
#End Region
#Region "Procedure: GetDataSet ( param ... )"
    ''' <summary>
    ''' Filters with equality only. Unlike the Like variants, a String value here is compared with
    ''' '=', so "Gate%" matches only rows whose value is that literal text. With no parameters every
    ''' row is returned.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDshDevice
        Try
            ' Build Sql statement
            Dim strSQL As String
            Dim lstWheres As New List(Of String)
            strSQL _
             = "SELECT " & _
               "[DeviceID], " & _
               "[DeviceName], " & _
               "[DeviceIPAddress], " & _
               "[DeviceCode], " & _
               "[DeviceMACAddress], " & _
               "[DeviceUserName], " & _
               "[DevicePassword], " & _
               "[DeviceLocation], " & _
               "[DeviceIsIn], " & _
               "[DeviceCreated], " & _
               "[DeviceIsActive], " & _
               "[DeviceIsNew], " & _
               "[DevicePEPortEntry], " & _
               "[DevicePEPortExit] " & _
               "FROM [hDevice]"
            ' Passing Nothing explicitly instead of an array makes For Each throw a
            ' NullReferenceException. That exception reaches the caller wrapped in the
            ' ApplicationException below.
            For Each scParam As SqlParameter In aspParams
                If Not scParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                End If
                ' Every parameter, whatever its value type, yields an equality test. Example:
                ' "@DeviceCode" = "A1" gives "[DeviceCode] = @DeviceCode".
                lstWheres.Add("[" & _
                              scParam.ParameterName.Trim(New Char() {"@"c}) & _
                              "]" & _
                              " = " & _
                              scParam.ParameterName)
            Next
            If lstWheres.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWheres.ToArray, " AND ")
            End If
            ' Create Connection
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                ' Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The same SqlParameter objects named in the WHERE are bound here. A condition
                    ' whose parameter were missing would make the server report an undeclared
                    ' variable.
                    scCommand.Parameters.AddRange(aspParams)
                    ' Create DataAdapter
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetDataSet = New clsDshDevice()
                        ' DataAdapter-Fill
                        sdaDataAdapter.Fill(GetDataSet, "hDevice")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function
#End Region
#Region "Procedure: GetDataSet ( strOrderBy, param ... )"
    ''' <summary>
    ''' Combines the equality filter of GetDataSet(params) with a sort. A call passing only
    ''' strOrderBy resolves to the one-argument GetDataSetSort, because Visual Basic prefers an
    ''' overload that needs no ParamArray expansion.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDshDevice
        Try
            ' Checked first, so a bad sort text fails before the parameter names are examined.
            CheckOrderBy(strOrderBy)
            ' Build Sql statement
            Dim strSQL As String
            Dim lstWheres As New List(Of String)
            strSQL _
             = "SELECT " & _
               "[DeviceID], " & _
               "[DeviceName], " & _
               "[DeviceIPAddress], " & _
               "[DeviceCode], " & _
               "[DeviceMACAddress], " & _
               "[DeviceUserName], " & _
               "[DevicePassword], " & _
               "[DeviceLocation], " & _
               "[DeviceIsIn], " & _
               "[DeviceCreated], " & _
               "[DeviceIsActive], " & _
               "[DeviceIsNew], " & _
               "[DevicePEPortEntry], " & _
               "[DevicePEPortExit] " & _
               "FROM [hDevice]"
            For Each scParam As SqlParameter In aspParams
                If Not scParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                End If
                lstWheres.Add("[" & _
                              scParam.ParameterName.Trim(New Char() {"@"c}) & _
                              "]" & _
                              " = " & _
                              scParam.ParameterName)
            Next
            If lstWheres.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWheres.ToArray, " AND ")
            End If
            ' Appended after the optional WHERE, so the sort applies whether zero, one or several
            ' filters were given.
            strSQL &= " ORDER BY " & strOrderBy
            ' Create Connection
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                ' Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    ' Create DataAdapter
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetDataSetSort = New clsDshDevice()
                        ' DataAdapter-Fill
                        sdaDataAdapter.Fill(GetDataSetSort, "hDevice")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function
#End Region
#Region "Procedure: GetDataSetLike ( param ... )"
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDshDevice
        Try
            ' Build Sql statement
            Dim strSQL As String
            Dim lstWheres As New List(Of String)
            strSQL _
             = "SELECT " & _
               "[DeviceID], " & _
               "[DeviceName], " & _
               "[DeviceIPAddress], " & _
               "[DeviceCode], " & _
               "[DeviceMACAddress], " & _
               "[DeviceUserName], " & _
               "[DevicePassword], " & _
               "[DeviceLocation], " & _
               "[DeviceIsIn], " & _
               "[DeviceCreated], " & _
               "[DeviceIsActive], " & _
               "[DeviceIsNew], " & _
               "[DevicePEPortEntry], " & _
               "[DevicePEPortExit] " & _
               "FROM [hDevice]"
            For Each scParam As SqlParameter In aspParams
                If Not scParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                End If
                ' Only a String value switches the condition to LIKE. A string with no wildcard
                ' still goes through LIKE, which then matches in effect only that text.
                If TypeOf scParam.Value Is String Then
                    lstWheres.Add("[" & _
                                  scParam.ParameterName.Trim(New Char() {"@"c}) & _
                                  "]" & _
                                  " LIKE " & _
                                  scParam.ParameterName)
                Else
                    ' Non-string values such as "@DeviceIsIn" = False give "[DeviceIsIn] =
                    ' @DeviceIsIn".
                    lstWheres.Add("[" & _
                                  scParam.ParameterName.Trim(New Char() {"@"c}) & _
                                  "]" & _
                                  " = " & _
                                  scParam.ParameterName)
                End If
            Next
            If lstWheres.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWheres.ToArray, " AND ")
            End If
            ' Create Connection
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                ' Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    ' Create DataAdapter
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetDataSetLike = New clsDshDevice()
                        ' DataAdapter-Fill
                        sdaDataAdapter.Fill(GetDataSetLike, "hDevice")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function
#End Region
#Region "Procedure: GetDataSetLikeSort ( param ... )"
    ''' <summary>
    ''' Applies both the LIKE and '=' filtering and a caller-given sort, and fills the hDevice table
    ''' of a new clsDshDevice.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
                                         ByVal ParamArray aspParams() As SqlParameter) As clsDshDevice
        Try
            ' The order text is validated before the parameter loop builds any condition.
            CheckOrderBy(strOrderBy)
            ' Build Sql statement
            Dim strSQL As String
            Dim lstWheres As New List(Of String)
            strSQL _
             = "SELECT " & _
               "[DeviceID], " & _
               "[DeviceName], " & _
               "[DeviceIPAddress], " & _
               "[DeviceCode], " & _
               "[DeviceMACAddress], " & _
               "[DeviceUserName], " & _
               "[DevicePassword], " & _
               "[DeviceLocation], " & _
               "[DeviceIsIn], " & _
               "[DeviceCreated], " & _
               "[DeviceIsActive], " & _
               "[DeviceIsNew], " & _
               "[DevicePEPortEntry], " & _
               "[DevicePEPortExit] " & _
               "FROM [hDevice]"
            For Each scParam As SqlParameter In aspParams
                If Not scParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                End If
                If TypeOf scParam.Value Is String Then
                    lstWheres.Add("[" & _
                                  scParam.ParameterName.Trim(New Char() {"@"c}) & _
                                  "]" & _
                                  " LIKE " & _
                                  scParam.ParameterName)
                Else
                    lstWheres.Add("[" & _
                                  scParam.ParameterName.Trim(New Char() {"@"c}) & _
                                  "]" & _
                                  " = " & _
                                  scParam.ParameterName)
                End If
            Next
            If lstWheres.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWheres.ToArray, " AND ")
            End If
            ' The ORDER BY comes after the WHERE built above. With no parameters the statement is
            ' "SELECT ... FROM [hDevice] ORDER BY ...".
            strSQL &= " ORDER BY " & strOrderBy
            ' Create Connection
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                ' Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    ' Create DataAdapter
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetDataSetLikeSort = New clsDshDevice()
                        ' DataAdapter-Fill
                        sdaDataAdapter.Fill(GetDataSetLikeSort, "hDevice")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function
#End Region
#Region "Procedure: GetDataSet ( record )"
    ''' <summary>
    ''' Does the key lookup of GetDataTable but returns a clsDshDevice whose hDevice table holds the
    ''' matching rows. The table is empty when the ID is not present.
    ''' </summary>
    Friend Shared Function GetDataSet( _
     ByVal guidDeviceID As System.Guid _
    ) As clsDshDevice
        Try
            ' Build Sql statement
            Dim strSQL As String
            strSQL _
             = "SELECT " & _
               "[DeviceID], " & _
               "[DeviceName], " & _
               "[DeviceIPAddress], " & _
               "[DeviceCode], " & _
               "[DeviceMACAddress], " & _
               "[DeviceUserName], " & _
               "[DevicePassword], " & _
               "[DeviceLocation], " & _
               "[DeviceIsIn], " & _
               "[DeviceCreated], " & _
               "[DeviceIsActive], " & _
               "[DeviceIsNew], " & _
               "[DevicePEPortEntry], " & _
               "[DevicePEPortExit] " & _
               "FROM [hDevice] " & _
               "WHERE " & _
               "[DeviceID] = @DeviceID"
            ' Create Connection
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                ' Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Create & Set Parameters
                    scCommand.Parameters.AddWithValue("@DeviceID", guidDeviceID)
                    ' Create DataAdapter
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetDataSet = New clsDshDevice()
                        ' DataAdapter-Fill
                        sdaDataAdapter.Fill(GetDataSet, "hDevice")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function
#End Region
#Region "Procedure: GetDataSetSort ( record )"
    ''' <summary>
    ''' Does the keyed data-set lookup and adds a sort. It resolves ahead of the ParamArray overload
    ''' whenever the second argument is a Guid.
    ''' </summary>
    Friend Shared Function GetDataSetSort( _
     ByVal strOrderBy As String, _
     ByVal guidDeviceID As System.Guid _
    ) As clsDshDevice
        Try
            ' The order text is checked before the Guid is bound or the connection opened.
            CheckOrderBy(strOrderBy)
            ' Build Sql statement
            Dim strSQL As String
            strSQL _
             = "SELECT " & _
               "[DeviceID], " & _
               "[DeviceName], " & _
               "[DeviceIPAddress], " & _
               "[DeviceCode], " & _
               "[DeviceMACAddress], " & _
               "[DeviceUserName], " & _
               "[DevicePassword], " & _
               "[DeviceLocation], " & _
               "[DeviceIsIn], " & _
               "[DeviceCreated], " & _
               "[DeviceIsActive], " & _
               "[DeviceIsNew], " & _
               "[DevicePEPortEntry], " & _
               "[DevicePEPortExit] " & _
               "FROM [hDevice] " & _
               "WHERE " & _
               "[DeviceID] = @DeviceID " & _
               "ORDER BY " & strOrderBy
            ' Create Connection
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                ' Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Create & Set Parameters
                    scCommand.Parameters.AddWithValue("@DeviceID", guidDeviceID)
                    ' Create DataAdapter
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetDataSetSort = New clsDshDevice()
                        ' DataAdapter-Fill
                        sdaDataAdapter.Fill(GetDataSetSort, "hDevice")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function
#End Region
#Region "Procedure: GetRecord ( record )"
    ''' <summary>
    ''' Runs the same statement as GetDataSet(Guid) and also returns a data set, not a row. Callers
    ''' read the record from its hDevice table and find that table empty when the ID does not exist.
    ''' </summary>
    Friend Shared Function GetRecord( _
  ByVal guidDeviceID As System.Guid _
 ) As clsDshDevice
        Try
            ' Build Sql statement
            Dim strSQL As String
            strSQL _
             = "SELECT " & _
               "[DeviceID], " & _
               "[DeviceName], " & _
               "[DeviceIPAddress], " & _
               "[DeviceCode], " & _
               "[DeviceMACAddress], " & _
               "[DeviceUserName], " & _
               "[DevicePassword], " & _
               "[DeviceLocation], " & _
               "[DeviceIsIn], " & _
               "[DeviceCreated], " & _
               "[DeviceIsActive], " & _
               "[DeviceIsNew], " & _
               "[DevicePEPortEntry], " & _
               "[DevicePEPortExit] " & _
               "FROM [hDevice] " & _
               "WHERE " & _
               "[DeviceID] = @DeviceID"
            ' Create Connection
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                ' Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Create & Set Parameters
                    scCommand.Parameters.AddWithValue("@DeviceID", guidDeviceID)
                    ' Create DataAdapter
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetRecord = New clsDshDevice()
                        ' DataAdapter-Fill
                        sdaDataAdapter.Fill(GetRecord, "hDevice")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetRecord: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function
#End Region
#Region "Procedure: GetRecord ( param ... )"
    ''' <summary>
    ''' Builds the same equality-only statement as GetDataSet(params). The difference is the method
    ''' name carried in the error message.
    ''' </summary>
    Friend Shared Function GetRecord( _
      ByVal ParamArray aspParams() As SqlParameter _
     ) As clsDshDevice
        Try
            ' Build Sql statement
            Dim strSQL As String
            Dim lstWheres As New List(Of String)
            strSQL _
             = "SELECT " & _
               "[DeviceID], " & _
               "[DeviceName], " & _
               "[DeviceIPAddress], " & _
               "[DeviceCode], " & _
               "[DeviceMACAddress], " & _
               "[DeviceUserName], " & _
               "[DevicePassword], " & _
               "[DeviceLocation], " & _
               "[DeviceIsIn], " & _
               "[DeviceCreated], " & _
               "[DeviceIsActive], " & _
               "[DeviceIsNew], " & _
               "[DevicePEPortEntry], " & _
               "[DevicePEPortExit] " & _
               "FROM [hDevice]"
            ' Each name is checked for '@' before it is used both as a placeholder and, trimmed,
            ' as a column name.
            For Each scParam As SqlParameter In aspParams
                If Not scParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                End If
                ' Example: "@DeviceMACAddress" with a string value still gives "[DeviceMACAddress]
                ' = @DeviceMACAddress", because this variant never uses LIKE.
                lstWheres.Add("[" & _
                              scParam.ParameterName.Trim(New Char() {"@"c}) & _
                              "]" & _
                              " = " & _
                              scParam.ParameterName)
            Next
            If lstWheres.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWheres.ToArray, " AND ")
            End If
            ' Create Connection
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                ' Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    ' Create DataAdapter
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetRecord = New clsDshDevice()
                        ' DataAdapter-Fill
                        sdaDataAdapter.Fill(GetRecord, "hDevice")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetRecord: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function
#End Region
#Region "Procedure: GetRecordLike ( param ... )"
    ''' <summary>
    ''' Is the LIKE counterpart of GetRecord(params): String values are matched with LIKE, all
    ''' others with '='. Several rows can come back when a pattern matches more than one.
    ''' </summary>
    Friend Shared Function GetRecordLike( _
      ByVal ParamArray aspParams() As SqlParameter _
     ) As clsDshDevice
        Try
            ' Build Sql statement
            Dim strSQL As String
            Dim lstWheres As New List(Of String)
            strSQL _
             = "SELECT " & _
               "[DeviceID], " & _
               "[DeviceName], " & _
               "[DeviceIPAddress], " & _
               "[DeviceCode], " & _
               "[DeviceMACAddress], " & _
               "[DeviceUserName], " & _
               "[DevicePassword], " & _
               "[DeviceLocation], " & _
               "[DeviceIsIn], " & _
               "[DeviceCreated], " & _
               "[DeviceIsActive], " & _
               "[DeviceIsNew], " & _
               "[DevicePEPortEntry], " & _
               "[DevicePEPortExit] " & _
               "FROM [hDevice]"
            For Each scParam As SqlParameter In aspParams
                If Not scParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                End If
                ' A String value gives a LIKE condition, anything else an equality condition, as
                ' in GetDataSetLike.
                If TypeOf scParam.Value Is String Then
                    lstWheres.Add("[" & _
                                  scParam.ParameterName.Trim(New Char() {"@"c}) & _
                                  "]" & _
                                  " LIKE " & _
                                  scParam.ParameterName)
                Else
                    lstWheres.Add("[" & _
                                  scParam.ParameterName.Trim(New Char() {"@"c}) & _
                                  "]" & _
                                  " = " & _
                                  scParam.ParameterName)
                End If
            Next
            If lstWheres.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWheres.ToArray, " AND ")
            End If
            ' Create Connection
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                ' Create Command
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    ' Create DataAdapter
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetRecordLike = New clsDshDevice()
                        ' DataAdapter-Fill
                        sdaDataAdapter.Fill(GetRecordLike, "hDevice")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetRecord: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
    End Function
#End Region
#Region "Procedure: GetDataRow ( scConnection )"
    ''' <summary>
    ''' Works on the caller's connection and never opens or closes it itself. Fill opens a closed
    ''' connection and closes it again afterwards, and leaves an open one open. The statement has no
    ''' WHERE or ORDER BY, so the row returned is whichever one the server sends first.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrhDevice
        ' Starts as Nothing so that an empty table, or no rows at all, makes the method return
        ' Nothing.
        Dim drhDevice As clsDrhDevice = Nothing
        Try
            ' Build Sql statement
            Dim strSQL As String
            strSQL _
             = "SELECT " & _
               "[DeviceID], " & _
               "[DeviceName], " & _
               "[DeviceIPAddress], " & _
               "[DeviceCode], " & _
               "[DeviceMACAddress], " & _
               "[DeviceUserName], " & _
               "[DevicePassword], " & _
               "[DeviceLocation], " & _
               "[DeviceIsIn], " & _
               "[DeviceCreated], " & _
               "[DeviceIsActive], " & _
               "[DeviceIsNew], " & _
               "[DevicePEPortEntry], " & _
               "[DevicePEPortExit] " & _
               "FROM [hDevice]"
            ' Create Command
            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' Create DataAdapter
                Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                    ' Create DataTable
                    Using dthDevice As New clsDthDevice()
                        ' DataAdapter-Fill
                        sdaDataAdapter.Fill(dthDevice)
                        ' Check for data
                        If dthDevice.Rows.Count > 0 Then
                            ' Only the first row is kept; the rest are dropped with the table. The
                            ' row still belongs to dthDevice after its Using block disposes it.
                            drhDevice = dthDevice.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbhDevice.GetDataRow: Error retrieving data from table ""hDevice"": " & ex.Message, ex)
        End Try
        ' The return sits after the Try, so both the found row and the Nothing case reach the
        ' caller; any failure has already been thrown as an ApplicationException.
        Return drhDevice
    End Function
#End Region
#Region "Procedure: CheckOrderBy"
    ''' <summary>
    ''' Checks a caller-supplied ORDER BY text before it is concatenated into a statement. A sort
    ''' clause cannot be sent as a SqlParameter, so this check is the only gate on that text.
    ''' </summary>
    Private Shared Sub CheckOrderBy(ByVal strOrderBy As String)
        ' A null or empty value returns here without being checked.
        If String.IsNullOrEmpty(strOrderBy) Then Return
        ' Only hDevice column names, each with an optional ASC or DESC, may appear, because the
        ' text is put into the SQL as written. "[DeviceName] ASC, [DeviceCreated] DESC" passes;
        ' "DeviceName;" or "LEN(DeviceName)" is rejected.
        CheckOrderByClause(strOrderBy)
    End Sub
#End Region
End Class
#End Region
