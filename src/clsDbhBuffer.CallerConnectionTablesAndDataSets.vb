' Reads rows of the hBuffer table through a SqlConnection the caller provides and returns them as
' a single clsDrhBuffer row, a clsDthBuffer table or a clsDshBuffer set. Every method selects the
' same eleven columns. The variants differ in how they filter: not at all, by BufferID, by
' equality on caller parameters, or by LIKE on string-valued parameters. The Sort variants also
' pass their sort text through CheckOrderBy and append it as ORDER BY. Caller parameters name
' their own columns, because the parameter name without its '@' becomes the column in the WHERE
' clause. Each method lets ThreadAbortException pass unchanged and wraps any other failure in an
' ApplicationException that keeps the original as InnerException.
Imports System.Text.RegularExpressions

Partial Friend NotInheritable Class clsDbhBuffer

#Region "Public Data Retrieval / Filling Methods"

    ''' <summary>
    ''' Returns the hBuffer row whose BufferID equals guidBufferID, or Nothing when no row matches.
    ''' Only Rows(0) is read, so if several rows came back, only the first would be returned.
    ''' </summary>
    Friend Shared Overloads Function GetDataRow( _
                    ByVal scConnection As SqlClient.SqlConnection, _
                    ByVal guidBufferID As Guid) _
                    As clsDrhBuffer

        ' Starts as Nothing so that an empty result falls through to the Return unchanged.
        Dim drhData As clsDrhBuffer = Nothing

        Try

            Const strSQL As String = _
                    "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer] WHERE [BufferID] = @BufferID"

            ' The connection is used as given. DataAdapter.Fill opens a closed connection for the
            ' duration of the fill and closes it again, and it leaves an already open connection
            ' open.
            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                ' The Guid is bound as a parameter, so its value never becomes part of the SQL
                ' text.
                cmdSelect.Parameters.AddWithValue("@BufferID", guidBufferID)
                Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                    Using dthData As New clsDthBuffer
                        daAdapter.Fill(dthData)
                        If dthData.Rows.Count > 0 Then
                            ' The cast succeeds only if clsDthBuffer produces clsDrhBuffer rows;
                            ' an InvalidCastException would be wrapped by the general catch below.
                            drhData = CType(dthData.Rows(0), clsDrhBuffer)
                        End If
                    End Using
                End Using
            End Using

        Catch Ex As Threading.ThreadAbortException
            ' Rethrown as is so a thread abort is not reported as a data error; the general catch
            ' below would otherwise wrap it.
            Throw

        Catch Ex As Exception
            ' Every other failure, including SQL and connection errors, becomes an
            ' ApplicationException. Its message is prefixed with the method and table name, and
            ' its InnerException keeps the original error and stack.
            Throw New ApplicationException( _
                  "clsDbhBuffer.GetDataRow: Error retrieving data from table ""hBuffer"": " & _
                  Ex.Message, Ex)

        End Try

        Return drhData

    End Function


    ''' <summary>
    ''' Loads every row of hBuffer into a new clsDthBuffer, unfiltered and in whatever order the
    ''' server returns them.
    ''' </summary>
    Friend Shared Overloads Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As clsDthBuffer

        ' Left unassigned here; every path that does not assign it throws, so the Return below
        ' only ever sees a filled table.
        Dim dthData As clsDthBuffer

        Try

            Const strSQL As String = _
                    "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                    ' Created inside the Using blocks but not in its own Using, because the table
                    ' is the return value and must outlive the command and adapter.
                    dthData = New clsDthBuffer
                    daAdapter.Fill(dthData)
                End Using
            End Using

        Catch Ex As Threading.ThreadAbortException
            Throw

        Catch Ex As Exception
            Throw New ApplicationException( _
                  "clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & _
                  Ex.Message, Ex)

        End Try

        Return dthData

    End Function

    ''' <summary>
    ''' Like the unfiltered GetDataTable, but the rows come back sorted by strOrderBy, which the
    ''' caller supplies as raw ORDER BY text such as "[BufferCreated] DESC".
    ''' </summary>
    Friend Shared Overloads Function GetDataTableSort(ByVal strOrderBy As String, _
                   ByVal scConnection As SqlClient.SqlConnection) As clsDthBuffer

        Dim dthData As clsDthBuffer

        Try

            ' strOrderBy is pasted verbatim into the SQL rather than bound as a parameter, so it
            ' goes through CheckOrderBy before the statement is built. Anything CheckOrderBy
            ' throws is wrapped by the catch below like any other error.
            CheckOrderBy(strOrderBy)

            Dim strSQL As String = _
                    "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer] ORDER BY " & strOrderBy

            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                    dthData = New clsDthBuffer
                    daAdapter.Fill(dthData)
                End Using
            End Using

        Catch Ex As Threading.ThreadAbortException
            Throw

        Catch Ex As Exception
            Throw New ApplicationException( _
                  "clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & _
                  Ex.Message, Ex)

        End Try

        Return dthData

    End Function

    Friend Shared Overloads Function GetDataTable( _
                    ByVal scConnection As SqlClient.SqlConnection, _
                    ByVal ParamArray aspParams() _
                                            As SqlClient.SqlParameter) _
                    As clsDthBuffer

        Dim dthData As clsDthBuffer

        Try

            ' Collects one condition per parameter. They are joined only after the loop, so an
            ' empty list can skip the WHERE keyword entirely.
            Dim lstWhere As New List(Of String)
            Dim strSQL As String = _
                    "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

            For Each cprCurrent As SqlClient.SqlParameter In aspParams

                ' The name serves as both column name and placeholder, so it must carry the '@'
                ' that SQL Server expects. This exception is raised inside the Try, so it reaches
                ' the caller wrapped in the method's own ApplicationException.
                If cprCurrent.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException( _
                        "Parameter name missing leading '@'. Parameter: " & cprCurrent.ParameterName)
                End If

                ' Trim strips '@' from both ends, so '@BufferRFID' gives the column [BufferRFID].
                ' The value itself stays in the parameter and is never written into the SQL text.
                lstWhere.Add("[" & _
                          cprCurrent.ParameterName.Trim(New Char() {"@"c}) & _
                          "] = " & cprCurrent.ParameterName)

            Next

            If lstWhere.Count > 0 Then
                ' Two parameters @BufferBatch and @BufferDirection produce " WHERE [BufferBatch] =
                ' @BufferBatch AND [BufferDirection] = @BufferDirection".
                strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                ' The caller's own SqlParameter objects are attached, so their names match the
                ' placeholders generated above one for one.
                cmdSelect.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                    dthData = New clsDthBuffer
                    ' Fill loads into the freshly created table, so the result holds exactly the
                    ' rows of this query.
                    daAdapter.Fill(dthData)
                End Using
            End Using

        Catch Ex As Threading.ThreadAbortException
            Throw

        Catch Ex As Exception
            Throw New ApplicationException( _
                  "clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & _
                  Ex.Message, Ex)

        End Try

        Return dthData

    End Function

    ''' <summary>
    ''' Combines the parameter filter of GetDataTable with the ORDER BY handling of
    ''' GetDataTableSort.
    ''' </summary>
    Friend Shared Overloads Function GetDataTableSort(ByVal strOrderBy As String, _
                    ByVal scConnection As SqlClient.SqlConnection, _
                    ByVal ParamArray aspParams() _
                                            As SqlClient.SqlParameter) _
                    As clsDthBuffer

        Dim dthData As clsDthBuffer

        Try

            Dim lstWhere As New List(Of String)
            Dim strSQL As String = _
                    "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

            For Each cprCurrent As SqlClient.SqlParameter In aspParams

                If cprCurrent.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException( _
                        "Parameter name missing leading '@'. Parameter: " & cprCurrent.ParameterName)
                End If

                lstWhere.Add("[" & _
                          cprCurrent.ParameterName.Trim(New Char() {"@"c}) & _
                          "] = " & cprCurrent.ParameterName)

            Next

            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            ' Appended after the WHERE clause because SQL requires ORDER BY to follow it. The
            ' check still runs before the command is created, so a rejected sort string means no
            ' query is sent.
            CheckOrderBy(strOrderBy)
            strSQL &= " ORDER BY " & strOrderBy

            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                cmdSelect.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                    dthData = New clsDthBuffer
                    daAdapter.Fill(dthData)
                End Using
            End Using

        Catch Ex As Threading.ThreadAbortException
            Throw

        Catch Ex As Exception
            Throw New ApplicationException( _
                  "clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & _
                  Ex.Message, Ex)

        End Try

        Return dthData

    End Function

    Friend Shared Overloads Function GetDataTableLike( _
                    ByVal scConnection As SqlClient.SqlConnection, _
                    ByVal ParamArray aspParams() _
                                            As SqlClient.SqlParameter) _
                    As clsDthBuffer

        Dim dthData As clsDthBuffer

        Try

            Dim lstWhere As New List(Of String)
            Dim strSQL As String = _
                    "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

            For Each cprCurrent As SqlClient.SqlParameter In aspParams

                If cprCurrent.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException( _
                        "Parameter name missing leading '@'. Parameter: " & cprCurrent.ParameterName)
                End If

                ' The choice is made on the runtime type of Value. A String gives LIKE; anything
                ' else, such as a Guid, Boolean, date, number or DBNull, gives plain equality. A
                ' string without wildcards therefore acts like an equality test, apart from LIKE's
                ' own pattern characters.
                If TypeOf cprCurrent.Value Is String Then
                    lstWhere.Add("[" & _
                              cprCurrent.ParameterName.Trim(New Char() {"@"c}) & _
                              "] LIKE " & cprCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & _
                              cprCurrent.ParameterName.Trim(New Char() {"@"c}) & _
                              "] = " & cprCurrent.ParameterName)
                End If

            Next

            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                cmdSelect.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                    dthData = New clsDthBuffer
                    daAdapter.Fill(dthData)
                End Using
            End Using

        Catch Ex As Threading.ThreadAbortException
            Throw

        Catch Ex As Exception
            Throw New ApplicationException( _
                  "clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & _
                  Ex.Message, Ex)

        End Try

        Return dthData

    End Function

    ''' <summary>
    ''' LIKE filtering as in GetDataTableLike, followed by the ORDER BY handling of
    ''' GetDataTableSort.
    ''' </summary>
    Friend Shared Overloads Function GetDataTableLikeSort(ByVal strOrderBy As String, _
                    ByVal scConnection As SqlClient.SqlConnection, _
                    ByVal ParamArray aspParams() _
                                            As SqlClient.SqlParameter) _
                    As clsDthBuffer

        Dim dthData As clsDthBuffer

        Try

            Dim lstWhere As New List(Of String)
            Dim strSQL As String = _
                    "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

            For Each cprCurrent As SqlClient.SqlParameter In aspParams

                If cprCurrent.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException( _
                        "Parameter name missing leading '@'. Parameter: " & cprCurrent.ParameterName)
                End If

                ' Same String-versus-other split as GetDataTableLike; a String value that holds
                ' '_' or '%' is treated as a pattern, not literally.
                If TypeOf cprCurrent.Value Is String Then
                    lstWhere.Add("[" & _
                              cprCurrent.ParameterName.Trim(New Char() {"@"c}) & _
                              "] LIKE " & cprCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & _
                              cprCurrent.ParameterName.Trim(New Char() {"@"c}) & _
                              "] = " & cprCurrent.ParameterName)
                End If

            Next

            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            ' Validation and append both come after the WHERE clause is complete, keeping the
            ' clause order SELECT, WHERE, ORDER BY.
            CheckOrderBy(strOrderBy)
            strSQL &= " ORDER BY " & strOrderBy

            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                cmdSelect.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                    dthData = New clsDthBuffer
                    daAdapter.Fill(dthData)
                End Using
            End Using

        Catch Ex As Threading.ThreadAbortException
            Throw

        Catch Ex As Exception
            Throw New ApplicationException( _
                  "clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & _
                  Ex.Message, Ex)

        End Try

        Return dthData

    End Function

    ''' <summary>
    ''' Returns the rows whose BufferID equals guidBufferID as a table. Unlike GetDataRow, the
    ''' result is an empty table rather than Nothing when nothing matches.
    ''' </summary>
    Friend Shared Overloads Function GetDataTable( _
                    ByVal scConnection As SqlClient.SqlConnection, _
                    ByVal guidBufferID As Guid) _
                    As clsDthBuffer

        Dim dthData As clsDthBuffer

        Try

            Const strSQL As String = _
                    "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer] WHERE [BufferID] = @BufferID"

            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                ' Bound the same way as in GetDataRow, so the placeholder name @BufferID must
                ' match the constant SQL text exactly.
                cmdSelect.Parameters.AddWithValue("@BufferID", guidBufferID)
                Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                    dthData = New clsDthBuffer
                    daAdapter.Fill(dthData)
                End Using
            End Using

        Catch Ex As Threading.ThreadAbortException
            Throw

        Catch Ex As Exception
            Throw New ApplicationException( _
                  "clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & _
                  Ex.Message, Ex)

        End Try

        Return dthData

    End Function

    ''' <summary>
    ''' The BufferID filter of the overload above plus a caller sort order; the WHERE part is fixed
    ''' text, and only the ORDER BY part comes from the caller.
    ''' </summary>
    Friend Shared Overloads Function GetDataTableSort(ByVal strOrderBy As String, _
                    ByVal scConnection As SqlClient.SqlConnection, _
                    ByVal guidBufferID As Guid) _
                    As clsDthBuffer

        Dim dthData As clsDthBuffer

        Try

            CheckOrderBy(strOrderBy)

            ' Built at run time rather than as a Const because strOrderBy is only known per call.
            Dim strSQL As String = _
                    "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer] WHERE [BufferID] = @BufferID ORDER BY " & strOrderBy

            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                cmdSelect.Parameters.AddWithValue("@BufferID", guidBufferID)
                Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                    dthData = New clsDthBuffer
                    daAdapter.Fill(dthData)
                End Using
            End Using

        Catch Ex As Threading.ThreadAbortException
            Throw

        Catch Ex As Exception
            Throw New ApplicationException( _
                  "clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & _
                  Ex.Message, Ex)

        End Try

        Return dthData

    End Function

    ''' <summary>
    ''' Same query as the unfiltered GetDataTable, but the rows land in a clsDshBuffer set instead
    ''' of a standalone table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDshBuffer

        Dim dshData As clsDshBuffer

        Try

            Const strSQL As String = _
                    "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                    dshData = New clsDshBuffer
                    ' Fill with a source table name puts the rows into the set's table called
                    ' "hBuffer", creating a table of that name if the set has none. Without the
                    ' name, the adapter would use its default table name instead.
                    daAdapter.Fill(dshData, "hBuffer")
                End Using
            End Using

        Catch Ex As Threading.ThreadAbortException
            Throw

        Catch Ex As Exception
            Throw New ApplicationException( _
                  "clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & _
                  Ex.Message, Ex)

        End Try

        Return dshData

    End Function

    ''' <summary>
    ''' DataSet counterpart of the unfiltered GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                   ByVal scConnection As SqlClient.SqlConnection) As clsDshBuffer

        Dim dshData As clsDshBuffer

        Try

            ' Checked before the SQL string exists, so raw sort text reaches the server only after
            ' CheckOrderBy has returned.
            CheckOrderBy(strOrderBy)

            Dim strSQL As String = _
                    "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer] ORDER BY " & strOrderBy

            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                    dshData = New clsDshBuffer
                    daAdapter.Fill(dshData, "hBuffer")
                End Using
            End Using

        Catch Ex As Threading.ThreadAbortException
            Throw

        Catch Ex As Exception
            Throw New ApplicationException( _
                  "clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & _
                  Ex.Message, Ex)

        End Try

        Return dshData

    End Function

    ''' <summary>
    ''' DataSet counterpart of the equality-filtered GetDataTable, with the same rule that each
    ''' parameter name minus '@' names a column.
    ''' </summary>
    Friend Shared Function GetDataSet( _
                    ByVal scConnection As SqlClient.SqlConnection, _
                    ByVal ParamArray aspParams() _
                                            As SqlClient.SqlParameter) _
                    As clsDshBuffer

        Dim dshData As clsDshBuffer

        Try

            Dim lstWhere As New List(Of String)
            Dim strSQL As String = _
                    "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

            For Each cprCurrent As SqlClient.SqlParameter In aspParams

                ' Parameter names without '@' are refused here before any SQL is assembled.
                If cprCurrent.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException( _
                        "Parameter name missing leading '@'. Parameter: " & cprCurrent.ParameterName)
                End If

                ' One equality condition per parameter. Supplying the same name twice produces the
                ' same condition twice, and the command then carries two parameters with one name.
                lstWhere.Add("[" & _
                          cprCurrent.ParameterName.Trim(New Char() {"@"c}) & _
                          "] = " & cprCurrent.ParameterName)

            Next

            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                cmdSelect.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                    dshData = New clsDshBuffer
                    ' Rows go into the set's "hBuffer" table, as in the other DataSet methods.
                    daAdapter.Fill(dshData, "hBuffer")
                End Using
            End Using

        Catch Ex As Threading.ThreadAbortException
            Throw

        Catch Ex As Exception
            Throw New ApplicationException( _
                  "clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & _
                  Ex.Message, Ex)

        End Try

        Return dshData

    End Function

    ''' <summary>
    ''' DataSet counterpart of the equality-filtered GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                    ByVal scConnection As SqlClient.SqlConnection, _
                    ByVal ParamArray aspParams() _
                                            As SqlClient.SqlParameter) _
                    As clsDshBuffer

        Dim dshData As clsDshBuffer

        Try

            Dim lstWhere As New List(Of String)
            Dim strSQL As String = _
                    "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

            For Each cprCurrent As SqlClient.SqlParameter In aspParams

                If cprCurrent.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException( _
                        "Parameter name missing leading '@'. Parameter: " & cprCurrent.ParameterName)
                End If

                lstWhere.Add("[" & _
                          cprCurrent.ParameterName.Trim(New Char() {"@"c}) & _
                          "] = " & cprCurrent.ParameterName)

            Next

            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            ' Sort text is appended last so the WHERE clause built above stays ahead of it.
            CheckOrderBy(strOrderBy)
            strSQL &= " ORDER BY " & strOrderBy

            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                cmdSelect.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                    dshData = New clsDshBuffer
                    daAdapter.Fill(dshData, "hBuffer")
                End Using
            End Using

        Catch Ex As Threading.ThreadAbortException
            Throw

        Catch Ex As Exception
            Throw New ApplicationException( _
                  "clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & _
                  Ex.Message, Ex)

        End Try

        Return dshData

    End Function

    ''' <summary>
    ''' DataSet counterpart of GetDataTableLike: LIKE for String values, equality for all others.
    ''' </summary>
    Friend Shared Function GetDataSetLike( _
                    ByVal scConnection As SqlClient.SqlConnection, _
                    ByVal ParamArray aspParams() _
                                            As SqlClient.SqlParameter) _
                    As clsDshBuffer

        Dim dshData As clsDshBuffer

        Try

            Dim lstWhere As New List(Of String)
            Dim strSQL As String = _
                    "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

            For Each cprCurrent As SqlClient.SqlParameter In aspParams

                If cprCurrent.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException( _
                        "Parameter name missing leading '@'. Parameter: " & cprCurrent.ParameterName)
                End If

                ' Because the decision rests on Value's type, a parameter created with a string
                ' value gets LIKE whatever SqlDbType it was given.
                If TypeOf cprCurrent.Value Is String Then
                    lstWhere.Add("[" & _
                              cprCurrent.ParameterName.Trim(New Char() {"@"c}) & _
                              "] LIKE " & cprCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & _
                              cprCurrent.ParameterName.Trim(New Char() {"@"c}) & _
                              "] = " & cprCurrent.ParameterName)
                End If

            Next

            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                cmdSelect.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                    dshData = New clsDshBuffer
                    daAdapter.Fill(dshData, "hBuffer")
                End Using
            End Using

        Catch Ex As Threading.ThreadAbortException
            Throw

        Catch Ex As Exception
            Throw New ApplicationException( _
                  "clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & _
                  Ex.Message, Ex)

        End Try

        Return dshData

    End Function

    ''' <summary>
    ''' DataSet counterpart of GetDataTableLikeSort.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
                    ByVal scConnection As SqlClient.SqlConnection, _
                    ByVal ParamArray aspParams() _
                                            As SqlClient.SqlParameter) _
                    As clsDshBuffer

        Dim dshData As clsDshBuffer

        Try

            Dim lstWhere As New List(Of String)
            Dim strSQL As String = _
                    "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer]"

            For Each cprCurrent As SqlClient.SqlParameter In aspParams

                If cprCurrent.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException( _
                        "Parameter name missing leading '@'. Parameter: " & cprCurrent.ParameterName)
                End If

                ' String values become LIKE conditions and all others equality, exactly as in
                ' GetDataSetLike.
                If TypeOf cprCurrent.Value Is String Then
                    lstWhere.Add("[" & _
                              cprCurrent.ParameterName.Trim(New Char() {"@"c}) & _
                              "] LIKE " & cprCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & _
                              cprCurrent.ParameterName.Trim(New Char() {"@"c}) & _
                              "] = " & cprCurrent.ParameterName)
                End If

            Next

            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            ' CheckOrderBy runs after the filter is assembled but before any command exists, so a
            ' rejected sort string sends nothing to the server.
            CheckOrderBy(strOrderBy)
            strSQL &= " ORDER BY " & strOrderBy

            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                cmdSelect.Parameters.AddRange(aspParams)
                Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                    dshData = New clsDshBuffer
                    daAdapter.Fill(dshData, "hBuffer")
                End Using
            End Using

        Catch Ex As Threading.ThreadAbortException
            Throw

        Catch Ex As Exception
            Throw New ApplicationException( _
                  "clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & _
                  Ex.Message, Ex)

        End Try

        Return dshData

    End Function

    ''' <summary>
    ''' Fetches the rows with the given BufferID into a clsDshBuffer. With no match, the returned
    ''' set holds no hBuffer rows rather than being Nothing.
    ''' </summary>
    Friend Shared Function GetDataSet( _
                    ByVal scConnection As SqlClient.SqlConnection, _
                    ByVal guidBufferID As Guid) _
                    As clsDshBuffer

        Dim dshData As clsDshBuffer

        Try

            Const strSQL As String = _
                    "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] FROM [hBuffer] WHERE [BufferID] = @BufferID"

            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                cmdSelect.Parameters.AddWithValue("@BufferID", guidBufferID)
                Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                    dshData = New clsDshBuffer
                    ' Same named-table fill as the other DataSet methods, so callers read the
                    ' result from the set's "hBuffer" table.
                    daAdapter.Fill(dshData, "hBuffer")
                End Using
            End Using

        Catch Ex As Threading.ThreadAbortException
            Throw

        Catch Ex As Exception
            Throw New ApplicationException( _
                  "clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & _
                  Ex.Message, Ex)

        End Try

        Return dshData

    End Function

#End Region

End Class
