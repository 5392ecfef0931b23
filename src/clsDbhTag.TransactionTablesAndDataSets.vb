Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbhTag

    #Region "  Utility Methods  "

        ' Get table for given WHERE clause parameters.
        Friend Shared Overloads Function GetDataTable(ByVal scConnection As SqlConnection,
                                            ByVal stTransaction As SqlTransaction,
                                            ByVal ParamArray aspParams() As SqlParameter) _
                                            As clsDbhTag.clsDthTag
            ' Prefixes the message of any failure wrapped below. Each parameter "@Name" becomes
            ' the condition "[Name] = @Name", and the conditions are joined with AND. With no
            ' parameters the query returns every row of hTag. A new clsDthTag comes back even when
            ' nothing matches, so callers get an empty table rather than Nothing.
            Const THIS_METHOD_NAME As String = "clsDbhTag.GetDataTable"

            ' When the connection has a pending transaction, that transaction must be passed in
            ' stTransaction, because SqlClient refuses to run a command on such a connection
            ' without it. Nothing is acceptable when there is no transaction.
            Try

                ' Build SQL command
                Dim strSql As String
                ' Holds one condition per parameter, in the order the parameters were passed.
                Dim lstWhere As New Generic.List(Of String)
                ' SELECT
                strSql = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " &
                         "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], " &
                         "[TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], " &
                         "[TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                         "[TagNoofTestLabels], [TagCancelled], [TagTestResult], " &
                         "[TagTestLinesGenerated], [TagDescription], [TagInspector], " &
                         "[TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                         "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " &
                         "[TagDateCreated], [TagTimeCreated], [TagUserCreated], " &
                         "[TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], " &
                         "[TagSentToNav] FROM [hTag]"
                ' Build WHERE clause
                For Each spWhere As SqlParameter In aspParams
                    ' T-SQL needs the leading '@' on a parameter referenced in the text. The check
                    ' gives a clear message naming the parameter before any SQL is sent.
                    If Not spWhere.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " &
                          spWhere.ParameterName)
                    End If
                    ' Trim strips '@' from both ends of the name, so "@TagGrowerNo" gives
                    ' "[TagGrowerNo] = @TagGrowerNo". What remains must be exactly a column name
                    ' of hTag, or the query fails when it runs.
                    lstWhere.Add("[" & spWhere.ParameterName.Trim(New Char() {"@"c}) & "] = " &
                                 spWhere.ParameterName)
                Next spWhere
                ' With no parameters no WHERE is added, and all rows are read.
                If lstWhere.Count > 0 Then
                    strSql += " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' Create command, add parameters, and fill table 
                Using cmdToExecute As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    ' Add parameters
                    cmdToExecute.Parameters.AddRange(aspParams)
                    ' Fill opens a closed connection and closes it again afterwards, and it leaves
                    ' an already open connection open. Result columns are matched to the typed
                    ' table by name. Under the adapter's default schema handling, a selected
                    ' column whose name differs from the table's is added as an extra column
                    ' instead of filling the typed one.
                    Using adtToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Create a datatable that will be filled with the data retrieved from the command
                        GetDataTable = New clsDthTag
                        ' This will initialise the command and retrieve the data that will be filled in the datatable
                        adtToFill.Fill(GetDataTable)
                    End Using ' adtToFill
                End Using ' cmdToExecute

            Catch ex As Threading.ThreadAbortException
                ' Caught ahead of the general handler so that an abort passes up unchanged instead
                ' of being wrapped in ApplicationException.
                Throw 'To allow ExitThread steps to be completed...
            Catch ex As Exception
                ' Error in something we expected to work.
                Throw New ApplicationException(
                  THIS_METHOD_NAME & ": Error retrieving data from table ""hTag"": " & ex.Message, ex)
            End Try

        End Function


        ' Get table for given WHERE clause parameters and sort order.
        Friend Shared Overloads Function GetDataTableSort(ByVal strOrderBy As String,
                                                ByVal scConnection As SqlConnection,
                                                ByVal stTransaction As SqlTransaction,
                                                ByVal ParamArray aspParams() As SqlParameter) _
                                                As clsDbhTag.clsDthTag
            ' Filters the same way as GetDataTable, then appends strOrderBy after the WHERE
            ' clause. strOrderBy is inserted as written once CheckOrderBy has passed it, so it must
            ' be a valid sort list such as "[TagGrowerNo], [TagBaleNo] DESC". An empty string is
            ' refused by that check.
            Const THIS_METHOD_NAME As String = "clsDbhTag.GetDataTable"

            Try

                ' Build SQL command
                Dim strSql As String
                Dim lstWhere As New Generic.List(Of String)
                ' SELECT
                strSql = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " &
                         "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], " &
                         "[TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], " &
                         "[TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                         "[TagNoofTestLabels], [TagCancelled], [TagTestResult], " &
                         "[TagTestLinesGenerated], [TagDescription], [TagInspector], " &
                         "[TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                         "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " &
                         "[TagDateCreated], [TagTimeCreated], [TagUserCreated], " &
                         "[TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], " &
                         "[TagSentToNav] FROM [hTag]"
                ' Build WHERE clause
                For Each spWhere As SqlParameter In aspParams
                    ' The name must start with '@', because its trimmed form is also used as the
                    ' column name.
                    If Not spWhere.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " &
                          spWhere.ParameterName)
                    End If
                    lstWhere.Add("[" & spWhere.ParameterName.Trim(New Char() {"@"c}) & "] = " &
                                 spWhere.ParameterName)
                Next spWhere
                ' Skipped when there are no parameters, so the sort then applies to the whole
                ' table.
                If lstWhere.Count > 0 Then
                    ' Example: "@TagSeason" and "@TagGrowerNo" give " WHERE [TagSeason] =
                    ' @TagSeason AND [TagGrowerNo] = @TagGrowerNo". This must be appended before
                    ' ORDER BY, because T-SQL requires WHERE to come first.
                    strSql += " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' Add sort order
                strSql += " ORDER BY " & CheckOrderBy(strOrderBy)
                ' Create command, add parameters, and fill table 
                Using cmdToExecute As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    ' Add parameters
                    cmdToExecute.Parameters.AddRange(aspParams)
                    ' AddRange attaches the caller's own parameter objects to this command. A
                    ' SqlParameter can belong to only one parameter collection, so each call needs
                    ' newly created parameter objects. Passing the same objects again raises an
                    ' error, which is then wrapped in ApplicationException.
                    Using adtToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Create a datatable that will be filled with the data retrieved from the command
                        GetDataTableSort = New clsDthTag
                        ' This will initialise the command and retrieve the data that will be filled in the datatable
                        adtToFill.Fill(GetDataTableSort)
                    End Using ' adtToFill
                End Using ' cmdToExecute

            Catch ex As Threading.ThreadAbortException
                Throw 'To allow ExitThread steps to be completed...
            Catch ex As Exception
                ' Error in something we expected to work.
                Throw New ApplicationException(
                  THIS_METHOD_NAME & ": Error retrieving data from table ""hTag"": " & ex.Message, ex)
            End Try

        End Function

        ' Get table for given WHERE 'LIKE' clause parameters.
        Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection,
                                                ByVal stTransaction As SqlTransaction,
                                                ByVal ParamArray aspParams() As SqlParameter) _
                                                As clsDbhTag.clsDthTag
            ' String values become patterns, as in "[TagGrowerName] LIKE @TagGrowerName", so the
            ' caller supplies any wildcards. For example, "Sm%" matches every name starting with
            ' "Sm". The characters '%', '_' and '[' inside a value act as wildcards, so a literal
            ' underscore matches any single character. Values of other types are compared with
            ' "=", as in GetDataTable.
            Const THIS_METHOD_NAME As String = "clsDbhTag.GetDataTable"

            Try

                ' Build SQL command
                Dim strSql As String
                Dim lstWhere As New Generic.List(Of String)
                ' SELECT
                strSql = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " &
                         "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], " &
                         "[TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], " &
                         "[TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                         "[TagNoofTestLabels], [TagCancelled], [TagTestResult], " &
                         "[TagTestLinesGenerated], [TagDescription], [TagInspector], " &
                         "[TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                         "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " &
                         "[TagDateCreated], [TagTimeCreated], [TagUserCreated], " &
                         "[TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], " &
                         "[TagSentToNav] FROM [hTag]"
                ' Build WHERE clause
                For Each spWhere As SqlParameter In aspParams
                    ' The same '@' rule applies here as in the equality filters.
                    If Not spWhere.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " &
                          spWhere.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on DbType. A number
                    ' passed as the string "12" is matched with LIKE. DBNull.Value and Nothing
                    ' fall through to "=". Under the default ANSI_NULLS setting, "= NULL" matches
                    ' no rows.
                    If TypeOf spWhere.Value Is String Then
                        lstWhere.Add("[" & spWhere.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " &
                                       spWhere.ParameterName)
                    Else
                        lstWhere.Add("[" & spWhere.ParameterName.Trim(New Char() {"@"c}) & "] = " &
                                     spWhere.ParameterName)
                    End If
                Next spWhere
                ' With no parameters this reads all rows, exactly as GetDataSet does.
                If lstWhere.Count > 0 Then
                    strSql += " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' Create command, add parameters, and fill table 
                Using cmdToExecute As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    ' Add parameters
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using adtToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Create a datatable that will be filled with the data retrieved from the command
                        GetDataTableLike = New clsDthTag
                        ' This will initialise the command and retrieve the data that will be filled in the datatable
                        adtToFill.Fill(GetDataTableLike)
                    End Using ' adtToFill
                End Using ' cmdToExecute

            Catch ex As Threading.ThreadAbortException
                Throw 'To allow ExitThread steps to be completed...
            Catch ex As Exception
                ' Error in something we expected to work.
                Throw New ApplicationException(
                  THIS_METHOD_NAME & ": Error retrieving data from table ""hTag"": " & ex.Message, ex)
            End Try

        End Function

        ' Get table for given WHERE 'LIKE' clause parameters and sort order.
        Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String,
                                                    ByVal scConnection As SqlConnection,
                                                    ByVal stTransaction As SqlTransaction,
                                                    ByVal ParamArray aspParams() As SqlParameter) _
                                                    As clsDbhTag.clsDthTag
            ' Combines the LIKE filtering of GetDataTableLike with the verbatim strOrderBy of
            ' GetDataTableSort. The sort is appended after the WHERE clause.
            Const THIS_METHOD_NAME As String = "clsDbhTag.GetDataTable"

            Try

                ' Build SQL command
                Dim strSql As String
                Dim lstWhere As New Generic.List(Of String)
                ' SELECT
                strSql = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " &
                         "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], " &
                         "[TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], " &
                         "[TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                         "[TagNoofTestLabels], [TagCancelled], [TagTestResult], " &
                         "[TagTestLinesGenerated], [TagDescription], [TagInspector], " &
                         "[TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                         "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " &
                         "[TagDateCreated], [TagTimeCreated], [TagUserCreated], " &
                         "[TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], " &
                         "[TagSentToNav] FROM [hTag]"
                ' Build WHERE clause
                For Each spWhere As SqlParameter In aspParams
                    If Not spWhere.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " &
                          spWhere.ParameterName)
                    End If
                    ' String values use LIKE and all other values use "=", decided by the runtime
                    ' type of Value.
                    If TypeOf spWhere.Value Is String Then
                        lstWhere.Add("[" & spWhere.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " &
                                       spWhere.ParameterName)
                    Else
                        lstWhere.Add("[" & spWhere.ParameterName.Trim(New Char() {"@"c}) & "] = " &
                                     spWhere.ParameterName)
                    End If
                Next spWhere
                If lstWhere.Count > 0 Then
                    strSql += " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' Add sort order
                strSql += " ORDER BY " & CheckOrderBy(strOrderBy)
                ' Create command, add parameters, and fill table 
                Using cmdToExecute As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    ' Add parameters
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using adtToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Create a datatable that will be filled with the data retrieved from the command
                        GetDataTableLikeSort = New clsDthTag
                        ' This will initialise the command and retrieve the data that will be filled in the datatable
                        adtToFill.Fill(GetDataTableLikeSort)
                    End Using ' adtToFill
                End Using ' cmdToExecute

            Catch ex As Threading.ThreadAbortException
                Throw 'To allow ExitThread steps to be completed...
            Catch ex As Exception
                ' Error in something we expected to work.
                Throw New ApplicationException(
                  THIS_METHOD_NAME & ": Error retrieving data from table ""hTag"": " & ex.Message, ex)
            End Try

        End Function

        ' Get table for given tag ID.
        Friend Shared Overloads Function GetDataTable(ByVal scConnection As SqlConnection,
                                            ByVal stTransaction As SqlTransaction,
                                            ByVal guidTagID As Guid) _
                                            As clsDbhTag.clsDthTag
            ' Looks up rows by TagID. AddWithValue with a Guid sends the value as
            ' uniqueidentifier. An ID with no row gives an empty table.
            Const THIS_METHOD_NAME As String = "clsDbhTag.GetDataTable"

            Try

                ' Build SQL command
                Dim strSql As String = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " &
                         "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], " &
                         "[TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], " &
                         "[TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                         "[TagNoofTestLabels], [TagCancelled], [TagTestResult], " &
                         "[TagTestLinesGenerated], [TagDescription], [TagInspector], " &
                         "[TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                         "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " &
                         "[TagDateCreated], [TagTimeCreated], [TagUserCreated], " &
                         "[TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], " &
                         "[TagSentToNav] FROM [hTag] WHERE [TagID] = @TagID"
                ' Create command, add parameters, and fill table 
                Using cmdToExecute As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    ' Add parameters
                    cmdToExecute.Parameters.AddWithValue("@TagID", guidTagID)
                    Using adtToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Create a datatable that will be filled with the data retrieved from the command
                        GetDataTable = New clsDthTag
                        ' This will initialise the command and retrieve the data that will be filled in the datatable
                        adtToFill.Fill(GetDataTable)
                    End Using ' adtToFill
                End Using ' cmdToExecute

            Catch ex As Threading.ThreadAbortException
                Throw 'To allow ExitThread steps to be completed...
            Catch ex As Exception
                ' Error in something we expected to work.
                Throw New ApplicationException(
                  THIS_METHOD_NAME & ": Error retrieving data from table ""hTag"": " & ex.Message, ex)
            End Try

        End Function

        ' Get table for given tag ID and sort order.
        Friend Shared Overloads Function GetDataTableSort(ByVal strOrderBy As String,
                                                ByVal scConnection As SqlConnection,
                                                ByVal stTransaction As SqlTransaction,
                                                ByVal guidTagID As Guid) _
                                                As clsDbhTag.clsDthTag
            ' Same lookup by TagID, with strOrderBy appended verbatim after the WHERE clause.
            Const THIS_METHOD_NAME As String = "clsDbhTag.GetDataTable"

            Try

                ' Build SQL command
                Dim strSql As String = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " &
                         "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], " &
                         "[TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], " &
                         "[TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                         "[TagNoofTestLabels], [TagCancelled], [TagTestResult], " &
                         "[TagTestLinesGenerated], [TagDescription], [TagInspector], " &
                         "[TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                         "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " &
                         "[TagDateCreated], [TagTimeCreated], [TagUserCreated], " &
                         "[TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], " &
                         "[TagSentToNav] FROM [hTag] WHERE [TagID] = @TagID ORDER BY " & CheckOrderBy(strOrderBy)
                ' Create command, add parameters, and fill table 
                Using cmdToExecute As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    ' Add parameters
                    cmdToExecute.Parameters.AddWithValue("@TagID", guidTagID)
                    Using adtToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Create a datatable that will be filled with the data retrieved from the command
                        GetDataTableSort = New clsDthTag
                        ' This will initialise the command and retrieve the data that will be filled in the datatable
                        adtToFill.Fill(GetDataTableSort)
                    End Using ' adtToFill
                End Using ' cmdToExecute

            Catch ex As Threading.ThreadAbortException
                Throw 'To allow ExitThread steps to be completed...
            Catch ex As Exception
                ' Error in something we expected to work.
                Throw New ApplicationException(
                  THIS_METHOD_NAME & ": Error retrieving data from table ""hTag"": " & ex.Message, ex)
            End Try

        End Function

        ' Get dataset with all rows.
        Friend Shared Overloads Function GetDataSet(ByVal scConnection As SqlConnection,
                                          ByVal stTransaction As SqlTransaction) _
                                          As clsDshTag
            ' Reads all of hTag with no filter, so the whole table is loaded into memory.
            Const THIS_METHOD_NAME As String = "clsDbhTag.GetDataSet"

            Try

                ' Build SQL command
                Dim strSql As String = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " &
                         "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], " &
                         "[TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], " &
                         "[TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                         "[TagNoofTestLabels], [TagCancelled], [TagTestResult], " &
                         "[TagTestLinesGenerated], [TagDescription], [TagInspector], " &
                         "[TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                         "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " &
                         "[TagDateCreated], [TagTimeCreated], [TagUserCreated], " &
                         "[TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], " &
                         "[TagSentToNav] FROM [hTag]"
                ' Create command and fill dataset
                Using cmdToExecute As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    ' Rows go into the dataset table named "hTag", so callers must read from that
                    ' name. If clsDshTag had no table by that name, Fill would create an untyped
                    ' one.
                    Using adtToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Create a dataset that will be filled with the data retrieved from the command
                        GetDataSet = New clsDshTag
                        ' This will initialise the command and retrieve the data that will be filled in the dataset
                        adtToFill.Fill(GetDataSet, "hTag")
                    End Using ' adtToFill
                End Using ' cmdToExecute

            Catch ex As Threading.ThreadAbortException
                Throw 'To allow ExitThread steps to be completed...
            Catch ex As Exception
                ' Error in something we expected to work.
                Throw New ApplicationException(
                  THIS_METHOD_NAME & ": Error retrieving data from table ""hTag"": " & ex.Message, ex)
            End Try

        End Function

        ' Get dataset with all rows in given sort order.
        Friend Shared Overloads Function GetDataSetSort(ByVal strOrderBy As String,
                                              ByVal scConnection As SqlConnection,
                                              ByVal stTransaction As SqlTransaction) _
                                              As clsDshTag
            ' Reads all rows of hTag, sorted by strOrderBy. strOrderBy must be a valid sort list
            ' and must not be empty.
            Const THIS_METHOD_NAME As String = "clsDbhTag.GetDataSet"

            Try

                ' Build SQL command
                Dim strSql As String = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " &
                         "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], " &
                         "[TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], " &
                         "[TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                         "[TagNoofTestLabels], [TagCancelled], [TagTestResult], " &
                         "[TagTestLinesGenerated], [TagDescription], [TagInspector], " &
                         "[TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                         "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " &
                         "[TagDateCreated], [TagTimeCreated], [TagUserCreated], " &
                         "[TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], " &
                         "[TagSentToNav] FROM [hTag] ORDER BY " & CheckOrderBy(strOrderBy)
                ' Create command and fill dataset
                Using cmdToExecute As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    Using adtToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Create a dataset that will be filled with the data retrieved from the command
                        GetDataSetSort = New clsDshTag
                        ' This will initialise the command and retrieve the data that will be filled in the dataset
                        adtToFill.Fill(GetDataSetSort, "hTag")
                    End Using ' adtToFill
                End Using ' cmdToExecute

            Catch ex As Threading.ThreadAbortException
                Throw 'To allow ExitThread steps to be completed...
            Catch ex As Exception
                ' Error in something we expected to work.
                Throw New ApplicationException(
                  THIS_METHOD_NAME & ": Error retrieving data from table ""hTag"": " & ex.Message, ex)
            End Try

        End Function

        ' Get dataset for given WHERE clause parameters.
        Friend Shared Overloads Function GetDataSet(ByVal scConnection As SqlConnection,
                                          ByVal stTransaction As SqlTransaction,
                                          ByVal ParamArray aspParams() As SqlParameter) _
                                          As clsDshTag
            ' Uses the equality filters of GetDataTable, but fills the "hTag" table of a new
            ' clsDshTag. With no parameters every row is returned.
            Const THIS_METHOD_NAME As String = "clsDbhTag.GetDataSet"

            Try

                ' Build SQL command
                Dim strSql As String
                Dim lstWhere As New Generic.List(Of String)
                ' SELECT
                strSql = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " &
                         "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], " &
                         "[TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], " &
                         "[TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                         "[TagNoofTestLabels], [TagCancelled], [TagTestResult], " &
                         "[TagTestLinesGenerated], [TagDescription], [TagInspector], " &
                         "[TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                         "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " &
                         "[TagDateCreated], [TagTimeCreated], [TagUserCreated], " &
                         "[TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], " &
                         "[TagSentToNav] FROM [hTag]"
                ' Build WHERE clause
                For Each spWhere As SqlParameter In aspParams
                    ' The same '@' rule applies here, because the trimmed name becomes the column
                    ' name.
                    If Not spWhere.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " &
                          spWhere.ParameterName)
                    End If
                    lstWhere.Add("[" & spWhere.ParameterName.Trim(New Char() {"@"c}) & "] = " &
                                 spWhere.ParameterName)
                Next spWhere
                If lstWhere.Count > 0 Then
                    strSql += " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' Create command, add parameters, and fill dataset
                Using cmdToExecute As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    ' Add parameters
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using adtToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Create a dataset that will be filled with the data retrieved from the command
                        GetDataSet = New clsDshTag
                        ' This will initialise the command and retrieve the data that will be filled in the dataset
                        adtToFill.Fill(GetDataSet, "hTag")
                    End Using ' adtToFill
                End Using ' cmdToExecute

            Catch ex As Threading.ThreadAbortException
                Throw 'To allow ExitThread steps to be completed...
            Catch ex As Exception
                ' Error in something we expected to work.
                Throw New ApplicationException(
                  THIS_METHOD_NAME & ": Error retrieving data from table ""hTag"": " & ex.Message, ex)
            End Try

        End Function

        ' Get dataset for given WHERE clause parameters and sort order.
        Friend Shared Overloads Function GetDataSetSort(ByVal strOrderBy As String,
                                              ByVal scConnection As SqlConnection,
                                              ByVal stTransaction As SqlTransaction,
                                              ByVal ParamArray aspParams() As SqlParameter) _
                                              As clsDshTag
            ' Uses the equality filters, then appends strOrderBy after the WHERE clause, and fills
            ' the "hTag" table of a new clsDshTag.
            Const THIS_METHOD_NAME As String = "clsDbhTag.GetDataSet"

            Try

                ' Build SQL command
                Dim strSql As String
                Dim lstWhere As New Generic.List(Of String)
                ' SELECT
                strSql = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " &
                         "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], " &
                         "[TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], " &
                         "[TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                         "[TagNoofTestLabels], [TagCancelled], [TagTestResult], " &
                         "[TagTestLinesGenerated], [TagDescription], [TagInspector], " &
                         "[TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                         "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " &
                         "[TagDateCreated], [TagTimeCreated], [TagUserCreated], " &
                         "[TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], " &
                         "[TagSentToNav] FROM [hTag]"
                ' Build WHERE clause
                For Each spWhere As SqlParameter In aspParams
                    If Not spWhere.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " &
                          spWhere.ParameterName)
                    End If
                    lstWhere.Add("[" & spWhere.ParameterName.Trim(New Char() {"@"c}) & "] = " &
                                 spWhere.ParameterName)
                Next spWhere
                If lstWhere.Count > 0 Then
                    strSql += " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' Add sort order
                strSql += " ORDER BY " & CheckOrderBy(strOrderBy)
                ' Create command, add parameters, and fill dataset
                Using cmdToExecute As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    ' Add parameters
                    cmdToExecute.Parameters.AddRange(aspParams)
                    ' Each call needs newly created parameter objects, because AddRange attaches
                    ' them to this command's collection.
                    Using adtToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Create a dataset that will be filled with the data retrieved from the command
                        GetDataSetSort = New clsDshTag
                        ' This will initialise the command and retrieve the data that will be filled in the dataset
                        adtToFill.Fill(GetDataSetSort, "hTag")
                    End Using ' adtToFill
                End Using ' cmdToExecute

            Catch ex As Threading.ThreadAbortException
                Throw 'To allow ExitThread steps to be completed...
            Catch ex As Exception
                ' Error in something we expected to work.
                Throw New ApplicationException(
                  THIS_METHOD_NAME & ": Error retrieving data from table ""hTag"": " & ex.Message, ex)
            End Try

        End Function

        ' Get dataset for given WHERE 'LIKE' clause parameters.
        Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection,
                                              ByVal stTransaction As SqlTransaction,
                                              ByVal ParamArray aspParams() As SqlParameter) _
                                              As clsDshTag
            ' String values are matched with LIKE, using the caller's wildcards, and all other
            ' values with "=". Results go into the "hTag" table of a new clsDshTag.
            Const THIS_METHOD_NAME As String = "clsDbhTag.GetDataSet"

            Try

                ' Build SQL command
                Dim strSql As String
                Dim lstWhere As New Generic.List(Of String)
                ' SELECT
                strSql = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " &
                         "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], " &
                         "[TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], " &
                         "[TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " &
                         "[TagNoofTestLabels], [TagCancelled], [TagTestResult], " &
                         "[TagTestLinesGenerated], [TagDescription], [TagInspector], " &
                         "[TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " &
                         "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " &
                         "[TagDateCreated], [TagTimeCreated], [TagUserCreated], " &
                         "[TagGPSMappingRequired], [TagGPSMappingCompleted], [TagImportedDate], " &
                         "[TagSentToNav] FROM [hTag]"
                ' Build WHERE clause
                For Each spWhere As SqlParameter In aspParams
                    If Not spWhere.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " &
                          spWhere.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, so DBNull.Value uses "="
                    ' and matches no rows under the default ANSI_NULLS setting.
                    If TypeOf spWhere.Value Is String Then
                        lstWhere.Add("[" & spWhere.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " &
                                       spWhere.ParameterName)
                    Else
                        lstWhere.Add("[" & spWhere.ParameterName.Trim(New Char() {"@"c}) & "] = " &
                                     spWhere.ParameterName)
                    End If
                Next spWhere
                If lstWhere.Count > 0 Then
                    strSql += " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' Create command, add parameters, and fill dataset
                Using cmdToExecute As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    ' Add parameters
                    cmdToExecute.Parameters.AddRange(aspParams)
                    ' Each call needs newly created parameter objects, because AddRange attaches
                    ' them to this command's collection.
                    Using adtToFill As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' Create a dataset that will be filled with the data retrieved from the command
                        GetDataSetLike = New clsDshTag
                        ' This will initialise the command and retrieve the data that will be filled in the dataset
                        adtToFill.Fill(GetDataSetLike, "hTag")
                    End Using ' adtToFill
                End Using ' cmdToExecute

            Catch ex As Threading.ThreadAbortException
                Throw 'To allow ExitThread steps to be completed...
            Catch ex As Exception
                ' Error in something we expected to work.
                Throw New ApplicationException(
                  THIS_METHOD_NAME & ": Error retrieving data from table ""hTag"": " & ex.Message, ex)
            End Try

        End Function

    #End Region ' Utility Methods

End Class
