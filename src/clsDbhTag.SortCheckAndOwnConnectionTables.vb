' Reads rows of the hTag table into clsDthTag tables or clsDshTag data sets through SqlClient,
' opening a new short-lived connection on each call. Every method starts from the same fixed
' column list. It may add a WHERE clause built from the names of caller-supplied SqlParameter
' objects, and it may add an ORDER BY that must first pass CheckOrderBy against the m_hsTagColumns
' whitelist. The Like variants compare string values with LIKE and all other values with equals.
' Thread aborts pass through unchanged; every other failure, including a rejected sort or
' parameter name, leaves as an ApplicationException that wraps the cause.
Partial Friend NotInheritable Class clsDbhTag

    ''' <summary>
    ''' Case-insensitive set of the column names a sort term may name. It holds the same names as
    ''' the SELECT lists below, so a column added to the queries must also be added here before
    ''' CheckOrderBy will accept sorting on it.
    ''' </summary>
    Private Shared ReadOnly m_hsTagColumns As New HashSet(Of String)(New String() { _
        "TagID", "TagTagNo", "TagRFiD", "TagARGTReferenceNo", "TagLocationCode", "TagTestModel", "TagPaddockNo", "TagSeason", "TagLotNo", "TagLevel", "TagSubAreaNo", "TagGroupNo", "TagBaleNo", "TagNoofBales", "TagNoofCores", "TagTotalCoreWgt", "TagNoofBaleTags", "TagNoofTestLabels", "TagCancelled", "TagTestResult", "TagTestLinesGenerated", "TagDescription", "TagInspector", "TagScheduledInspectionDate", "TagGrowerNo", "TagGrowerName", "TagPaddockName", "TagPrintSequence", "TagPrintSet", "TagReceipted", "TagDateCreated", "TagTimeCreated", "TagUserCreated", "TagGPSMappingRequired", "TagGPSMappingCompleted", "TagImportedDate", "TagSentToNav"}, StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Accepts only sort expressions made of the table's columns, each with an optional direction
    ''' </summary>
    ''' <param name="strOrderBy">SQL sort expression (column list and direction)</param>
    ''' <returns>The unchanged sort expression</returns>
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' Nothing is handed back with no check at all. Every other value, including an empty
        ' string, goes through the loop below.
        If strOrderBy Is Nothing Then Return strOrderBy
        ' Each comma-separated term is checked on its own. For example, "TagSeason DESC,
        ' [TagLotNo]" splits into "TagSeason DESC" and " [TagLotNo]", and both are accepted. An
        ' empty string or a trailing comma leaves an empty term, which the pattern cannot match,
        ' so the expression is rejected.
        For Each strPart As String In strOrderBy.Split(","c)
            ' The pattern allows surrounding spaces, an optional hTag or [hTag] prefix followed by
            ' a dot, and one word-character name, bare or bracketed, which is captured in "col".
            ' An optional ASC or DESC may follow, all case-insensitive. Terms such as "TagSeason +
            ' 1" or "TagSeason DESC NULLS" fail to match.
            Dim mtcPart As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(strPart, "^\s*(?:(?:\[hTag\]|hTag)\s*\.\s*)?(?:\[(?<col>\w+)\]|(?<col>\w+))(?:\s+(?:ASC|DESC))?\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' A term passes only if the pattern matched and the captured name is in the set,
            ' compared ignoring case, so "tagseason asc" is accepted. "1 DESC" matches the pattern
            ' but fails the set lookup. "Other.TagSeason" fails the pattern, because hTag is the
            ' only prefix allowed.
            If Not mtcPart.Success OrElse Not m_hsTagColumns.Contains(mtcPart.Groups("col").Value) Then
                ' The message quotes the whole expression, not just the failing term. The calling
                ' methods below run this inside their Try, so their general catch wraps this
                ' exception again.
                Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
            End If
        Next
        ' The input is returned exactly as given, so the caller concatenates the checked text
        ' straight into the ORDER BY clause.
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Loads the Tag data table sorted by the specified order
    ''' </summary>
    ''' <param name="strOrderBy">SQL sort expression (column list and direction)</param>
    ''' <returns>clsDthTag containing all Tag records</returns>
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDbhTag.clsDthTag
        ' This is assigned only inside the innermost Using. Every error path throws, so the Return
        ' at the end is reached only after Fill has succeeded.
        Dim dthTag As clsDbhTag.clsDthTag
        Try
            ' CheckOrderBy runs while the SQL string is built, inside the Try and before any
            ' connection opens. A rejected sort therefore never reaches the server; it comes back
            ' from the catch below as an ApplicationException whose InnerException holds the
            ' original rejection.
            Dim strSQL As String = "SELECT " _
         & "[TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] FROM [hTag] ORDER BY " & CheckOrderBy(strOrderBy)
            ' A new connection is made from the shared connection string on each call. The nested
            ' Using blocks dispose the connection, command and adapter even when Open or Fill
            ' throws.
            Using clnSQLConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                clnSQLConnection.Open()
                Using clnSQLCommand As New SqlClient.SqlCommand(strSQL, clnSQLConnection)
                    Using clnSQLDataAdapter As New SqlClient.SqlDataAdapter(clnSQLCommand)
                        dthTag = New clsDbhTag.clsDthTag
                        ' Because the connection is already open, Fill leaves it open and adds one
                        ' row per result row. An empty result gives an empty table, not Nothing.
                        clnSQLDataAdapter.Fill(dthTag)
                    End Using
                End Using
                clnSQLConnection.Close()
            End Using
        Catch thrException As Threading.ThreadAbortException
            Throw
        Catch exError As Exception
            ' The wrapper appends the original message to its own text and keeps the original
            ' exception as InnerException.
            Throw New ApplicationException("clsDbhTag.GetDataTable: Error retrieving data from table ""hTag"": " & exError.Message, exError)
        End Try
        Return dthTag
    End Function

    ''' <summary>
    ''' Loads the Tag data table using the specified filter parameters
    ''' </summary>
    ''' <param name="aspParams">Array of SqlParameter values to filter the table</param>
    ''' <returns>clsDthTag containing matching Tag records</returns>
    Friend Overloads Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbhTag.clsDthTag
        Dim dthTag As clsDbhTag.clsDthTag
        Try
            ' This list collects one condition per parameter. The conditions are joined with AND,
            ' so a row must satisfy every supplied filter.
            Dim lstWhere As New List(Of String)
            Dim strSQL As String = "SELECT " _
         & "[TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] FROM [hTag]"
            ' Each parameter's name also serves as the column name. For example, "@TagSeason"
            ' alone produces "[TagSeason] = @TagSeason". Adding "@TagLotNo" produces " WHERE
            ' [TagSeason] = @TagSeason AND [TagLotNo] = @TagLotNo".
            For Each spParam In aspParams
                ' A name without a leading "@" is rejected before any connection opens, because
                ' the name is used as the placeholder in the SQL text. Like the sort check, this
                ' rejection comes back wrapped by the catch below.
                If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                ' Trim strips "@" from both ends of the name to get the bracketed column. The
                ' value itself never enters the SQL text; the server receives it as a parameter.
                lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
            Next
            ' With no parameters the list stays empty, no WHERE is added, and every row of hTag is
            ' returned, the same result as GetDataSet but as a table.
            If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            Using clnSQLConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                clnSQLConnection.Open()
                Using clnSQLCommand As New SqlClient.SqlCommand(strSQL, clnSQLConnection)
                    ' The caller's own SqlParameter objects are attached to this command, and they
                    ' supply the values for the placeholders written into the WHERE clause above.
                    clnSQLCommand.Parameters.AddRange(aspParams)
                    Using clnSQLDataAdapter As New SqlClient.SqlDataAdapter(clnSQLCommand)
                        dthTag = New clsDbhTag.clsDthTag
                        ' The new table is filled only after the command and its parameters are
                        ' complete. The WHERE clause has no ORDER BY, so the server picks the row
                        ' order.
                        clnSQLDataAdapter.Fill(dthTag)
                    End Using
                End Using
                clnSQLConnection.Close()
            End Using
        Catch thrException As Threading.ThreadAbortException
            Throw
        Catch exError As Exception
            Throw New ApplicationException("clsDbhTag.GetDataTable: Error retrieving data from table ""hTag"": " & exError.Message, exError)
        End Try
        Return dthTag
    End Function

    ''' <summary>
    ''' Loads the Tag data table using the specified filter parameters
    ''' </summary>
    ''' <param name="strOrderBy">SQL sort expression (column list and direction)</param>
    ''' <param name="aspParams">Array of SqlParameter values to filter the table</param>
    ''' <returns>clsDthTag containing matching Tag records</returns>
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbhTag.clsDthTag
        Dim dthTag As clsDbhTag.clsDthTag
        Try
            ' This works like GetDataTable with parameters: one equality condition per parameter,
            ' all joined with AND.
            Dim lstWhere As New List(Of String)
            Dim strSQL As String = "SELECT " _
         & "[TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] FROM [hTag]"
            For Each spParam In aspParams
                ' The "@" check runs for each parameter before the sort is checked, so a bad
                ' parameter name is reported even when the sort expression is also invalid.
                If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
            Next
            If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            ' ORDER BY is appended after any WHERE clause, as SQL requires. The sort is checked
            ' only after the WHERE text is complete, but still inside the Try, so a bad sort is
            ' wrapped like other errors.
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)
            Using clnSQLConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                clnSQLConnection.Open()
                Using clnSQLCommand As New SqlClient.SqlCommand(strSQL, clnSQLConnection)
                    ' The parameters are attached after the SQL text, with its placeholders and
                    ' sort, is final.
                    clnSQLCommand.Parameters.AddRange(aspParams)
                    Using clnSQLDataAdapter As New SqlClient.SqlDataAdapter(clnSQLCommand)
                        dthTag = New clsDbhTag.clsDthTag
                        clnSQLDataAdapter.Fill(dthTag)
                    End Using
                End Using
                clnSQLConnection.Close()
            End Using
        Catch thrException As Threading.ThreadAbortException
            Throw
        Catch exError As Exception
            Throw New ApplicationException("clsDbhTag.GetDataTable: Error retrieving data from table ""hTag"": " & exError.Message, exError)
        End Try
        Return dthTag
    End Function

    ''' <summary>
    ''' Loads the Tag data table using the specified filter parameters, using the LIKE operator for strings.
    ''' </summary>
    ''' <param name="aspParams">Array of SqlParameter values to filter the table</param>
    ''' <returns>clsDthTag containing matching Tag records</returns>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbhTag.clsDthTag
        Dim dthTag As clsDbhTag.clsDthTag
        Try
            ' The conditions are joined with AND as in GetDataTable, but the comparison operator
            ' is chosen per parameter below.
            Dim lstWhere As New List(Of String)
            Dim strSQL As String = "SELECT " _
         & "[TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] FROM [hTag]"
            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                ' Only values whose runtime type is String use LIKE, so any wildcard must be part
                ' of the value itself. For example, "@TagGrowerName" set to "Smi%" produces
                ' "[TagGrowerName] LIKE @TagGrowerName" and matches names that start with "Smi".
                If TypeOf spParam.Value Is String Then
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                Else
                    ' Numbers, dates, Guids, Booleans and DBNull.Value are not String, so they
                    ' keep the equality comparison used by GetDataTable.
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                End If
            Next
            ' Zero parameters again means no WHERE and all rows. Mixed parameters produce a mix of
            ' LIKE and "=" conditions joined with AND.
            If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            Using clnSQLConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                clnSQLConnection.Open()
                Using clnSQLCommand As New SqlClient.SqlCommand(strSQL, clnSQLConnection)
                    ' The values, wildcards included, travel as parameters. Only the column names
                    ' and operators appear in the SQL text.
                    clnSQLCommand.Parameters.AddRange(aspParams)
                    Using clnSQLDataAdapter As New SqlClient.SqlDataAdapter(clnSQLCommand)
                        dthTag = New clsDbhTag.clsDthTag
                        clnSQLDataAdapter.Fill(dthTag)
                    End Using
                End Using
                clnSQLConnection.Close()
            End Using
        Catch thrException As Threading.ThreadAbortException
            Throw
        Catch exError As Exception
            Throw New ApplicationException("clsDbhTag.GetDataTable: Error retrieving data from table ""hTag"": " & exError.Message, exError)
        End Try
        Return dthTag
    End Function

    ''' <summary>
    ''' Loads the Tag data table using the specified filter parameters, using the LIKE operator for strings.
    ''' </summary>
    ''' <param name="strOrderBy">SQL sort expression (column list and direction)</param>
    ''' <param name="aspParams">Array of SqlParameter values to filter the table</param>
    ''' <returns>clsDthTag containing matching Tag records</returns>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbhTag.clsDthTag
        Dim dthTag As clsDbhTag.clsDthTag
        Try
            Dim lstWhere As New List(Of String)
            Dim strSQL As String = "SELECT " _
         & "[TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] FROM [hTag]"
            For Each spParam In aspParams
                ' The same "@" rule applies as in GetDataTableLike, checked for each parameter
                ' before its operator is chosen.
                If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                ' A String value selects LIKE, exactly as in GetDataTableLike. Passing "12%" for a
                ' text column matches every value that starts with "12".
                If TypeOf spParam.Value Is String Then
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                Else
                    ' Every other value type is compared with "=", so a Guid key or a date still
                    ' needs an exact match.
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            ' The checked sort follows the mixed LIKE and equality WHERE clause. An invalid sort
            ' throws before the connection is opened.
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)
            Using clnSQLConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                clnSQLConnection.Open()
                Using clnSQLCommand As New SqlClient.SqlCommand(strSQL, clnSQLConnection)
                    ' All the caller's parameters are attached, whichever operator each one was
                    ' given in the WHERE text.
                    clnSQLCommand.Parameters.AddRange(aspParams)
                    Using clnSQLDataAdapter As New SqlClient.SqlDataAdapter(clnSQLCommand)
                        dthTag = New clsDbhTag.clsDthTag
                        clnSQLDataAdapter.Fill(dthTag)
                    End Using
                End Using
                clnSQLConnection.Close()
            End Using
        Catch thrException As Threading.ThreadAbortException
            Throw
        Catch exError As Exception
            Throw New ApplicationException("clsDbhTag.GetDataTable: Error retrieving data from table ""hTag"": " & exError.Message, exError)
        End Try
        Return dthTag
    End Function

    ''' <summary>
    ''' Loads one record from the Tag Table into the clsDthTag DataTable
    ''' </summary>
    ''' <param name="guidTagID">(Primary Key) GUID Value</param>
    ''' <returns>clsDthTag containing the matching record</returns>
    Friend Overloads Shared Function GetDataTable(ByVal guidTagID As System.Guid) As clsDbhTag.clsDthTag
        Dim dthTag As clsDbhTag.clsDthTag
        Try
            ' The key is the only filter. The WHERE is fixed text and the value goes in through
            ' the @TagID placeholder, so no name checks are needed here.
            Dim strSQL As String = "SELECT " _
         & "[TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] FROM [hTag]" _
         & " WHERE [TagID] = @TagID"
            Using clnSQLConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                clnSQLConnection.Open()
                Using clnSQLCommand As New SqlClient.SqlCommand(strSQL, clnSQLConnection)
                    ' AddWithValue infers the parameter type from the Guid, so the key is sent as
                    ' a UniqueIdentifier. A key with no matching row gives an empty table.
                    clnSQLCommand.Parameters.AddWithValue("@TagID", guidTagID)
                    Using clnSQLDataAdapter As New SqlClient.SqlDataAdapter(clnSQLCommand)
                        dthTag = New clsDbhTag.clsDthTag
                        ' One row is expected when TagID identifies a single record. The table
                        ' holds whatever rows the key matches.
                        clnSQLDataAdapter.Fill(dthTag)
                    End Using
                End Using
                clnSQLConnection.Close()
            End Using
        Catch thrException As Threading.ThreadAbortException
            Throw
        Catch exError As Exception
            Throw New ApplicationException("clsDbhTag.GetDataTable: Error retrieving data from table ""hTag"": " & exError.Message, exError)
        End Try
        Return dthTag
    End Function

    ''' <summary>
    ''' Loads one record from the Tag Table into the clsDthTag DataTable
    ''' </summary>
    ''' <param name="strOrderBy">SQL sort expression (column list and direction)</param>
    ''' <param name="guidTagID">(Primary Key) GUID Value</param>
    ''' <returns>clsDthTag containing the matching record</returns>
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidTagID As System.Guid) As clsDbhTag.clsDthTag
        Dim dthTag As clsDbhTag.clsDthTag
        Try
            ' The fixed key filter is combined with a checked sort, and ORDER BY follows the WHERE
            ' in the text.
            Dim strSQL As String = "SELECT " _
         & "[TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] FROM [hTag]" _
         & " WHERE [TagID] = @TagID" _
         & " ORDER BY " & CheckOrderBy(strOrderBy)
            Using clnSQLConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                clnSQLConnection.Open()
                Using clnSQLCommand As New SqlClient.SqlCommand(strSQL, clnSQLConnection)
                    ' The sort text is already part of strSQL when the key value is attached, and
                    ' only the key travels as a parameter.
                    clnSQLCommand.Parameters.AddWithValue("@TagID", guidTagID)
                    Using clnSQLDataAdapter As New SqlClient.SqlDataAdapter(clnSQLCommand)
                        dthTag = New clsDbhTag.clsDthTag
                        clnSQLDataAdapter.Fill(dthTag)
                    End Using
                End Using
                clnSQLConnection.Close()
            End Using
        Catch thrException As Threading.ThreadAbortException
            Throw
        Catch exError As Exception
            Throw New ApplicationException("clsDbhTag.GetDataTable: Error retrieving data from table ""hTag"": " & exError.Message, exError)
        End Try
        Return dthTag
    End Function

    ''' <summary>
    ''' Loads each record from the Tag Table into the clsDshTag DataSet
    ''' </summary>
    ''' <returns>clsDshTag containing all records</returns>
    Friend Overloads Shared Function GetDataSet() As clsDshTag
        Dim dshTag As clsDshTag
        Try
            ' There is no WHERE and no ORDER BY, so every row of hTag is returned in the order the
            ' server chooses.
            Dim strSQL As String = "SELECT " _
         & "[TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] FROM [hTag]"
            Using clnSQLConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                clnSQLConnection.Open()
                Using clnSQLCommand As New SqlClient.SqlCommand(strSQL, clnSQLConnection)
                    Using clnSQLDataAdapter As New SqlClient.SqlDataAdapter(clnSQLCommand)
                        dshTag = New clsDshTag
                        ' Rows are placed in the DataTable named "hTag" within the new data set.
                        ' Fill creates that table if the data set does not already contain one
                        ' with that name.
                        clnSQLDataAdapter.Fill(dshTag, "hTag")
                    End Using
                End Using
                clnSQLConnection.Close()
            End Using
        Catch thrException As Threading.ThreadAbortException
            Throw
        Catch exError As Exception
            ' The wrapping is the same as in the table-returning methods, but the message carries
            ' the GetDataSet prefix.
            Throw New ApplicationException("clsDbhTag.GetDataSet: Error retrieving data from table ""hTag"": " & exError.Message, exError)
        End Try
        Return dshTag
    End Function

    ''' <summary>
    ''' Loads each record from the Tag Table into the clsDshTag DataSet
    ''' </summary>
    ''' <param name="strOrderBy">SQL sort expression (column list and direction)</param>
    ''' <returns>clsDshTag containing all records</returns>
    Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDshTag
        Dim dshTag As clsDshTag
        Try
            ' Here CheckOrderBy is the only input check. Any accepted expression sorts the full
            ' table, and a rejected one throws before a connection opens.
            Dim strSQL As String = "SELECT " _
         & "[TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] FROM [hTag] ORDER BY " & CheckOrderBy(strOrderBy)
            Using clnSQLConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                clnSQLConnection.Open()
                Using clnSQLCommand As New SqlClient.SqlCommand(strSQL, clnSQLConnection)
                    Using clnSQLDataAdapter As New SqlClient.SqlDataAdapter(clnSQLCommand)
                        dshTag = New clsDshTag
                        ' The sorted rows go into the "hTag" table of the data set, keeping the
                        ' server's ORDER BY sequence.
                        clnSQLDataAdapter.Fill(dshTag, "hTag")
                    End Using
                End Using
                clnSQLConnection.Close()
            End Using
        Catch thrException As Threading.ThreadAbortException
            Throw
        Catch exError As Exception
            Throw New ApplicationException("clsDbhTag.GetDataSet: Error retrieving data from table ""hTag"": " & exError.Message, exError)
        End Try
        Return dshTag
    End Function

    ''' <summary>
    ''' Loads the Tag data set using the specified filter parameters
    ''' </summary>
    ''' <param name="aspParams">Array of SqlParameter values to filter the data set</param>
    ''' <returns>clsDshTag containing matching Tag records</returns>
    Friend Overloads Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDshTag
        Dim dshTag As clsDshTag
        Try
            Dim lstWhere As New List(Of String)
            ' This builds the same equality-only WHERE as GetDataTable with parameters; only the
            ' container for the results differs.
            Dim strSQL As String = "SELECT " _
         & "[TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] FROM [hTag]"
            For Each spParam In aspParams
                ' Each name must start with "@", because it becomes both the placeholder and, once
                ' trimmed, the column name.
                If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
            Next
            ' No parameters means the data set receives every row of hTag.
            If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            Using clnSQLConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                clnSQLConnection.Open()
                Using clnSQLCommand As New SqlClient.SqlCommand(strSQL, clnSQLConnection)
                    ' The caller's parameters supply the values for the "[Column] = @Column"
                    ' conditions built above.
                    clnSQLCommand.Parameters.AddRange(aspParams)
                    Using clnSQLDataAdapter As New SqlClient.SqlDataAdapter(clnSQLCommand)
                        dshTag = New clsDshTag
                        ' The filtered rows go into the "hTag" table of the new data set.
                        clnSQLDataAdapter.Fill(dshTag, "hTag")
                    End Using
                End Using
                clnSQLConnection.Close()
            End Using
        Catch thrException As Threading.ThreadAbortException
            Throw
        Catch exError As Exception
            Throw New ApplicationException("clsDbhTag.GetDataSet: Error retrieving data from table ""hTag"": " & exError.Message, exError)
        End Try
        Return dshTag
    End Function

    ''' <summary>
    ''' Loads the Tag data set using the specified filter parameters
    ''' </summary>
    ''' <param name="strOrderBy">SQL sort expression (column list and direction)</param>
    ''' <param name="aspParams">Array of SqlParameter values to filter the data set</param>
    ''' <returns>clsDshTag containing matching Tag records</returns>
    Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDshTag
        Dim dshTag As clsDshTag
        Try
            Dim lstWhere As New List(Of String)
            ' This is the most complete data set query: an equality WHERE from the parameters
            ' followed by a checked ORDER BY.
            Dim strSQL As String = "SELECT " _
         & "[TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], [TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], [TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], [TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], [TagDateCreated], [TagTimeCreated], [TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], [TagSentToNav] FROM [hTag]"
            For Each spParam In aspParams
                ' As in the other filtered methods, a bad name stops the call before the sort
                ' check and before any connection opens.
                If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
            Next
            If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            ' The sort is appended last, after any WHERE clause. A Nothing sort skips
            ' CheckOrderBy's loop and leaves the clause ending in "ORDER BY ".
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)
            Using clnSQLConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                clnSQLConnection.Open()
                Using clnSQLCommand As New SqlClient.SqlCommand(strSQL, clnSQLConnection)
                    ' The parameters are attached once the statement text, including the sort, is
                    ' complete.
                    clnSQLCommand.Parameters.AddRange(aspParams)
                    Using clnSQLDataAdapter As New SqlClient.SqlDataAdapter(clnSQLCommand)
                        dshTag = New clsDshTag
                        ' The sorted, filtered rows go into the data set's "hTag" table.
                        clnSQLDataAdapter.Fill(dshTag, "hTag")
                    End Using
                End Using
                clnSQLConnection.Close()
            End Using
        Catch thrException As Threading.ThreadAbortException
            Throw
        Catch exError As Exception
            Throw New ApplicationException("clsDbhTag.GetDataSet: Error retrieving data from table ""hTag"": " & exError.Message, exError)
        End Try
        ' This is reached only after Fill succeeds. Every error path above throws, so the method
        ' never returns an unfilled data set.
        Return dshTag
    End Function

End Class
