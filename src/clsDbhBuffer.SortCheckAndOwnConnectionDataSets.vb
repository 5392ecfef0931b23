' Reads rows of the SQL Server table hBuffer into clsDthBuffer tables, clsDshBuffer data sets and
' single clsDrhBuffer rows, through overloads that differ mainly in how the WHERE and ORDER BY
' clauses are built. Every query selects the same eleven columns. Filters come either from one
' Guid matched against BufferID or from caller-supplied SqlParameters: each parameter name,
' without its @, becomes a column name, and the conditions are joined with AND, using = or, in the
' Like variants, LIKE for string values. Sort text passes through CheckOrderBy before it is
' appended. The table and data-set methods open and dispose their own connection from
' g_strConnectionString, while the GetDataRow methods run on a connection the caller supplies and
' keep only the first row.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbhBuffer

    ''' <summary>
    ''' Shared guard called by every Sort overload before its text is appended after ORDER BY. It
    ''' runs inside the caller's Try, so its ApplicationException reaches the caller wrapped in a
    ''' second ApplicationException that carries the caller's prefix and keeps this one as
    ''' InnerException.
    ''' </summary>
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' Each comma-separated term must be one column name, bare or in brackets and optionally
        ' after a table name and a dot, then an optional ASC or DESC, because this text goes into
        ' the SQL as is and cannot be sent as a parameter. For example "[BufferCreated] DESC,
        ' hBuffer.[BufferRFID]" passes, while a quote, semicolon, parenthesis or any further word
        ' throws.
        Dim strTerm As String = "\s*(?:(?:\[\w+\]|\w+)\.)?(?:\[\w+\]|\w+)(?:\s+(?:ASC|DESC))?\s*"
        ' The pattern is anchored at both ends, so the whole string must be terms and commas. An
        ' empty string fails because at least one term is required, while Nothing skips the test
        ' entirely. Because \w excludes spaces, a bracketed name with a space, such as [Buffer
        ' Created], is rejected. A three-part name like schema.table.column is also rejected,
        ' because only one dotted prefix is allowed. IgnoreCase lets asc and Desc through.
        If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^" & strTerm & "(?:," & strTerm & ")*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
        End If
        ' Nothing is returned unchanged. Only the form is checked, not whether the names
        ' are real columns; a wrong column name is reported by the server when the query runs.
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Returns the hBuffer rows whose BufferID equals guidBufferID, sorted by strOrderBy, as a
    ''' standalone clsDthBuffer table rather than a data set. The match uses =, so the result holds
    ''' zero or more rows, and an unmatched ID gives an empty table, not Nothing.
    ''' </summary>
    Friend Shared Overloads Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidBufferID As Guid) As clsDthBuffer

        Dim tblBuffer As clsDthBuffer
        Try
            ' ORDER BY follows the fixed WHERE. If strOrderBy is Nothing, CheckOrderBy returns
            ' Nothing and VB's & treats it as an empty string. The statement then ends in a bare
            ' ORDER BY, which the server rejects when Fill runs, and the Catch below wraps that
            ' error.
            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], " & _
                                   "[BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
                                   "FROM [hBuffer] " & _
                                   "WHERE [BufferID] = @BufferID " & _
                                   "ORDER BY " & CheckOrderBy(strOrderBy)

            '[BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                ' Because the connection is opened first, Fill finds it already open and leaves it
                ' open. The enclosing Using still closes and disposes it, even when Fill throws.
                scConnection.Open()
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

                    ' AddWithValue infers the SQL type from the Guid, so @BufferID is sent as a
                    ' uniqueidentifier value and is never spliced into the statement text.
                    scCommand.Parameters.AddWithValue("@BufferID", guidBufferID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' The table is created only after Open and the command have succeeded. On
                        ' any earlier failure the Catch throws, so tblBuffer is never returned
                        ' unassigned.
                        tblBuffer = New clsDthBuffer()
                        ' Fill(DataTable) loads straight into the given table, matching result
                        ' columns to the table's columns by name.
                        sdaAdapter.Fill(tblBuffer)
                    End Using
                End Using
                ' Dispose at End Using also closes the connection, which covers the paths where an
                ' exception skips this line.
                scConnection.Close()
            End Using


        Catch excpThreadAbort As System.Threading.ThreadAbortException
            ' Catching ThreadAbortException first and rethrowing it keeps an abort from being
            ' wrapped by the general clause below; the same pair of clauses closes every method
            ' here.
            Throw

        Catch excpError As Exception
            ' Every other error becomes an ApplicationException whose message names the table and
            ' adds the original message, including a malformed sort from CheckOrderBy. The
            ' original exception is kept as InnerException, with its type and stack.
            Throw New ApplicationException("clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & excpError.Message, excpError)

        End Try

        Return tblBuffer

    End Function


    ''' <summary>
    ''' Loads every row of hBuffer with no filter and no sort, so the row order is whatever the
    ''' server returns.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDshBuffer

        Dim dstBuffer As clsDshBuffer
        Try
            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], " & _
                                                  "[BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
                                                  "FROM [hBuffer]"

            '[BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open()
                ' No parameters are added, because the statement has no placeholders.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstBuffer = New clsDshBuffer()
                        ' Passing the source name hBuffer makes the adapter put the rows in the
                        ' DataSet table called hBuffer, creating it if it is absent, instead of in
                        ' a default table named Table. Every data-set method here uses the same
                        ' name, so callers find the rows the same way whichever overload filled
                        ' them.
                        sdaAdapter.Fill(dstBuffer, "hBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using


        Catch excpThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch excpError As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & excpError.Message, excpError)

        End Try

        Return dstBuffer

    End Function

    ''' <summary>
    ''' Same as the parameterless GetDataSet plus a checked ORDER BY. strSQL is built before the
    ''' connection is created, so an invalid sort throws before any connection is opened.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDshBuffer

        Dim dstBuffer As clsDshBuffer
        Try
            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], " & _
                                   "[BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
                                   "FROM [hBuffer] " & _
                                   "ORDER BY " & CheckOrderBy(strOrderBy)

            '[BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstBuffer = New clsDshBuffer()
                        sdaAdapter.Fill(dstBuffer, "hBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using

        Catch excpThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excpError As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & excpError.Message, excpError)

        End Try

        Return dstBuffer

    End Function

    Friend Shared Function GetDataSet(ByVal ParamArray aspParams As SqlParameter()) As clsDshBuffer

        Dim dstBuffer As clsDshBuffer
        Try
            Dim Param As SqlParameter
            Dim lstFields As New List(Of String)
            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], " & _
                                                  "[BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
                                                  "FROM [hBuffer]"

            '[BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]

            'Build conditions from Parameters, if any
            For Each Param In aspParams
                ' A name without @ is refused because the same string serves both as the SQL
                ' placeholder and, once trimmed, as the column name.
                If Param.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                Else
                    ' Trim strips @ from both ends of the name, so @BufferBatch yields
                    ' [BufferBatch]. The column name goes into the SQL text, while the value stays
                    ' in the parameter.
                    lstFields.Add("[" & Param.ParameterName.Trim(New Char() {"@"c}) & "] = " & Param.ParameterName)
                End If
            Next

            ' The Count check keeps an empty array from producing a WHERE with nothing after it.
            If lstFields.Count > 0 Then
                ' Join is the VB string function: two conditions give "A AND B", and one gives
                ' just "A".
                strSQL &= " WHERE " & Join(lstFields.ToArray, " AND ")
            End If

            ' The connection is created only after the filter is built, so parameter-name errors
            ' are raised without contacting the server.
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

                    ' The caller's SqlParameter objects are added here, so their names must match
                    ' the placeholders built above exactly. SqlClient allows a parameter to belong
                    ' to only one parameter collection at a time.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstBuffer = New clsDshBuffer()
                        sdaAdapter.Fill(dstBuffer, "hBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using

        Catch excpThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excpError As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & excpError.Message, excpError)

        End Try

        Return dstBuffer

    End Function

    ''' <summary>
    ''' Combines the equality filter of GetDataSet(ParamArray) with a checked sort. ORDER BY must
    ''' follow WHERE, so the sort is appended only after the conditions.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter()) As clsDshBuffer

        Dim dstBuffer As clsDshBuffer
        Try
            Dim Param As SqlParameter
            Dim lstFields As New List(Of String)
            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], " & _
                                                  "[BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
                                                  "FROM [hBuffer]"

            '[BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]

            'Build conditions from Parameters, if any
            For Each Param In aspParams
                If Param.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                Else
                    lstFields.Add("[" & Param.ParameterName.Trim(New Char() {"@"c}) & "] = " & Param.ParameterName)
                End If
            Next

            If lstFields.Count > 0 Then
                strSQL &= " WHERE " & Join(lstFields.ToArray, " AND ")
            End If

            ' CheckOrderBy runs after the parameter names have been checked, so a missing @ is
            ' reported ahead of a bad sort.
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstBuffer = New clsDshBuffer()
                        sdaAdapter.Fill(dstBuffer, "hBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using

        Catch excpThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch excpError As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & excpError.Message, excpError)

        End Try

        Return dstBuffer

    End Function

    ''' <summary>
    ''' Works like GetDataSet(ParamArray), except that a parameter whose Value is a String is
    ''' compared with LIKE, and the caller puts any wildcards in the value. Every other value,
    ''' including Nothing and DBNull.Value, is compared with =.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams As SqlParameter()) As clsDshBuffer

        Dim dstBuffer As clsDshBuffer
        Try
            Dim Param As SqlParameter
            Dim lstFields As New List(Of String)
            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], " & _
                                                  "[BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
                                                  "FROM [hBuffer]"

            '[BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]

            'Build conditions from Parameters, if any
            For Each Param In aspParams
                If Not Param.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                Else
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. For example, @BufferReaderName with Value "Gate%" gives
                    ' [BufferReaderName] LIKE @BufferReaderName and matches names starting with
                    ' Gate. @BufferIsSent with Value True gives [BufferIsSent] = @BufferIsSent.
                    If TypeOf Param.Value Is String Then
                        lstFields.Add("[" & Param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & Param.ParameterName)
                    Else
                        lstFields.Add("[" & Param.ParameterName.Trim(New Char() {"@"c}) & "] = " & Param.ParameterName)
                    End If
                End If
            Next

            If lstFields.Count > 0 Then
                strSQL &= " WHERE " & Join(lstFields.ToArray, " AND ")
            End If

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstBuffer = New clsDshBuffer()
                        sdaAdapter.Fill(dstBuffer, "hBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using

        Catch excpThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excpError As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & excpError.Message, excpError)

        End Try

        Return dstBuffer

    End Function

    ''' <summary>
    ''' LIKE-capable filter plus a checked sort. The conditions come first and ORDER BY is appended
    ''' last, in the same order GetDataSetSort(String, ParamArray) uses.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter()) As clsDshBuffer

        Dim dstBuffer As clsDshBuffer
        Try
            Dim Param As SqlParameter
            Dim lstFields As New List(Of String)
            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], " & _
                                                  "[BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
                                                  "FROM [hBuffer]"

            '[BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]

            'Build conditions from Parameters, if any
            For Each Param In aspParams
                If Not Param.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                Else
                    If TypeOf Param.Value Is String Then
                        lstFields.Add("[" & Param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & Param.ParameterName)
                    Else
                        lstFields.Add("[" & Param.ParameterName.Trim(New Char() {"@"c}) & "] = " & Param.ParameterName)
                    End If
                End If
            Next

            If lstFields.Count > 0 Then
                strSQL &= " WHERE " & Join(lstFields.ToArray, " AND ")
            End If

            ' An empty array still reaches this line, giving FROM [hBuffer] ORDER BY with no WHERE
            ' between them.
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstBuffer = New clsDshBuffer()
                        sdaAdapter.Fill(dstBuffer, "hBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using

        Catch excpThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excpError As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & excpError.Message, excpError)

        End Try

        Return dstBuffer

    End Function


    ''' <summary>
    ''' Returns the rows with the given BufferID as a data set. GetRecord(Guid) runs the same
    ''' statement and differs only in the prefix of its error message.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal guidBufferID As Guid) As clsDshBuffer

        Dim dstBuffer As clsDshBuffer
        Try
            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], " & _
                "[BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
                "FROM [hBuffer] " & _
                "WHERE [BufferID] = @BufferID"

            '[BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

                    scCommand.Parameters.AddWithValue("@BufferID", guidBufferID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstBuffer = New clsDshBuffer()
                        sdaAdapter.Fill(dstBuffer, "hBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using

        Catch excpThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excpError As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & excpError.Message, excpError)

        End Try

        Return dstBuffer

    End Function


    ''' <summary>
    ''' Data-set counterpart of GetDataTableSort: the same statement and parameter, but the rows go
    ''' into the hBuffer table of a clsDshBuffer.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidBufferID As Guid) As clsDshBuffer

        Dim dstBuffer As clsDshBuffer
        Try
            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], " & _
                                   "[BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
                                   "FROM [hBuffer] " & _
                                   "WHERE [BufferID] = @BufferID " & _
                                   "ORDER BY " & CheckOrderBy(strOrderBy)

            '[BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

                    scCommand.Parameters.AddWithValue("@BufferID", guidBufferID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstBuffer = New clsDshBuffer()
                        sdaAdapter.Fill(dstBuffer, "hBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using

        Catch excpThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excpError As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & excpError.Message, excpError)

        End Try

        Return dstBuffer

    End Function


    ''' <summary>
    ''' No TOP or row-count check is applied, so every row with this BufferID is loaded. When none
    ''' match, the result is an empty hBuffer table rather than Nothing.
    ''' </summary>
    Friend Shared Overloads Function GetRecord(ByVal guidBufferID As Guid) As clsDshBuffer

        Dim dstBuffer As clsDshBuffer
        Try
            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], " & _
                "[BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
                "FROM [hBuffer] " & _
                "WHERE [BufferID] = @BufferID"

            '[BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

                    scCommand.Parameters.AddWithValue("@BufferID", guidBufferID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstBuffer = New clsDshBuffer()
                        sdaAdapter.Fill(dstBuffer, "hBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using

        Catch excpThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excpError As Exception
            Throw New ApplicationException("clsDbhBuffer.GetRecord: Error retrieving data from table ""hBuffer"": " & excpError.Message, excpError)

        End Try

        Return dstBuffer

    End Function

    ''' <summary>
    ''' Same equality filter and statement as GetDataSet(ParamArray); only the error-message prefix
    ''' differs, and all matching rows are returned.
    ''' </summary>
    Friend Shared Overloads Function GetRecord(ByVal ParamArray aspParams As SqlParameter()) As clsDshBuffer

        Dim dstBuffer As clsDshBuffer
        Try
            Dim Param As SqlParameter
            Dim lstFields As New List(Of String)
            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], " & _
                                                  "[BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
                                                  "FROM [hBuffer]"

            '[BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]

            'Build conditions from Parameters, if any
            For Each Param In aspParams
                If Param.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                Else
                    lstFields.Add("[" & Param.ParameterName.Trim(New Char() {"@"c}) & "] = " & Param.ParameterName)
                End If
            Next

            If lstFields.Count > 0 Then
                strSQL &= " WHERE " & Join(lstFields.ToArray, " AND ")
            End If

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstBuffer = New clsDshBuffer()
                        sdaAdapter.Fill(dstBuffer, "hBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using

        Catch excpThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excpError As Exception
            Throw New ApplicationException("clsDbhBuffer.GetRecord: Error retrieving data from table ""hBuffer"": " & excpError.Message, excpError)

        End Try

        Return dstBuffer

    End Function

    ''' <summary>
    ''' Same LIKE-or-= filter as GetDataSetLike, returning all matching rows under the GetRecord
    ''' error prefix.
    ''' </summary>
    Friend Shared Overloads Function GetRecordLike(ByVal ParamArray aspParams As SqlParameter()) As clsDshBuffer

        Dim dstBuffer As clsDshBuffer
        Try
            Dim Param As SqlParameter
            Dim lstFields As New List(Of String)
            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], " & _
                                                  "[BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
                                                  "FROM [hBuffer]"

            '[BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]

            'Build conditions from Parameters, if any
            For Each Param In aspParams
                If Not Param.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                Else
                    If TypeOf Param.Value Is String Then
                        lstFields.Add("[" & Param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & Param.ParameterName & "")
                    Else
                        lstFields.Add("[" & Param.ParameterName.Trim(New Char() {"@"c}) & "] = " & Param.ParameterName)
                    End If
                End If
            Next

            If lstFields.Count > 0 Then
                strSQL &= " WHERE " & Join(lstFields.ToArray, " AND ")
            End If

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstBuffer = New clsDshBuffer()
                        sdaAdapter.Fill(dstBuffer, "hBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using

        Catch excpThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excpError As Exception
            Throw New ApplicationException("clsDbhBuffer.GetRecord: Error retrieving data from table ""hBuffer"": " & excpError.Message, excpError)

        End Try

        Return dstBuffer

    End Function


    ''' <summary>
    ''' Runs on a connection that the caller supplies and owns; it is neither opened nor disposed
    ''' here. If the connection is closed, Fill opens it for the query and closes it again; if it is
    ''' already open, it stays open. With no WHERE or ORDER BY, the row returned is whichever row
    ''' the server sends first.
    ''' </summary>
    Friend Shared Overloads Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrhBuffer

        Dim drhBuffer As clsDrhBuffer = Nothing
        Try
            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], " & _
                                    "[BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
                                    "FROM [hBuffer]"

            Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

                '[BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using tblBuffer As New clsDthBuffer()
                        sdaAdapter.Fill(tblBuffer)

                        ' With no rows, the method returns the Nothing it started with, so callers
                        ' must test for Nothing rather than expect an exception. Only row 0 is
                        ' kept.
                        If tblBuffer.Rows.Count > 0 Then
                            ' DirectCast performs no conversion. If the row is of another type it
                            ' throws InvalidCastException, which the Catch below wraps.
                            drhBuffer = DirectCast(tblBuffer.Rows(0), clsDrhBuffer)
                        End If
                    End Using

                End Using
            End Using

        Catch excpThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excpError As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataRow: Error retrieving data from table ""hBuffer"": " & excpError.Message, excpError)

        End Try

        Return drhBuffer

    End Function


    Friend Shared Overloads Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDrhBuffer

        Dim drhBuffer As clsDrhBuffer = Nothing
        Try
            Dim Param As SqlParameter
            Dim lstFields As New List(Of String)

            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], " & _
                                   "[BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
                                   "FROM [hBuffer]"

            '[BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]

            'Build conditions from Parameters, if any
            For Each Param In aspParams
                If Param.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                Else
                    lstFields.Add("[" & Param.ParameterName.Trim(New Char() {"@"c}) & "] = " & Param.ParameterName)
                End If
            Next

            If lstFields.Count > 0 Then
                strSQL &= " WHERE " & Join(lstFields.ToArray, " AND ")
            End If

            ' The command is bound to the caller's connection. Disposing it at End Using leaves
            ' that connection open or closed, as the caller had it.
            Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using tblBuffer As New clsDthBuffer()
                        sdaAdapter.Fill(tblBuffer)

                        ' More than one match is not an error: Fill loads every matching row, and
                        ' only the first is kept.
                        If tblBuffer.Rows.Count > 0 Then
                            drhBuffer = DirectCast(tblBuffer.Rows(0), clsDrhBuffer)
                        End If
                    End Using
                End Using
            End Using

        Catch excpThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excpError As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataRow: Error retrieving data from table ""hBuffer"": " & excpError.Message, excpError)

        End Try

        Return drhBuffer

    End Function

    Friend Shared Overloads Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDrhBuffer

        Dim drhBuffer As clsDrhBuffer = Nothing
        Try
            Dim Param As SqlParameter
            Dim lstFields As New List(Of String)

            Dim strSQL As String = "SELECT [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], " & _
                                   "[BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
                                   "FROM [hBuffer]"

            '[BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime]

            'Build conditions from Parameters, if any
            For Each Param In aspParams
                If Param.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                Else
                    ' Value is tested at call time, so the same parameter name can produce LIKE in
                    ' one call and = in another, depending on what the caller stored.
                    If TypeOf Param.Value Is String Then
                        lstFields.Add("[" & Param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & Param.ParameterName & "")
                    Else
                        lstFields.Add("[" & Param.ParameterName.Trim(New Char() {"@"c}) & "] = " & Param.ParameterName)
                    End If
                End If
            Next

            If lstFields.Count > 0 Then
                strSQL &= " WHERE " & Join(lstFields.ToArray, " AND ")
            End If

            Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)

                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using tblBuffer As New clsDthBuffer()
                        sdaAdapter.Fill(tblBuffer)

                        If tblBuffer.Rows.Count > 0 Then
                            drhBuffer = DirectCast(tblBuffer.Rows(0), clsDrhBuffer)
                        End If
                    End Using
                End Using
            End Using

        Catch excpThreadAbort As System.Threading.ThreadAbortException
            Throw
        Catch excpError As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataRow: Error retrieving data from table ""hBuffer"": " & excpError.Message, excpError)

        End Try

        ' Nothing here means no row matched, because any error has already been thrown above.
        Return drhBuffer

    End Function

End Class
