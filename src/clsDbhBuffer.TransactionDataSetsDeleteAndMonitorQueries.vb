' Reads, deletes and monitors rows of the hBuffer table in SQL Server and adds a nested typed
' DataTable for those rows. The SELECT methods run on the caller's connection and transaction and
' fill either a clsDthBuffer or a clsDshBuffer. Their ParamArray overloads build the WHERE clause
' from the SqlParameter names, and their Sort variants append ORDER BY text that has passed
' CheckOrderBy. The Delete overloads either open their own connection from g_strConnectionString
' or use the caller's, while the monitor queries always open their own. Every method rethrows
' failures as an ApplicationException that keeps the original as InnerException.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbhBuffer
#Region " Select typed DataTable methods "
    Partial Friend Class clsDthBuffer
        Inherits TypedTableBase(Of clsDrhBuffer)

#Region " DataColumn "
#End Region

#Region " Constructor "
        ''' <summary>
        ''' Names the table "hBuffer" and runs InitClass between BeginInit and EndInit, so the
        ''' table's initialization is finished as one step when EndInit runs.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "hBuffer"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from another DataTable but no columns or rows.
        ''' CaseSensitive, Locale and Namespace are copied only when they differ from the source's
        ''' DataSet, so the source must belong to a DataSet because table.DataSet is read on every
        ''' path.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then Me.CaseSensitive = table.CaseSensitive
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then Me.Locale = table.Locale
            If table.Namespace <> table.DataSet.Namespace Then Me.Namespace = table.Namespace
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Serialization constructor: the base class restores the table from info and context, and
        ''' InitVars runs only after that.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub
#End Region

#Region " Table / row definition "

#End Region

#Region " DataColumn property "
        ''' <summary>
        ''' Each of these properties returns a stored DataColumn field. Five columns are exposed
        ''' here, while every SELECT in this file returns eleven.
        ''' </summary>
        Public ReadOnly Property BufferIDColumn() As DataColumn
            Get
                Return Me.m_dcBufferID
            End Get
        End Property

        Public ReadOnly Property BufferBatchColumn() As DataColumn
            Get
                Return Me.m_dcBufferBatch
            End Get
        End Property

        Public ReadOnly Property BufferRFIDColumn() As DataColumn
            Get
                Return Me.m_dcBufferRFID
            End Get
        End Property

        Public ReadOnly Property BufferReaderNameColumn() As DataColumn
            Get
                Return Me.m_dcBufferReaderName
            End Get
        End Property

        Public ReadOnly Property BufferReaderCodeColumn() As DataColumn
            Get
                Return Me.m_dcBufferReaderCode
            End Get
        End Property
#End Region


    End Class
#End Region

#Region " Select ExecuteReader and ExecuteScalar methods "
#Region " Select DataSet Methods "
    ''' <summary>
    ''' Return the selected record in the table as a sorted DataTable using a SqlConnection and SqlTransaction.
    ''' </summary>
    Friend Shared Overloads Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidBufferID As Guid) As clsDthBuffer
        ' Selects the rows whose BufferID matches and fills a typed clsDthBuffer directly instead
        ' of a DataSet. If no row matches, the table comes back empty, not Nothing.
        Try

            ' The ORDER BY text comes from strOrderBy unchanged once CheckOrderBy has passed it,
            ' and must name columns of this SELECT.
            Dim strSQL As String = _
               "SELECT" & _
               " [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
               "FROM [hBuffer] " & _
               "WHERE " & _
               "[BufferID] = @BufferID " & _
               "ORDER BY " & CheckOrderBy(strOrderBy)

            ' The command runs on the caller's connection and transaction, and nothing here opens,
            ' commits or rolls them back. A non-Nothing transaction must belong to this
            ' connection.
            Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                ' AddWithValue infers the SQL type from the Guid, so the value is sent as a
                ' uniqueidentifier.
                scCmd.Parameters.AddWithValue("@BufferID", guidBufferID)
                Using sdaDA As New SqlDataAdapter(scCmd)
                    Dim dtTable As New clsDthBuffer
                    ' If the connection is closed, Fill opens it and closes it again afterwards.
                    ' If it is already open, Fill leaves it open.
                    sdaDA.Fill(dtTable)
                    Return dtTable
                End Using
            End Using

        Catch exThreadAbort As System.Threading.ThreadAbortException
            ' A ThreadAbortException is rethrown unwrapped. Its Catch has to come before the
            ' general Exception Catch, or it would never be reached.
            Throw

        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is appended, so
            ' callers see the SQL error text.
            Throw New ApplicationException("clsDbhBuffer.GetDataTable: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Return all records in the table as a DataSet using a SqlConnection and SqlTransaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDshBuffer
        ' Selects every row with no filter or order. An empty table yields a DataSet with no rows
        ' in hBuffer.
        Try

            Dim strSQL As String = _
               "SELECT" & _
               " [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
               "FROM [hBuffer]"

            Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaDA As New SqlDataAdapter(scCmd)
                    Dim dsDataSet As New clsDshBuffer
                    ' Rows go into the DataSet table named "hBuffer". Fill creates that table if
                    ' the DataSet has none by that name.
                    sdaDA.Fill(dsDataSet, "hBuffer")
                    Return dsDataSet
                End Using
            End Using

        Catch exThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Return all records in the table as a DataSet using a SqlConnection and SqlTransaction.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDshBuffer
        Try

            ' Selects every row, sorted by whatever ORDER BY text CheckOrderBy returns for
            ' strOrderBy.
            Dim strSQL As String = _
               "SELECT" & _
               " [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
               "FROM [hBuffer] " & _
               "ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaDA As New SqlDataAdapter(scCmd)
                    Dim dsDataSet As New clsDshBuffer
                    sdaDA.Fill(dsDataSet, "hBuffer")
                    Return dsDataSet
                End Using
            End Using

        Catch exThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Return selected records in the table as a DataSet using a SqlConnection and SqlTransaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDshBuffer
        Try

            ' The WHERE clause is built from the parameters themselves: each parameter's name,
            ' without its '@', is taken as the column to compare.
            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim lstWhere As New List(Of String)

            strSQL = _
               "SELECT" & _
               " [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
               "FROM [hBuffer]"

            ' If no parameters are passed, the loop adds nothing and the query returns the whole
            ' table.
            For Each spParam In aspParams
                ' A name without a leading '@' stops the method before any SQL runs. The
                ' ApplicationException it throws is then wrapped again by the Catch below.
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' Trim removes '@' from both ends of the name. For example, "@BufferBatch" becomes
                ' "[BufferBatch] = @BufferBatch", so the name must match a column exactly.
                lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
            Next

            ' Conditions are joined with AND. Passing @BufferBatch and @BufferIsSent gives "WHERE
            ' [BufferBatch] = @BufferBatch AND [BufferIsSent] = @BufferIsSent".
            If lstWhere.Count > 0 Then strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray)

            Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                ' The caller's SqlParameter objects are added themselves, not copies. A
                ' SqlParameter can belong to only one command's collection at a time.
                scCmd.Parameters.AddRange(aspParams)
                Using sdaDA As New SqlDataAdapter(scCmd)
                    Dim dsDataSet As New clsDshBuffer
                    sdaDA.Fill(dsDataSet, "hBuffer")
                    Return dsDataSet
                End Using
            End Using

        Catch exThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Return selected records in the table as a DataSet using a SqlConnection and SqlTransaction.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDshBuffer
        ' Same parameter-driven filter as the unsorted overload, with ORDER BY added after the
        ' WHERE clause.
        Try

            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim lstWhere As New List(Of String)

            strSQL = _
               "SELECT" & _
               " [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
               "FROM [hBuffer]"

            ' Each parameter adds an equality test on the column it names. With no parameters,
            ' every row is returned in the requested order.
            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
            Next

            ' The WHERE clause must be in place before ORDER BY is appended, because SQL requires
            ' that order.
            If lstWhere.Count > 0 Then strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray)

            ' strOrderBy is appended as SQL text, not as a parameter, once CheckOrderBy has passed
            ' it. It must be a valid ORDER BY list for this SELECT, e.g. "[BufferCreated] DESC".
            ' Nothing leaves a bare ORDER BY and the query fails.
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                scCmd.Parameters.AddRange(aspParams)
                Using sdaDA As New SqlDataAdapter(scCmd)
                    Dim dsDataSet As New clsDshBuffer
                    sdaDA.Fill(dsDataSet, "hBuffer")
                    Return dsDataSet
                End Using
            End Using

        Catch exThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Return selected records in the table as a DataSet using a SqlConnection and SqlTransaction.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDshBuffer
        ' Like the equality overload, except that string-valued parameters are compared with LIKE.
        Try

            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim lstWhere As New List(Of String)

            strSQL = _
               "SELECT" & _
               " [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
               "FROM [hBuffer]"

            ' With no parameters, no WHERE clause is added and all rows are returned.
            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' Only a String Value switches to LIKE, so the caller adds any wildcards. For
                ' example, @BufferReaderName = "Gate%" together with @BufferIsSent = True gives
                ' "[BufferReaderName] LIKE @BufferReaderName AND [BufferIsSent] = @BufferIsSent".
                If TypeOf spParam.Value Is String Then
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                Else
                    ' A DBNull or other non-String value stays an equality test.
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                End If
            Next

            If lstWhere.Count > 0 Then strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray)

            Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                scCmd.Parameters.AddRange(aspParams)
                Using sdaDA As New SqlDataAdapter(scCmd)
                    Dim dsDataSet As New clsDshBuffer
                    sdaDA.Fill(dsDataSet, "hBuffer")
                    Return dsDataSet
                End Using
            End Using

        Catch exThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Return selected records in the table as a DataSet using a SqlConnection and SqlTransaction.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDshBuffer
        ' The LIKE filter of GetDataSetLike, followed by the checked ORDER BY text.
        Try

            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim lstWhere As New List(Of String)

            strSQL = _
               "SELECT" & _
               " [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
               "FROM [hBuffer]"

            ' The same rule applies: a String value gives LIKE, and anything else gives =. Every
            ' name must start with '@'.
            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                If TypeOf spParam.Value Is String Then
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                Else
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                End If
            Next

            If lstWhere.Count > 0 Then strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray)

            ' The ORDER BY text is added last, after any WHERE clause.
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                scCmd.Parameters.AddRange(aspParams)
                Using sdaDA As New SqlDataAdapter(scCmd)
                    Dim dsDataSet As New clsDshBuffer
                    sdaDA.Fill(dsDataSet, "hBuffer")
                    Return dsDataSet
                End Using
            End Using

        Catch exThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Return selected record in the table as a DataSet using a SqlConnection and SqlTransaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidBufferID As Guid) As clsDshBuffer
        ' Selects the rows whose BufferID matches, as a DataSet. GetRecord below runs the
        ' identical query, and only its error text differs.
        Try

            Dim strSQL As String = _
               "SELECT" & _
               " [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
               "FROM [hBuffer] " & _
               "WHERE " & _
               "[BufferID] = @BufferID"

            Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                scCmd.Parameters.AddWithValue("@BufferID", guidBufferID)
                Using sdaDA As New SqlDataAdapter(scCmd)
                    Dim dsDataSet As New clsDshBuffer
                    sdaDA.Fill(dsDataSet, "hBuffer")
                    Return dsDataSet
                End Using
            End Using

        Catch exThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.GetDataSet: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Return selected record in the table as a DataSet using a SqlConnection and SqlTransaction.
    ''' </summary>
    Friend Shared Overloads Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidBufferID As Guid) As clsDshBuffer
        ' Returns a DataSet rather than a row. When no row matches, the hBuffer table in it is
        ' empty, so callers have to check its row count.
        Try

            Dim strSQL As String = _
               "SELECT" & _
               " [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
               "FROM [hBuffer] " & _
               "WHERE " & _
               "[BufferID] = @BufferID"

            Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                scCmd.Parameters.AddWithValue("@BufferID", guidBufferID)
                Using sdaDA As New SqlDataAdapter(scCmd)
                    Dim dsDataSet As New clsDshBuffer
                    sdaDA.Fill(dsDataSet, "hBuffer")
                    Return dsDataSet
                End Using
            End Using

        Catch exThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.GetRecord: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Return selected record in the table as a DataSet using a SqlConnection and SqlTransaction.
    ''' </summary>
    Friend Shared Overloads Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDshBuffer
        ' Despite its name, this overload returns every row that matches all the parameters, not
        ' just one row. With no parameters it returns the whole table.
        Try

            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim lstWhere As New List(Of String)

            strSQL = _
               "SELECT" & _
               " [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
               "FROM [hBuffer]"

            ' Each parameter becomes "[column] = @name", built the same way as in GetDataSet.
            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
            Next

            If lstWhere.Count > 0 Then strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray)

            Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                scCmd.Parameters.AddRange(aspParams)
                Using sdaDA As New SqlDataAdapter(scCmd)
                    Dim dsDataSet As New clsDshBuffer
                    sdaDA.Fill(dsDataSet, "hBuffer")
                    Return dsDataSet
                End Using
            End Using

        Catch exThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.GetRecord: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Return selected record in the table as a DataSet using a SqlConnection and SqlTransaction.
    ''' </summary>
    Friend Shared Overloads Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDshBuffer
        ' Uses LIKE for String-valued parameters and = for the others, and returns all matching
        ' rows.
        Try

            Dim strSQL As String
            Dim spParam As SqlParameter
            Dim lstWhere As New List(Of String)

            strSQL = _
               "SELECT" & _
               " [BufferID], [BufferBatch], [BufferRFID], [BufferReaderName], [BufferReaderCode], [BufferDirection], [BufferLatitude], [BufferLongitude], [BufferCreated], [BufferIsSent], [BufferSentDateTime] " & _
               "FROM [hBuffer]"

            ' The caller puts any LIKE wildcards into the String values themselves.
            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                If TypeOf spParam.Value Is String Then
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                Else
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                End If
            Next

            If lstWhere.Count > 0 Then strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray)

            Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)
                scCmd.Parameters.AddRange(aspParams)
                Using sdaDA As New SqlDataAdapter(scCmd)
                    Dim dsDataSet As New clsDshBuffer
                    sdaDA.Fill(dsDataSet, "hBuffer")
                    Return dsDataSet
                End Using
            End Using

        Catch exThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.GetRecord: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try
    End Function

#End Region
#End Region

#Region " Delete ExecuteNonQuery methods "

    ''' <summary>
    ''' Opens its own connection from g_strConnectionString and runs without a transaction, so the
    ''' delete is committed as soon as it executes. A BufferID that matches nothing raises no error,
    ''' because the affected-row count is ignored.
    ''' </summary>
    Friend Shared Sub Delete(ByVal guidBufferID As Guid)
        Try

            Dim strSQL As String = _
               "DELETE FROM [hBuffer] WHERE " & _
               "[BufferID] = @BufferID"

            Using cn As New SqlConnection(g_strConnectionString)
                ' The connection has to be open before ExecuteNonQuery, which does not open it
                ' itself.
                cn.Open()
                Using sdaDA As New SqlCommand(strSQL, cn)

                    sdaDA.Parameters.AddWithValue("@BufferID", guidBufferID)

                    sdaDA.ExecuteNonQuery()

                End Using
                ' Closes early. End Using would dispose the connection, and close it, in any case.
                cn.Close()
            End Using

        Catch exThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.Delete: Error deleting data from table ""hBuffer"": " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the caller's connection, which has to be open already. If that connection has a
    ''' pending local transaction, SqlCommand refuses a command with no transaction, so that case
    ''' needs the transactional overload.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidBufferID As Guid)
        Try

            Dim strSQL As String = _
               "DELETE FROM [hBuffer] WHERE " & _
               "[BufferID] = @BufferID"

            ' The command is disposed, but the connection stays open and remains with the caller.
            Using sdaDA As New SqlCommand(strSQL, scConnection)
                sdaDA.Parameters.AddWithValue("@BufferID", guidBufferID)

                sdaDA.ExecuteNonQuery()

            End Using

        Catch exThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.Delete: Error deleting data from table ""hBuffer"": " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The delete is part of the caller's transaction and becomes permanent only when the caller
    ''' commits. A rollback restores the row.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidBufferID As Guid)
        Try

            Dim strSQL As String = _
               "DELETE FROM [hBuffer] WHERE " & _
               "[BufferID] = @BufferID"

            Using sdaDA As New SqlCommand(strSQL, scConnection, stTransaction)
                sdaDA.Parameters.AddWithValue("@BufferID", guidBufferID)

                ' Zero rows affected, for an unknown BufferID, is not treated as an error.
                sdaDA.ExecuteNonQuery()

            End Using

        Catch exThreadAbort As System.Threading.ThreadAbortException
            Throw

        Catch ex As Exception
            Throw New ApplicationException("clsDbhBuffer.Delete: Error deleting data from table ""hBuffer"": " & ex.Message, ex)
        End Try
    End Sub

#End Region

#Region " Monitor queries "

    ''' <summary>
    ''' Returns the BufferCreated value of the newest read for one site, using its own connection.
    ''' TOP 1 combined with ORDER BY DESC picks the latest time.
    ''' </summary>
    Public Shared Function GetLatestRecordDate(intSiteID As Integer) As Date

        Dim dateLatestRecord As Date

        Try
            Dim strSQL As String

            ' SiteID is filtered in the WHERE clause but is not among the columns the other
            ' SELECTs return.
            strSQL = "SELECT TOP 1 [BufferCreated] FROM [hBuffer] WHERE SiteID=@SiteID ORDER BY [BufferCreated] DESC"

            Using cn As New SqlConnection(g_strConnectionString)
                cn.Open()
                Using cmd As New SqlCommand(strSQL, cn)

                    cmd.Parameters.Add(New SqlParameter("@SiteID", intSiteID))

                    Dim dbValue As Object
                    ' ExecuteScalar returns the first column of the first row, or Nothing when the
                    ' site has no rows.
                    dbValue = cmd.ExecuteScalar

                    ' No reads (Nothing) or a NULL BufferCreated leaves the result at the default
                    ' Date value (1 January 0001), which is returned instead of an error.
                    If dbValue IsNot Nothing AndAlso dbValue IsNot DBNull.Value Then
                        ' The value is turned into a string by CStr and read back by
                        ' clsMethods.ParseDate. CStr of a Date drops fractions of a second, so
                        ' 10:15:30.400 comes back as 10:15:30.
                        dateLatestRecord = clsMethods.ParseDate(CStr(dbValue)).Value
                    End If

                End Using
                cn.Close()
            End Using

            Return dateLatestRecord

        Catch ex As Exception
            ' Any failure, including a parse failure, is wrapped. This method has no separate
            ' ThreadAbortException Catch.
            Throw New ApplicationException("clsDbhBuffer.GetLatestRecordDate: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' Returns, for one site, the first read of each lot in each batch made after a cutoff, with
    ''' reader, batch, lot, time and grower, newest first, as an untyped table named "RFIDLog". Rows
    ''' are joined to hTag through BufferRFID = TagRFiD, so a read without a matching tag is left
    ''' out.
    ''' </summary>
    Friend Shared Function GetRFIDDataTable(dtFromDate As Date, intSiteID As Integer) As DataTable

        ' Together with the truncation below, this moves the cutoff to the start of the next whole
        ' second. Example: 10:15:30.400 becomes 10:15:31.400, then 10:15:31.000, and the query
        ' keeps only reads strictly after 10:15:31.000. Any read from 10:15:30.400 through
        ' 10:15:31.000 is not returned.
        ' A cutoff before the earliest SQL Server datetime (no reads yet) starts from that one.
        If dtFromDate < SqlTypes.SqlDateTime.MinValue.Value Then dtFromDate = SqlTypes.SqlDateTime.MinValue.Value
        dtFromDate = dtFromDate.AddSeconds(1)

        Try

            ' The correlated subquery finds the earliest BufferCreated among reads of the same
            ' batch and lot, without regard to site. A row is kept only if its time equals that
            ' earliest time, and GROUP BY then merges identical rows. A lot whose first read in
            ' the batch falls at or before the cutoff is therefore not returned, even if it is
            ' read again later.
            Dim strSQL As String = _
                "SELECT " & _
                "b.[BufferReaderName] as [Device], b.[BufferBatch] as [Batch], t.[TagLotNo] as [Lot No], b.[BufferCreated] as [Date and Time], t.[TagGrowerNo] as [Grower No], t.[TagGrowerName] as [Grower Name] " & _
                " FROM [hBuffer] as b " & _
                " INNER JOIN [hTag] as t on b.[BufferRFID] = t.[TagRFiD] " & _
                " AND b.[BufferCreated] in (Select TOP 1 b1.[BufferCreated] FROM [hBuffer] as b1 INNER JOIN [hTag] as t1 on b1.[BufferRFID] = t1.[TagRFiD] " & _
                " WHERE b1.BufferBatch=b.[BufferBatch] AND t1.[TagLotNo] = t.[TagLotNo] ORDER BY [BufferCreated]) " & _
                "WHERE b.SiteID=@SiteID AND b.[BufferCreated] > @FromDate " & _
                "GROUP BY  b.[BufferReaderName], b.[BufferBatch], t.[TagLotNo], b.[BufferCreated], t.[TagGrowerNo], t.[TagGrowerName] " & _
                "ORDER BY b.[BufferCreated] DESC"

            ' Opens its own connection, so this query is never part of a caller's transaction.
            Using cn As New SqlConnection(g_strConnectionString)
                cn.Open()
                Using cmd As New SqlCommand(strSQL, cn)

                    ' Only reads from this site are returned by the outer query, while the
                    ' earliest-read subquery above covers every site.
                    cmd.Parameters.Add(New SqlParameter("@SiteID", intSiteID))
                    ' The parameter is typed DateTime, whose range starts in 1753, which is why
                    ' the cutoff is first raised to SqlDateTime.MinValue. The ticks below one
                    ' second are removed here, after the one-second shift above.
                    cmd.Parameters.Add("@FromDate", SqlDbType.DateTime).Value = dtFromDate.AddTicks(-(dtFromDate.Ticks Mod TimeSpan.TicksPerSecond))

                    Using sdaDA As New SqlDataAdapter(cmd)
                        Dim dataResult As New DataTable("RFIDLog")
                        ' Fill opens no connection here because it is already open. The column
                        ' names come from the aliases, some of which contain spaces, such as "Lot
                        ' No".
                        sdaDA.Fill(dataResult)
                        ' Returning inside the Using blocks disposes the adapter, the command and
                        ' the connection. The cn.Close call after them is not reached on this
                        ' path.
                        Return dataResult
                    End Using

                End Using
                cn.Close()
            End Using

        Catch ex As Exception
            ' Failures from the connection, the query or Fill are all reported under this method's
            ' name, with the original exception kept as InnerException.
            Throw New ApplicationException("clsDbhBuffer.GetRFIDDataTable: Error retrieving data from table ""hBuffer"": " & ex.Message, ex)
        End Try

    End Function

#End Region

End Class
