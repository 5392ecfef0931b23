Partial Friend NotInheritable Class clsDbhTag

#Region " GetDataTable Methods "

    '''<summary>
    ''' Returns a clsDthTag filled with all records from the hTag table.
    '''</summary>
    Friend Shared Overloads Function GetDataTableSort(ByVal strOrderBy As String, _
                                            ByVal scConnection As SqlClient.SqlConnection _
                                           ) As clsDthTag

        ' Returns every hTag row, sorted by strOrderBy. That text goes into the query exactly as
        ' given, so it must be a valid ORDER BY list of hTag columns, such as "[TagSeason],
        ' [TagLotNo] DESC". Otherwise CheckOrderBy rejects it.
        Dim sSQL As String
        Dim dtData As clsDthTag

        ' Any failure, including a bad strOrderBy or a closed server, reaches the caller as an
        ' ApplicationException whose InnerException holds the original error. A
        ' ThreadAbortException is rethrown unwrapped.
        Try
            ' Create a basic SELECT query.
            sSQL = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], " & _
                    "[TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], " & _
                    "[TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], " & _
                    "[TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], " & _
                    "[TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], " & _
                    "[TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                    "[TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                    "[TagImportedDate], [TagSentToNav] " & _
                    "FROM [hTag] " & _
                    "ORDER BY " & CheckOrderBy(strOrderBy)

            ' retrieve the records.
            ' This code uses a "using" block for disposing of object in a 
            '  garenteed safe way.  This should help avoid connection timeouts.
            '  For more information see:
            '  "Using <object> As New <type>(...)".
            Using scmCommand As New SqlClient.SqlCommand(sSQL, scConnection)
                ' Fill opens the connection if it is closed and closes it again afterwards. A
                ' connection that was already open is left open, so the caller owns its lifetime.
                Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                    dtData = New clsDthTag
                    ' When no rows match, the table comes back empty, not Nothing.
                    sdaDataAdapter.Fill(dtData)
                End Using
            End Using

        Catch excError As System.Threading.ThreadAbortException
            ' Typically caused when the OS shuts down, like on Reboot.
            Throw

        Catch excError As Exception
            ' Handle exception
            ' This exception will contain a SqlException in the chain
            '  of inner exceptions.
            Throw New ApplicationException("clsDbhTag.GetDataTable: " & _
                                           "Error retrieving data from table ""hTag"": " & _
                                            excError.Message, _
                                            excError)

        End Try

        ' This line is reached only after Fill succeeds, because every failure path throws.
        Return dtData
    End Function

    '''<summary>
    ''' Returns a clsDthTag containing records from the hTag
    ''' table that match the supplied paramters.
    '''</summary>
    Friend Shared Overloads Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
                                        ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                                       ) As clsDthTag

        ' Each parameter becomes one equality test on the column of the same name, and all tests
        ' are joined with AND. With no parameters there is no WHERE clause, so every row is
        ' returned.
        Dim sSQL As String
        Dim spParameter As SqlClient.SqlParameter
        Dim dtData As clsDthTag
        Dim lstWhere As New List(Of String)

        Try
            ' Create a basic SELECT query.
            sSQL = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], " & _
                    "[TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], " & _
                    "[TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], " & _
                    "[TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], " & _
                    "[TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], " & _
                    "[TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                    "[TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                    "[TagImportedDate], [TagSentToNav] " & _
                    "FROM [hTag]"

            ' Add any parameters used as part of the WHERE() clause.
            For Each spParameter In aspParams
                ' The parameter name serves as both the column name and the placeholder, so it
                ' must start with '@'. Without it, "TagSeason" would give "[TagSeason] =
                ' TagSeason", which compares the column with itself. The check runs before any SQL
                ' is sent.
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                                                   & spParameter.ParameterName)
                End If
                ' Trimming the '@' gives the column name, so "@TagLotNo" adds "[TagLotNo] =
                ' @TagLotNo". The text after the '@' must be an existing hTag column. A DBNull
                ' value gives "= NULL", which matches no rows under the default ANSI_NULLS
                ' setting.
                lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next
            ' Append the WHERE to the SQL Statement
            If lstWhere.Count > 0 Then
                ' For example, @TagSeason and @TagLotNo give " WHERE [TagSeason] = @TagSeason AND
                ' [TagLotNo] = @TagLotNo".
                sSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            ' retrieve the records.
            ' This code uses a "using" block for disposing of object in a 
            '  garenteed safe way.  This should help avoid connection timeouts.
            '  For more information see:
            '  "Using <object> As New <type>(...)".
            Using scmCommand As New SqlClient.SqlCommand(sSQL, scConnection)
                ' These parameters supply the values for the placeholders built above. A
                ' SqlParameter can belong to only one command's collection, and disposing the
                ' command does not remove it. Passing the same SqlParameter objects to a later
                ' call therefore throws when they are added again.
                scmCommand.Parameters.AddRange(aspParams)
                Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                    dtData = New clsDthTag
                    ' Rows are added to a new, empty clsDthTag, so nothing from an earlier call
                    ' carries over.
                    sdaDataAdapter.Fill(dtData)
                End Using
            End Using

        Catch excError As System.Threading.ThreadAbortException
            ' Typically caused when the OS shuts down, like on Reboot.
            Throw

        Catch excError As Exception
            ' Handle exception
            ' This exception will contain a SqlException in the chain
            '  of inner exceptions.
            Throw New ApplicationException("clsDbhTag.GetDataTable: " & _
                                           "Error retrieving data from table ""hTag"": " & _
                                            excError.Message, _
                                            excError)

        End Try

        Return dtData
    End Function

    '''<summary>
    ''' Returns a clsDthTag containing records from the hTag
    ''' table that match the supplied paramters.
    '''</summary>
    Friend Shared Overloads Function GetDataTableSort(ByVal strOrderBy As String, _
                                            ByVal scConnection As SqlClient.SqlConnection, _
                                            ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                                           ) As clsDthTag

        ' This applies the same equality filter as GetDataTable with parameters, then sorts the
        ' result by strOrderBy.
        Dim sSQL As String
        Dim spParameter As SqlClient.SqlParameter
        Dim dtData As clsDthTag
        Dim lstWhere As New List(Of String)

        Try
            ' Create a basic SELECT query.
            sSQL = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], " & _
                    "[TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], " & _
                    "[TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], " & _
                    "[TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], " & _
                    "[TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], " & _
                    "[TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                    "[TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                    "[TagImportedDate], [TagSentToNav] " & _
                    "FROM [hTag]"

            ' Add any parameters used as part of the WHERE() clause.
            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                                                   & spParameter.ParameterName)
                End If
                lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next
            ' Append the WHERE to the SQL Statement
            If lstWhere.Count > 0 Then
                ' SQL requires the WHERE clause before the ORDER BY, so strOrderBy is appended
                ' after it. The order text is inserted as written and must be a valid column list
                ' for hTag.
                sSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If
            ' Append the ORDER BY to the SQL Statement
            sSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            ' retrieve the records.
            ' This code uses a "using" block for disposing of object in a 
            '  garenteed safe way.  This should help avoid connection timeouts.
            '  For more information see:
            '  "Using <object> As New <type>(...)".
            Using scmCommand As New SqlClient.SqlCommand(sSQL, scConnection)
                ' The same parameter objects are used here, so they cannot already belong to
                ' another command.
                scmCommand.Parameters.AddRange(aspParams)
                Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                    dtData = New clsDthTag
                    sdaDataAdapter.Fill(dtData)
                End Using
            End Using

        Catch excError As System.Threading.ThreadAbortException
            ' Typically caused when the OS shuts down, like on Reboot.
            Throw

        Catch excError As Exception
            ' Handle exception
            ' This exception will contain a SqlException in the chain
            '  of inner exceptions.
            Throw New ApplicationException("clsDbhTag.GetDataTable: " & _
                                           "Error retrieving data from table ""hTag"": " & _
                                            excError.Message, _
                                            excError)

        End Try

        Return dtData
    End Function

    '''<summary>
    ''' Returns a clsDthTag containing records from the hTag
    ''' table that LIKE the supplied paramters.
    ''' WARNING:  If any of the supplied parameters are not strings,
    ''' this method will use a = for the comparison.
    '''</summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, _
                                            ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                                           ) As clsDthTag

        ' String values are compared with LIKE, so the caller supplies the wildcards. Any other
        ' value type is compared with "=". With no parameters, every row is returned.
        Dim sSQL As String
        Dim spParameter As SqlClient.SqlParameter
        Dim dtData As clsDthTag
        Dim lstWhere As New List(Of String)

        Try
            ' Create a basic SELECT query.
            sSQL = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], " & _
                    "[TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], " & _
                    "[TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], " & _
                    "[TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], " & _
                    "[TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], " & _
                    "[TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                    "[TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                    "[TagImportedDate], [TagSentToNav] " & _
                    "FROM [hTag]"

            ' Add any parameters used as part of the WHERE() clause.
            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                                                   & spParameter.ParameterName)
                End If
                ' The test looks at the runtime type of Value, not at SqlDbType. A Nothing or
                ' DBNull value is not a String, so it falls through to "=".
                If TypeOf spParameter.Value Is String Then
                    ' For example, "AB%" for @TagLotNo gives "[TagLotNo] LIKE @TagLotNo" and
                    ' matches lots starting with AB. A value without % or _ behaves like equality.
                    ' A literal %, _ or [ in the value is read as a pattern character unless it is
                    ' bracketed, as in "[_]".
                    lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    ' Numbers, dates, Guids and Booleans are matched exactly.
                    lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next
            ' Append the WHERE to the SQL Statement
            If lstWhere.Count > 0 Then
                sSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            ' retrieve the records.
            ' This code uses a "using" block for disposing of object in a 
            '  garenteed safe way.  This should help avoid connection timeouts.
            '  For more information see:
            '  "Using <object> As New <type>(...)".
            Using scmCommand As New SqlClient.SqlCommand(sSQL, scConnection)
                ' The parameters must not already belong to another command's collection, or
                ' adding them throws.
                scmCommand.Parameters.AddRange(aspParams)
                Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                    dtData = New clsDthTag
                    sdaDataAdapter.Fill(dtData)
                End Using
            End Using

        Catch excError As System.Threading.ThreadAbortException
            ' Typically caused when the OS shuts down, like on Reboot.
            Throw

        Catch excError As Exception
            ' Handle exception
            ' This exception will contain a SqlException in the chain
            '  of inner exceptions.
            Throw New ApplicationException("clsDbhTag.GetDataTable: " & _
                                           "Error retrieving data from table ""hTag"": " & _
                                            excError.Message, _
                                            excError)

        End Try

        Return dtData
    End Function

    '''<summary>
    ''' Returns a clsDthTag containing records from the hTag
    ''' table that LIKE the supplied paramters.
    ''' WARNING:  If any of the supplied parameters are not strings,
    ''' this method will use a = for the comparison.
    '''</summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
                                                ByVal scConnection As SqlClient.SqlConnection, _
                                                ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                                               ) As clsDthTag

        ' This builds the same LIKE/equality filter as GetDataTableLike, then sorts the result by
        ' strOrderBy.
        Dim sSQL As String
        Dim spParameter As SqlClient.SqlParameter
        Dim dtData As clsDthTag
        Dim lstWhere As New List(Of String)

        Try
            ' Create a basic SELECT query.
            sSQL = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], " & _
                    "[TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], " & _
                    "[TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], " & _
                    "[TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], " & _
                    "[TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], " & _
                    "[TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                    "[TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                    "[TagImportedDate], [TagSentToNav] " & _
                    "FROM [hTag]"

            ' Add any parameters used as part of the WHERE() clause.
            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                                                   & spParameter.ParameterName)
                End If
                ' Only a String value gets LIKE. Passing the same text as another type, such as a
                ' char array, changes the comparison to "=".
                If TypeOf spParameter.Value Is String Then
                    lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next
            ' Append the WHERE to the SQL Statement
            If lstWhere.Count > 0 Then
                ' The WHERE clause must come before the ORDER BY that is appended next, and
                ' strOrderBy is inserted verbatim.
                sSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If
            ' Append the ORDER BY to the SQL Statement
            sSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            ' retrieve the records.
            ' This code uses a "using" block for disposing of object in a 
            '  garenteed safe way.  This should help avoid connection timeouts.
            '  For more information see:
            '  "Using <object> As New <type>(...)".
            Using scmCommand As New SqlClient.SqlCommand(sSQL, scConnection)
                ' The parameter objects stay attached to this command's collection after the call
                ' returns.
                scmCommand.Parameters.AddRange(aspParams)
                Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                    dtData = New clsDthTag
                    sdaDataAdapter.Fill(dtData)
                End Using
            End Using

        Catch excError As System.Threading.ThreadAbortException
            ' Typically caused when the OS shuts down, like on Reboot.
            Throw

        Catch excError As Exception
            ' Handle exception
            ' This exception will contain a SqlException in the chain
            '  of inner exceptions.
            Throw New ApplicationException("clsDbhTag.GetDataTable: " & _
                                           "Error retrieving data from table ""hTag"": " & _
                                            excError.Message, _
                                            excError)

        End Try

        Return dtData
    End Function

    '''<summary>
    ''' Returns a clsDthTag filled with a record from the hTag table.
    ''' based on the PK.
    '''</summary>
    Friend Shared Overloads Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
                                        ByVal guidTagID As Guid _
                                       ) As clsDthTag

        ' TagID is the key, so the table holds at most one row. It is empty when the ID is not
        ' present.
        Dim sSQL As String
        Dim dtData As clsDthTag

        Try
            ' Create a basic SELECT query.
            sSQL = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], " & _
                    "[TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], " & _
                    "[TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], " & _
                    "[TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], " & _
                    "[TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], " & _
                    "[TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                    "[TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                    "[TagImportedDate], [TagSentToNav] " & _
                    "FROM [hTag] " & _
                    "WHERE [TagID] = @TagID"

            ' retrieve the records.
            ' This code uses a "using" block for disposing of object in a 
            '  garenteed safe way.  This should help avoid connection timeouts.
            '  For more information see:
            '  "Using <object> As New <type>(...)".
            Using scmCommand As New SqlClient.SqlCommand(sSQL, scConnection)
                ' AddWithValue infers uniqueidentifier from the Guid, so the value is sent typed
                ' and no string formatting of the ID is involved.
                scmCommand.Parameters.AddWithValue("@TagID", guidTagID)
                Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                    dtData = New clsDthTag
                    sdaDataAdapter.Fill(dtData)
                End Using
            End Using

        Catch excError As System.Threading.ThreadAbortException
            ' Typically caused when the OS shuts down, like on Reboot.
            Throw

        Catch excError As Exception
            ' Handle exception
            ' This exception will contain a SqlException in the chain
            '  of inner exceptions.
            Throw New ApplicationException("clsDbhTag.GetDataTable: " & _
                                           "Error retrieving data from table ""hTag"": " & _
                                            excError.Message, _
                                            excError)

        End Try

        Return dtData
    End Function

    '''<summary>
    ''' Returns a clsDthTag filled with a record from the hTag table.
    ''' based on the PK.
    '''</summary>
    Friend Shared Overloads Function GetDataTableSort(ByVal strOrderBy As String, _
                                            ByVal scConnection As SqlClient.SqlConnection, _
                                            ByVal guidTagID As Guid _
                                           ) As clsDthTag

        ' strOrderBy is still compiled into the query, so it must be a valid column list even
        ' though at most one row can come back.
        Dim sSQL As String
        Dim dtData As clsDthTag

        Try
            ' Create a basic SELECT query.
            sSQL = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], " & _
                    "[TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], " & _
                    "[TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], " & _
                    "[TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], " & _
                    "[TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], " & _
                    "[TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                    "[TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                    "[TagImportedDate], [TagSentToNav] " & _
                    "FROM [hTag] " & _
                    "WHERE [TagID] = @TagID " & _
                    "ORDER BY " & CheckOrderBy(strOrderBy)

            ' retrieve the records.
            ' This code uses a "using" block for disposing of object in a 
            '  garenteed safe way.  This should help avoid connection timeouts.
            '  For more information see:
            '  "Using <object> As New <type>(...)".
            Using scmCommand As New SqlClient.SqlCommand(sSQL, scConnection)
                ' The Guid is sent as a typed uniqueidentifier value.
                scmCommand.Parameters.AddWithValue("@TagID", guidTagID)
                Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                    dtData = New clsDthTag
                    sdaDataAdapter.Fill(dtData)
                End Using
            End Using

        Catch excError As System.Threading.ThreadAbortException
            ' Typically caused when the OS shuts down, like on Reboot.
            Throw

        Catch excError As Exception
            ' Handle exception
            ' This exception will contain a SqlException in the chain
            '  of inner exceptions.
            Throw New ApplicationException("clsDbhTag.GetDataTable: " & _
                                           "Error retrieving data from table ""hTag"": " & _
                                            excError.Message, _
                                            excError)

        End Try

        Return dtData
    End Function

#End Region

#Region " GetDataSet Methods "

    '''<summary>
    ''' Returns a clsDshTag filled with all records from the hTag table.
    '''</summary>
    Friend Shared Overloads Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDshTag

        ' Returns every hTag row. Without an ORDER BY, the server does not guarantee the row
        ' order.
        Dim sSQL As String
        Dim dsData As clsDshTag

        Try
            ' Create a basic SELECT query.
            sSQL = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], " & _
                    "[TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], " & _
                    "[TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], " & _
                    "[TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], " & _
                    "[TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], " & _
                    "[TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                    "[TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                    "[TagImportedDate], [TagSentToNav] " & _
                    "FROM [hTag]"

            ' retrieve the records.
            ' This code uses a "using" block for disposing of object in a 
            '  garenteed safe way.  This should help avoid connection timeouts.
            '  For more information see:
            '  "Using <object> As New <type>(...)".
            Using scmCommand As New SqlClient.SqlCommand(sSQL, scConnection)
                ' As with the table methods, Fill opens and closes a closed connection and leaves
                ' an open one open.
                Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                    dsData = New clsDshTag
                    ' Rows are loaded into the DataSet table named "hTag". If the typed dataset
                    ' has no table with that name, Fill creates a new untyped one instead of
                    ' filling the typed table.
                    sdaDataAdapter.Fill(dsData, "hTag")
                End Using
            End Using

        Catch excError As System.Threading.ThreadAbortException
            ' Typically caused when the OS shuts down, like on Reboot.
            Throw

        Catch excError As Exception
            ' Handle exception
            ' This exception will contain a SqlException in the chain
            '  of inner exceptions.
            Throw New ApplicationException("clsDbhTag.GetDataSet: " & _
                                           "Error retrieving data from table ""hTag"": " & _
                                            excError.Message, _
                                            excError)

        End Try

        ' This line is reached only after Fill succeeds, so the result is never Nothing here.
        Return dsData
    End Function

    '''<summary>
    ''' Returns a clsDshTag filled with all records from the hTag table.
    '''</summary>
    Friend Shared Overloads Function GetDataSetSort(ByVal strOrderBy As String, _
                                          ByVal scConnection As SqlClient.SqlConnection _
                                         ) As clsDshTag

        ' Returns every hTag row sorted by strOrderBy. The order text is inserted as written and
        ' must name hTag columns.
        Dim sSQL As String
        Dim dsData As clsDshTag

        Try
            ' Create a basic SELECT query.
            sSQL = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], " & _
                    "[TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], " & _
                    "[TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], " & _
                    "[TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], " & _
                    "[TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], " & _
                    "[TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                    "[TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                    "[TagImportedDate], [TagSentToNav] " & _
                    "FROM [hTag] " & _
                    "ORDER BY " & CheckOrderBy(strOrderBy)

            ' retrieve the records.
            ' This code uses a "using" block for disposing of object in a 
            '  garenteed safe way.  This should help avoid connection timeouts.
            '  For more information see:
            '  "Using <object> As New <type>(...)".
            Using scmCommand As New SqlClient.SqlCommand(sSQL, scConnection)
                Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                    dsData = New clsDshTag
                    ' The table name "hTag" must match the typed table inside clsDshTag for the
                    ' rows to land there.
                    sdaDataAdapter.Fill(dsData, "hTag")
                End Using
            End Using

        Catch excError As System.Threading.ThreadAbortException
            ' Typically caused when the OS shuts down, like on Reboot.
            Throw

        Catch excError As Exception
            ' Handle exception
            ' This exception will contain a SqlException in the chain
            '  of inner exceptions.
            Throw New ApplicationException("clsDbhTag.GetDataSet: " & _
                                           "Error retrieving data from table ""hTag"": " & _
                                            excError.Message, _
                                            excError)

        End Try

        Return dsData
    End Function

    '''<summary>
    ''' Returns a clsDshTag containing records from the hTag
    ''' table that match the supplied paramters.
    '''</summary>
    Friend Shared Overloads Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, _
                                      ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                                     ) As clsDshTag

        ' This is the DataSet form of the equality filter: one "=" test per parameter, joined with
        ' AND. With no parameters, every row is returned.
        Dim sSQL As String
        Dim spParameter As SqlClient.SqlParameter
        Dim dsData As clsDshTag
        Dim lstWhere As New List(Of String)

        Try
            ' Create a basic SELECT query.
            sSQL = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], " & _
                    "[TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], " & _
                    "[TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], " & _
                    "[TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], " & _
                    "[TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], " & _
                    "[TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                    "[TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                    "[TagImportedDate], [TagSentToNav] " & _
                    "FROM [hTag]"

            ' Add any parameters used as part of the WHERE() clause.
            For Each spParameter In aspParams
                ' Without the '@', the generated placeholder would be read as a column name rather
                ' than a parameter.
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                                                   & spParameter.ParameterName)
                End If
                ' For example, "@TagGrowerNo" becomes "[TagGrowerNo] = @TagGrowerNo". The name
                ' after the '@' must be an hTag column.
                lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next
            ' Append the WHERE to the SQL Statement
            If lstWhere.Count > 0 Then
                sSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            ' retrieve the records.
            ' This code uses a "using" block for disposing of object in a 
            '  garenteed safe way.  This should help avoid connection timeouts.
            '  For more information see:
            '  "Using <object> As New <type>(...)".
            Using scmCommand As New SqlClient.SqlCommand(sSQL, scConnection)
                ' Each SqlParameter can belong to only one command, so the caller needs new
                ' parameter objects for every call.
                scmCommand.Parameters.AddRange(aspParams)
                Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                    dsData = New clsDshTag
                    ' The filtered rows go into the "hTag" table of a new clsDshTag.
                    sdaDataAdapter.Fill(dsData, "hTag")
                End Using
            End Using

        Catch excError As System.Threading.ThreadAbortException
            ' Typically caused when the OS shuts down, like on Reboot.
            Throw

        Catch excError As Exception
            ' Handle exception
            ' This exception will contain a SqlException in the chain
            '  of inner exceptions.
            Throw New ApplicationException("clsDbhTag.GetDataSet: " & _
                                           "Error retrieving data from table ""hTag"": " & _
                                            excError.Message, _
                                            excError)

        End Try

        Return dsData
    End Function

    '''<summary>
    ''' Returns a clsDshTag containing records from the hTag
    ''' table that match the supplied paramters.
    '''</summary>
    Friend Shared Overloads Function GetDataSetSort(ByVal strOrderBy As String, _
                                          ByVal scConnection As SqlClient.SqlConnection, _
                                          ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                                         ) As clsDshTag

        ' This applies the equality filter first, then sorts the result by strOrderBy.
        Dim sSQL As String
        Dim spParameter As SqlClient.SqlParameter
        Dim dsData As clsDshTag
        Dim lstWhere As New List(Of String)

        Try
            ' Create a basic SELECT query.
            sSQL = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], " & _
                    "[TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], " & _
                    "[TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], " & _
                    "[TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], " & _
                    "[TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], " & _
                    "[TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                    "[TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                    "[TagImportedDate], [TagSentToNav] " & _
                    "FROM [hTag]"

            ' Add any parameters used as part of the WHERE() clause.
            For Each spParameter In aspParams
                ' This check runs before the SQL text is built, so a bad name fails without
                ' contacting the server.
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                                                   & spParameter.ParameterName)
                End If
                lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next
            ' Append the WHERE to the SQL Statement
            If lstWhere.Count > 0 Then
                ' The ORDER BY text is appended after this WHERE clause, and both become one
                ' statement.
                sSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If
            ' Append the ORDER BY to the SQL Statement
            sSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            ' retrieve the records.
            ' This code uses a "using" block for disposing of object in a 
            '  garenteed safe way.  This should help avoid connection timeouts.
            '  For more information see:
            '  "Using <object> As New <type>(...)".
            Using scmCommand As New SqlClient.SqlCommand(sSQL, scConnection)
                ' The parameters must not already be attached to another command.
                scmCommand.Parameters.AddRange(aspParams)
                Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                    dsData = New clsDshTag
                    sdaDataAdapter.Fill(dsData, "hTag")
                End Using
            End Using

        Catch excError As System.Threading.ThreadAbortException
            ' Typically caused when the OS shuts down, like on Reboot.
            Throw

        Catch excError As Exception
            ' Handle exception
            ' This exception will contain a SqlException in the chain
            '  of inner exceptions.
            Throw New ApplicationException("clsDbhTag.GetDataSet: " & _
                                           "Error retrieving data from table ""hTag"": " & _
                                            excError.Message, _
                                            excError)

        End Try

        Return dsData
    End Function

    '''<summary>
    ''' Returns a clsDshTag containing records from the hTag
    ''' table that LIKE the supplied paramters.
    ''' WARNING:  If any of the supplied parameters are not strings,
    ''' this method will use a = for the comparison.
    '''</summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, _
                                          ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                                         ) As clsDshTag

        ' This is the DataSet form of the LIKE filter. String values use LIKE with caller-supplied
        ' wildcards, other types use "=", and all conditions are joined with AND.
        Dim sSQL As String
        Dim spParameter As SqlClient.SqlParameter
        Dim dsData As clsDshTag
        Dim lstWhere As New List(Of String)

        Try
            ' Create a basic SELECT query.
            sSQL = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], " & _
                    "[TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], " & _
                    "[TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], " & _
                    "[TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], " & _
                    "[TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], " & _
                    "[TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                    "[TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                    "[TagImportedDate], [TagSentToNav] " & _
                    "FROM [hTag]"

            ' Add any parameters used as part of the WHERE() clause.
            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                                                   & spParameter.ParameterName)
                End If
                ' A Nothing or DBNull value is not a String, so it gets "=" and, under the default
                ' ANSI_NULLS, matches no rows.
                If TypeOf spParameter.Value Is String Then
                    ' Wildcards must be in the value itself. "AB%" matches values starting with
                    ' AB, while "AB" alone matches only AB.
                    lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next
            ' Append the WHERE to the SQL Statement
            If lstWhere.Count > 0 Then
                sSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            ' retrieve the records.
            ' This code uses a "using" block for disposing of object in a 
            '  garenteed safe way.  This should help avoid connection timeouts.
            '  For more information see:
            '  "Using <object> As New <type>(...)".
            Using scmCommand As New SqlClient.SqlCommand(sSQL, scConnection)
                ' The parameters supply the values for the placeholders, so their names must match
                ' those placed in the WHERE clause.
                scmCommand.Parameters.AddRange(aspParams)
                Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                    dsData = New clsDshTag
                    ' The results load into the "hTag" table of a new clsDshTag, so an empty match
                    ' gives an empty table, not Nothing.
                    sdaDataAdapter.Fill(dsData, "hTag")
                End Using
            End Using

        Catch excError As System.Threading.ThreadAbortException
            ' Typically caused when the OS shuts down, like on Reboot.
            Throw

        Catch excError As Exception
            ' Handle exception
            ' This exception will contain a SqlException in the chain
            '  of inner exceptions.
            Throw New ApplicationException("clsDbhTag.GetDataSet: " & _
                                           "Error retrieving data from table ""hTag"": " & _
                                            excError.Message, _
                                            excError)

        End Try

        Return dsData
    End Function

#End Region

End Class
