' Reads rows of the [hDevice] table through SqlClient and returns them as one typed row, a typed
' table or a typed data set. Every query selects the same fourteen columns. Optional filters come
' from SqlParameter names, which become column names in a WHERE clause joined with AND; the Like
' variants use LIKE for string values and = for everything else. Sort variants append an ORDER BY
' list that CheckOrderByClause first checks against the column list and rewrites in bracketed
' form. Each method builds its own command and adapter on the caller's connection, and any failure
' other than a thread abort reaches the caller as an ApplicationException naming the method and
' table.
Option Explicit On 

Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Runtime.InteropServices

Partial Friend NotInheritable Class clsDbhDevice

#Region "GET DATA"

    #Region "DATA ROW"

      ''' <summary>
      ''' Returns the first row matching every parameter, or Nothing when no row matches. There is
      ''' no ORDER BY, so when several rows match, which one comes first is up to the server. An
      ''' empty parameter list adds no WHERE clause, so the result is simply the first row of the
      ''' whole table.
      ''' </summary>
      Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDrhDevice
         Dim drdDataRow As clsDrhDevice = Nothing

         Try
            Dim strSQL As String
            Dim dcpParam As SqlParameter
            Dim lstWhere As New List(Of String)

            ' The same column list is repeated in every query and in CheckOrderByClause. Fill
            ' matches result columns to the typed table's columns by name, so renaming or adding a
            ' column means changing each copy.
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

            For Each dcpParam In aspParams
               ' The ApplicationException thrown here is still inside the Try, so the general
               ' Catch below wraps it again and the caller sees it behind the method's own message
               ' prefix.
               If Not dcpParam.ParameterName.StartsWith("@") Then
                  Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & dcpParam.ParameterName)
               Else
                  ' The column name is taken from the parameter name itself, so "@DeviceName"
                  ' yields "[DeviceName] = @DeviceName". Trim strips '@' from both ends of the
                  ' name. A name that is not a column of [hDevice] is only rejected by SQL Server
                  ' when the query runs.
                  lstWhere.Add("[" & dcpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & dcpParam.ParameterName)
               End If
            Next

            If lstWhere.Count > 0 Then
               ' Two parameters, @DeviceIsActive and @DeviceLocation, give " WHERE
               ' [DeviceIsActive] = @DeviceIsActive AND [DeviceLocation] = @DeviceLocation". With
               ' no parameters the list stays empty and no WHERE is appended.
               strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
               ' The same parameter objects are bound by the names already written into the SQL
               ' text. ADO.NET lets a SqlParameter belong to only one parameter collection at a
               ' time, which matters if callers reuse parameter objects across calls.
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                  Using dthDevice As New clsDthDevice()
                     ' Fill opens the connection if it is closed and closes it again afterwards. A
                     ' connection that is already open is left open.
                     sdaAdapter.Fill(dthDevice)

                     If dthDevice.Rows.Count > 0 Then
                        ' Rows(0) is a DataRow, and assigning it to clsDrhDevice relies on a
                        ' run-time cast. The row is taken before the Using block disposes the
                        ' table.
                        drdDataRow = dthDevice.Rows(0)
                     End If
                  End Using
               End Using
            End Using
         Catch exError As System.Threading.ThreadAbortException
            Throw
         Catch exError As System.Exception
            ' The original exception is kept as InnerException, so SQL error details survive the
            ' wrapping.
            Throw New System.ApplicationException("clsDbhDevice.GetDataRow: Error retrieving data from table ""hDevice"": " & exError.Message, exError)
         End Try

         Return drdDataRow
      End Function

         ''' <summary>
         ''' Works like GetDataRow, except that parameters whose Value is a String are compared with
         ''' LIKE. The caller supplies any wildcards in the value itself.
         ''' </summary>
         Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDrhDevice
            Dim drdDataRow As clsDrhDevice = Nothing

            Try
               Dim strSQL As String
               Dim dcpParam As SqlParameter
               Dim lstWhere As New List(Of String)

               strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

               For Each dcpParam In aspParams
                  If Not dcpParam.ParameterName.StartsWith("@") Then
                     Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & dcpParam.ParameterName)
                  Else
                     ' A value of "Gate%" matches "Gate 1" and "Gate East", while a value with no
                     ' wildcard matches only that text. Values that are not strings, such as
                     ' Boolean, Guid or DateTime, fall through to an equality test.
                     If TypeOf (dcpParam.Value) Is String Then
                        lstWhere.Add("[" & dcpParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & dcpParam.ParameterName)
                     Else
                        lstWhere.Add("[" & dcpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & dcpParam.ParameterName)
                     End If
                  End If
               Next

               If lstWhere.Count > 0 Then
                  strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
               End If

               Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                  scmCommand.Parameters.AddRange(aspParams)

                  Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                     Using dthDevice As New clsDthDevice()
                        sdaAdapter.Fill(dthDevice)

                        If dthDevice.Rows.Count > 0 Then
                           drdDataRow = dthDevice.Rows(0)
                        End If
                     End Using
                  End Using
               End Using
            Catch exError As System.Threading.ThreadAbortException
               Throw
            Catch exError As System.Exception
               Throw New System.ApplicationException("clsDbhDevice.GetDataRow: Error retrieving data from table ""hDevice"": " & exError.Message, exError)
            End Try

            Return drdDataRow
         End Function

      ' Using primary key values (no @ParameterName)
      Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal guidDeviceID As System.Guid) As clsDrhDevice
         Dim drdDataRow As clsDrhDevice = Nothing

         Try
            Dim strSQL As String

            ' The parameter name here is fixed, so the caller passes only the Guid and never
            ' builds a SqlParameter.
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice] WHERE [DeviceID] = @DeviceID"

            Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
               ' AddWithValue infers the SQL type from the Guid. The value is matched as given,
               ' with no special handling for Guid.Empty.
               scmCommand.Parameters.AddWithValue("@DeviceID", guidDeviceID)

               Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                  Using dthDevice As New clsDthDevice()
                     sdaAdapter.Fill(dthDevice)

                     ' Nothing is returned when no row carries this DeviceID.
                     If dthDevice.Rows.Count > 0 Then
                        drdDataRow = dthDevice.Rows(0)
                     End If
                  End Using
               End Using
            End Using
         Catch exError As System.Threading.ThreadAbortException
            Throw
         Catch exError As System.Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataRow: Error retrieving data from table ""hDevice"": " & exError.Message, exError)
         End Try

         Return drdDataRow
      End Function

    #End Region

    #Region "DATA TABLE"

      ' Get all
      Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDthDevice
         ' Left unassigned when the query fails, but every failure path throws, so the Return line
         ' is only reached after Fill.
         Dim dthDataTable As clsDthDevice

         Try
            Dim strSQL As String

            ' With no WHERE clause, every row of [hDevice] is returned.
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

            Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
               Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                  ' The table is created outside any Using block because it is returned, so the
                  ' caller owns and disposes it.
                  dthDataTable = New clsDthDevice()
                  sdaAdapter.Fill(dthDataTable)
               End Using
            End Using
         Catch exError As System.Threading.ThreadAbortException
            Throw
         Catch exError As System.Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & exError.Message, exError)
         End Try

         Return dthDataTable
      End Function

         ''' <summary>
         ''' Same as the unfiltered GetDataTable, but sorted by the list returned from
         ''' CheckOrderByClause.
         ''' </summary>
         Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDthDevice
            Dim dthDataTable As clsDthDevice

            Try
               Dim strSQL As String

               ' An input of "devicename desc, [DeviceID]" ends the query with "ORDER BY
               ' [DeviceName] DESC, [DeviceID]". Input that fails the check throws before any
               ' command is created.
               strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice] ORDER BY " & CheckOrderByClause(strOrderBy)

               Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                  Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                     dthDataTable = New clsDthDevice()
                     sdaAdapter.Fill(dthDataTable)
                  End Using
               End Using
            Catch exError As System.Threading.ThreadAbortException
               Throw
            Catch exError As System.Exception
               Throw New System.ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & exError.Message, exError)
            End Try

            Return dthDataTable
         End Function

      ' Get all using search parameters
      Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDthDevice
         ' Returns every row matching all parameters joined with AND, or the whole table when no
         ' parameters are passed.
         Dim dthDataTable As clsDthDevice

         Try
            Dim strSQL As String
            Dim dcpParam As SqlParameter
            Dim lstWhere As New List(Of String)

            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

            For Each dcpParam In aspParams
               If Not dcpParam.ParameterName.StartsWith("@") Then
                  Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & dcpParam.ParameterName)
               Else
                  ' Each parameter becomes an equality test on the column named by that parameter.
                  lstWhere.Add("[" & dcpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & dcpParam.ParameterName)
               End If
            Next

            If lstWhere.Count > 0 Then
               strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                  dthDataTable = New clsDthDevice()
                  ' An empty result still returns an empty table, never Nothing.
                  sdaAdapter.Fill(dthDataTable)
               End Using
            End Using
         Catch exError As System.Threading.ThreadAbortException
            Throw
         Catch exError As System.Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & exError.Message, exError)
         End Try

         Return dthDataTable
      End Function

         ''' <summary>
         ''' Combines the equality filter with sorting. The WHERE text must be appended before ORDER
         ''' BY for the SQL to be valid, which is why the sort is added last.
         ''' </summary>
         Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDthDevice
            Dim dthDataTable As clsDthDevice

            Try
               Dim strSQL As String
               Dim dcpParam As SqlParameter
               Dim lstWhere As New List(Of String)

               strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

               For Each dcpParam In aspParams
                  If Not dcpParam.ParameterName.StartsWith("@") Then
                     Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & dcpParam.ParameterName)
                  Else
                     lstWhere.Add("[" & dcpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & dcpParam.ParameterName)
                  End If
               Next

               If lstWhere.Count > 0 Then
                  strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
               End If

               ' Only the checked, bracketed list reaches the query text. A strOrderBy of Nothing
               ' leaves a bare "ORDER BY", which SQL Server rejects, and that error comes back
               ' wrapped.
               strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)

               Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                  scmCommand.Parameters.AddRange(aspParams)

                  Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                     dthDataTable = New clsDthDevice()
                     sdaAdapter.Fill(dthDataTable)
                  End Using
               End Using
            Catch exError As System.Threading.ThreadAbortException
               Throw
            Catch exError As System.Exception
               Throw New System.ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & exError.Message, exError)
            End Try

            Return dthDataTable
         End Function

      ''' <summary>
      ''' Table form of GetDataRowLike: returns all rows matching the filter instead of only the
      ''' first.
      ''' </summary>
      Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDthDevice
         Dim dthDataTable As clsDthDevice

         Try
            Dim strSQL As String
            Dim dcpParam As SqlParameter
            Dim lstWhere As New List(Of String)

            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

            For Each dcpParam In aspParams
               If Not dcpParam.ParameterName.StartsWith("@") Then
                  Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & dcpParam.ParameterName)
               Else
                  ' String values become LIKE tests and all other values equality tests, so one
                  ' call can mix "DeviceName LIKE 'A%'" with "DeviceIsActive = 1".
                  If TypeOf (dcpParam.Value) Is String Then
                     lstWhere.Add("[" & dcpParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & dcpParam.ParameterName)
                  Else
                     lstWhere.Add("[" & dcpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & dcpParam.ParameterName)
                  End If
               End If
            Next

            If lstWhere.Count > 0 Then
               strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                  dthDataTable = New clsDthDevice()
                  sdaAdapter.Fill(dthDataTable)
               End Using
            End Using
         Catch exError As System.Threading.ThreadAbortException
            Throw
         Catch exError As System.Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & exError.Message, exError)
         End Try

         Return dthDataTable
      End Function

         ''' <summary>
         ''' LIKE filtering followed by sorting, with the parts built in the same order as
         ''' GetDataTableSort.
         ''' </summary>
         Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDthDevice
            Dim dthDataTable As clsDthDevice

            Try
               Dim strSQL As String
               Dim dcpParam As SqlParameter
               Dim lstWhere As New List(Of String)

               strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

               For Each dcpParam In aspParams
                  If Not dcpParam.ParameterName.StartsWith("@") Then
                     Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & dcpParam.ParameterName)
                  Else
                     If TypeOf (dcpParam.Value) Is String Then
                        lstWhere.Add("[" & dcpParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & dcpParam.ParameterName)
                     Else
                        lstWhere.Add("[" & dcpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & dcpParam.ParameterName)
                     End If
                  End If
               Next

               If lstWhere.Count > 0 Then
                  strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
               End If

               ' The sort is checked only after the parameter names, so a bad parameter name is
               ' reported first.
               strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)

               Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                  scmCommand.Parameters.AddRange(aspParams)

                  Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                     dthDataTable = New clsDthDevice()
                     sdaAdapter.Fill(dthDataTable)
                  End Using
               End Using
            Catch exError As System.Threading.ThreadAbortException
               Throw
            Catch exError As System.Exception
               Throw New System.ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & exError.Message, exError)
            End Try

            Return dthDataTable
         End Function

      ' Get all using primary key value (no @ParameterName)
      Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal guidDeviceID As System.Guid) As clsDthDevice
         ' Table form of the key lookup, so the result is empty rather than Nothing when the ID is
         ' not found.
         Dim dthDataTable As clsDthDevice

         Try
            Dim strSQL As String

            ' Only the fixed @DeviceID placeholder appears in the SQL text, so no caller text
            ' reaches the WHERE clause.
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice] WHERE [DeviceID] = @DeviceID"

            Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
               ' AddWithValue binds the Guid under the same fixed name used in the SQL text.
               scmCommand.Parameters.AddWithValue("@DeviceID", guidDeviceID)

               Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                  dthDataTable = New clsDthDevice()
                  sdaAdapter.Fill(dthDataTable)
               End Using
            End Using
         Catch exError As System.Threading.ThreadAbortException
            Throw
         Catch exError As System.Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & exError.Message, exError)
         End Try

         Return dthDataTable
      End Function

         ''' <summary>
         ''' Key lookup with a sort. The ORDER BY only changes the order when more than one row
         ''' shares the ID.
         ''' </summary>
         Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidDeviceID As System.Guid) As clsDthDevice
            Dim dthDataTable As clsDthDevice

            Try
               Dim strSQL As String

               ' The fixed WHERE clause comes before the checked ORDER BY list, the order that SQL
               ' requires.
               strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice] WHERE [DeviceID] = @DeviceID ORDER BY " & CheckOrderByClause(strOrderBy)

               Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                  scmCommand.Parameters.AddWithValue("@DeviceID", guidDeviceID)

                  Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                     dthDataTable = New clsDthDevice()
                     sdaAdapter.Fill(dthDataTable)
                  End Using
               End Using
            Catch exError As System.Threading.ThreadAbortException
               Throw
            Catch exError As System.Exception
               Throw New System.ApplicationException("clsDbhDevice.GetDataTable: Error retrieving data from table ""hDevice"": " & exError.Message, exError)
            End Try

            Return dthDataTable
         End Function

    #End Region

    #Region "DATA SET"

      ' Get all
      Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDshDevice
         ' The data set is created inside the Try and returned to the caller, who owns it.
         Dim dshDataSet As clsDshDevice

         Try
            Dim strSQL As String

            ' Without a WHERE clause, every row is loaded into the data set.
            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

            Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
               Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                  dshDataSet = New clsDshDevice()
                  ' The table name passed to Fill decides where rows go: if the data set already
                  ' has a table named "hDevice", rows are added to it, and otherwise the adapter
                  ' creates one.
                  sdaAdapter.Fill(dshDataSet, "hDevice")
               End Using
            End Using
         Catch exError As System.Threading.ThreadAbortException
            Throw
         Catch exError As System.Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & exError.Message, exError)
         End Try

         Return dshDataSet
      End Function

         ''' <summary>
         ''' Data set form of GetDataTableSort: sorted rows go into the "hDevice" table of a new
         ''' data set.
         ''' </summary>
         Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDshDevice
            Dim dshDataSet As clsDshDevice

            Try
               Dim strSQL As String

               strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice] ORDER BY " & CheckOrderByClause(strOrderBy)

               Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                  Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                     dshDataSet = New clsDshDevice()
                     ' The rows arrive in the sorted order, and the DataTable keeps that order.
                     sdaAdapter.Fill(dshDataSet, "hDevice")
                  End Using
               End Using
            Catch exError As System.Threading.ThreadAbortException
               Throw
            Catch exError As System.Exception
               Throw New System.ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & exError.Message, exError)
            End Try

            Return dshDataSet
         End Function

      ' Get all using search parameters
      Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDshDevice
         ' Data set form of the filtered GetDataTable, using equality tests joined with AND.
         Dim dshDataSet As clsDshDevice

         Try
            Dim strSQL As String
            Dim dcpParam As SqlParameter
            Dim lstWhere As New List(Of String)

            strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

            For Each dcpParam In aspParams
               If Not dcpParam.ParameterName.StartsWith("@") Then
                  Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & dcpParam.ParameterName)
               Else
                  ' As in the other filters, "@DeviceCode" turns into "[DeviceCode] =
                  ' @DeviceCode".
                  lstWhere.Add("[" & dcpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & dcpParam.ParameterName)
               End If
            Next

            If lstWhere.Count > 0 Then
               strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
               scmCommand.Parameters.AddRange(aspParams)

               Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                  dshDataSet = New clsDshDevice()
                  ' Matching rows go into the table named "hDevice", matching the other data set
                  ' methods.
                  sdaAdapter.Fill(dshDataSet, "hDevice")
               End Using
            End Using
         Catch exError As System.Threading.ThreadAbortException
            Throw
         Catch exError As System.Exception
            Throw New System.ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & exError.Message, exError)
         End Try

         Return dshDataSet
      End Function

         ''' <summary>
         ''' Filters with equality tests, then sorts with the checked ORDER BY list, returning the
         ''' result as a data set.
         ''' </summary>
         Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDshDevice
            Dim dshDataSet As clsDshDevice

            Try
               Dim strSQL As String
               Dim dcpParam As SqlParameter
               Dim lstWhere As New List(Of String)

               strSQL = "SELECT [DeviceID], [DeviceName], [DeviceIPAddress], [DeviceCode], [DeviceMACAddress], [DeviceUserName], [DevicePassword], [DeviceLocation], [DeviceIsIn], [DeviceCreated], [DeviceIsActive], [DeviceIsNew], [DevicePEPortEntry], [DevicePEPortExit] FROM [hDevice]"

               For Each dcpParam In aspParams
                  If Not dcpParam.ParameterName.StartsWith("@") Then
                     Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & dcpParam.ParameterName)
                  Else
                     lstWhere.Add("[" & dcpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & dcpParam.ParameterName)
                  End If
               Next

               If lstWhere.Count > 0 Then
                  strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
               End If

               ' Appended after any WHERE clause. An invalid list throws here, so no command is
               ' created.
               strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)

               Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                  scmCommand.Parameters.AddRange(aspParams)

                  Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                     dshDataSet = New clsDshDevice()
                     sdaAdapter.Fill(dshDataSet, "hDevice")
                  End Using
               End Using
            Catch exError As System.Threading.ThreadAbortException
               Throw
            Catch exError As System.Exception
               Throw New System.ApplicationException("clsDbhDevice.GetDataSet: Error retrieving data from table ""hDevice"": " & exError.Message, exError)
            End Try

            Return dshDataSet
         End Function

    #End Region

    ' Accepts only ORDER BY lists of [hDevice] columns, each with an optional ASC or DESC
    Private Shared Function CheckOrderByClause(ByVal strOrderBy As String) As String
       ' Nothing comes back unchanged. Callers then append it after "ORDER BY ", leaving the query
       ' to fail when it runs.
       If strOrderBy Is Nothing Then
          Return strOrderBy
       End If

       ' These names must match the SELECT column list. Only names from this array and the
       ' keywords ASC and DESC ever reach the returned text.
       Dim astrColumns As String() = {"DeviceID", "DeviceName", "DeviceIPAddress", "DeviceCode", "DeviceMACAddress", "DeviceUserName", "DevicePassword", "DeviceLocation", "DeviceIsIn", "DeviceCreated", "DeviceIsActive", "DeviceIsNew", "DevicePEPortEntry", "DevicePEPortExit"}
       Dim loItems As New List(Of String)

       ' Each comma-separated item is one sort key. An empty string or a trailing comma produces
       ' an empty item, which fails the length check below.
       For Each strItem As String In strOrderBy.Split(","c)
          ' Splitting on space, tab, CR and LF with empty entries removed means "DeviceName
          ' DESC" gives the two parts "DeviceName" and "DESC".
          Dim astrParts As String() = strItem.Trim().Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)

          ' An empty item has zero parts, and three or more parts such as "DeviceName DESC X" are
          ' also rejected.
          If astrParts.Length < 1 OrElse astrParts.Length > 2 Then
             Throw New System.ApplicationException("Invalid ORDER BY clause.")
          End If

          Dim strColumn As String = astrParts(0)
          ' A bracketed name such as "[DeviceID]" becomes "DeviceID". "[]" has length 2, so it is
          ' left as it is and then fails the lookup.
          If strColumn.Length > 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then
             strColumn = strColumn.Substring(1, strColumn.Length - 2)
          End If

          ' The match ignores case, and the spelling from the array is the one used, so "deviceid"
          ' comes out as "DeviceID".
          Dim strMatch As String = Array.Find(astrColumns, Function(s As String) String.Equals(s, strColumn, StringComparison.OrdinalIgnoreCase))
          If strMatch Is Nothing Then
             Throw New System.ApplicationException("Invalid ORDER BY clause.")
          End If

          ' When no direction is given, none is written and SQL Server sorts ascending.
          Dim strDirection As String = ""
          If astrParts.Length = 2 Then
             If String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) Then
                strDirection = " ASC"
             ElseIf String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase) Then
                strDirection = " DESC"
             Else
                Throw New System.ApplicationException("Invalid ORDER BY clause.")
             End If
          End If

          ' The item is rebuilt from the matched name instead of being copied from the input, so
          ' "devicename desc" becomes "[DeviceName] DESC".
          loItems.Add("[" & strMatch & "]" & strDirection)
       Next

       ' Items keep their input order, so "DeviceName, DeviceID DESC" returns "[DeviceName],
       ' [DeviceID] DESC".
       Return Join(loItems.ToArray(), ", ")
    End Function

#End Region

End Class
