Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Collections.Generic

Partial Friend NotInheritable Class clsDbhTag

    ''' <summary>
    ''' Returns the hTag rows matching all of the given filters. String values are matched with LIKE
    ''' and other values with =.
    ''' </summary>
    Friend Shared Function GetDataSetLike( _
        ByVal ParamArray aspParams As SqlParameter()) As clsDshTag

        ' Everything up to Exit Function sits inside one Try. A rejected parameter name, a failed
        ' Open and a server error all leave through the same wrapping handler, so the caller
        ' handles only one exception type.
        Try
            Dim strSql As String
            Dim sp As SqlParameter
            ' Holds one "[column] op @name" fragment per parameter, in the caller's order. It
            ' stays empty when the method is called with no arguments, because a ParamArray then
            ' arrives as an empty array rather than Nothing.
            Dim arrWhereClauses As New List(Of String)

            ' This column list is repeated in every method of this class. Keep all copies
            ' identical, because the typed dataset, table and row classes are filled by column
            ' name.
            strSql = "SELECT " & _
                "[TagID], " & _
                "[TagTagNo], " & _
                "[TagRFiD], " & _
                "[TagARGTReferenceNo], " & _
                "[TagLocationCode], " & _
                "[TagTestModel], " & _
                "[TagPaddockNo], " & _
                "[TagSeason], " & _
                "[TagLotNo], " & _
                "[TagLevel], " & _
                "[TagSubAreaNo], " & _
                "[TagGroupNo], " & _
                "[TagBaleNo], " & _
                "[TagNoofBales], " & _
                "[TagNoofCores], " & _
                "[TagTotalCoreWgt], " & _
                "[TagNoofBaleTags], " & _
                "[TagNoofTestLabels], " & _
                "[TagCancelled], " & _
                "[TagTestResult], " & _
                "[TagTestLinesGenerated], " & _
                "[TagDescription], " & _
                "[TagInspector], " & _
                "[TagScheduledInspectionDate], " & _
                "[TagGrowerNo], " & _
                "[TagGrowerName], " & _
                "[TagPaddockName], " & _
                "[TagPrintSequence], " & _
                "[TagPrintSet], " & _
                "[TagReceipted], " & _
                "[TagDateCreated], " & _
                "[TagTimeCreated], " & _
                "[TagUserCreated], " & _
                "[TagGPSMappingRequired], " & _
                "[TagGPSMappingCompleted], " & _
                "[TagImportedDate], " & _
                "[TagSentToNav] " & _
                "FROM [hTag]"

            ' Every parameter name is checked before the connection is opened. A malformed name
            ' therefore throws without touching the database.
            For Each sp In aspParams
                ' Only the first character is tested, so "TagSeason" is rejected and "@TagSeason"
                ' passes. A Nothing entry in aspParams fails on this line with a
                ' NullReferenceException instead, and the handler below wraps it the same way.
                If Not sp.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                End If
                ' The branch is chosen by the runtime type of Value, not by the parameter's
                ' DbType. A parameter declared as NVarChar whose Value is DBNull.Value therefore
                ' takes the = branch. Under SQL Server's default ANSI_NULLS behaviour, "[col] =
                ' NULL" is not true for any row, so such a filter returns no rows.
                If TypeOf sp.Value Is String Then
                    ' The parameter name doubles as the column name, so "@TagGrowerNo" filters on
                    ' [TagGrowerNo]. A name that is not a column of hTag fails on the server, not
                    ' here. A String value is compared with LIKE, so the caller supplies any % or
                    ' _ wildcards. Without them the match is exact, except where the value itself
                    ' contains those characters.
                    arrWhereClauses.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
                Else
                    ' Any value that is not a String is matched with =. This includes numbers,
                    ' Guids, Booleans and dates.
                    arrWhereClauses.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                End If
            Next sp

            ' With no parameters there is no WHERE clause, and the whole of hTag is returned.
            If arrWhereClauses.Count > 0 Then
                ' Clauses are joined with AND in the order the parameters were passed. For
                ' example, @TagGrowerNo = "12%" and @TagCancelled = False give "WHERE
                ' [TagGrowerNo] LIKE @TagGrowerNo AND [TagCancelled] = @TagCancelled".
                strSql &= " WHERE " & Join(arrWhereClauses.ToArray, " AND ")
            End If

            ' A new connection is built from g_strConnectionString on every call and disposed at
            ' End Using. This method therefore never shares a connection or a transaction with its
            ' caller, unlike the GetDataRow and GetDataTable overloads further down.
            Using scConnection As New SqlConnection(g_strConnectionString)
                ' The connection is opened before Fill runs. The adapter finds it open and leaves
                ' it open, so the Using block, not Fill, decides when it ends.
                scConnection.Open()
                ' The SQL text is complete at this point. Values travel only as parameters, while
                ' the column names in the WHERE clause are part of the text itself.
                Using scCommand As New SqlCommand(strSql, scConnection)
                    ' The caller's own SqlParameter objects are attached to this command. A
                    ' SqlParameter can belong to only one parameter collection, so callers should
                    ' build new instances for each call rather than reuse them.
                    scCommand.Parameters.AddRange(aspParams)
                    ' The adapter runs scCommand as its SelectCommand. No insert, update or delete
                    ' commands are set, so this adapter only reads.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' The function name serves as the result variable. It receives a fresh
                        ' dataset only after Open has succeeded, so a failed Open leaves nothing
                        ' to return.
                        GetDataSetLike = New clsDshTag
                        ' Fill loads the rows into a table named "hTag" in the typed dataset. It
                        ' matches result columns to dataset columns by name, so a column renamed
                        ' in the SELECT would land in a new untyped column instead of the typed
                        ' one.
                        sdaAdapter.Fill(GetDataSetLike, "hTag")
                    End Using
                End Using
                ' Close runs only on the success path. If Fill throws, End Using still disposes
                ' the connection, and disposing also closes it.
                scConnection.Close()
            End Using
            ' Returns the dataset assigned above. When any earlier step throws, control passes to
            ' a handler instead, so a caller never receives a partly built dataset from this
            ' method.
            Exit Function
        Catch exThreadEx As System.Threading.ThreadAbortException
            ' A thread abort is rethrown unchanged so that it is not reported as a data error.
            ' Otherwise the general handler below would catch it and wrap it.
            Throw
        Catch exSQL As Exception
            ' Every other failure is rethrown as an ApplicationException with the original as
            ' InnerException. This includes the parameter-name check above.
            Throw New ApplicationException("clsDbhTag.GetDataSet: Error retrieving data from table ""hTag"": " & exSQL.Message, exSQL)
        End Try
    End Function
    ''' <summary>
    ''' Same filtering as GetDataSetLike, with the rows sorted by the caller's ORDER BY text.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort( _
        ByVal strOrderBy As String, _
        ByVal ParamArray aspParams As SqlParameter()) As clsDshTag

        ' The steps are the same as in GetDataSetLike: build the filters, append the ORDER BY
        ' clause, then run one query on a connection this method owns.
        Try
            Dim strSql As String
            Dim sp As SqlParameter
            Dim arrWhereClauses As New List(Of String)

            strSql = "SELECT " & _
                "[TagID], " & _
                "[TagTagNo], " & _
                "[TagRFiD], " & _
                "[TagARGTReferenceNo], " & _
                "[TagLocationCode], " & _
                "[TagTestModel], " & _
                "[TagPaddockNo], " & _
                "[TagSeason], " & _
                "[TagLotNo], " & _
                "[TagLevel], " & _
                "[TagSubAreaNo], " & _
                "[TagGroupNo], " & _
                "[TagBaleNo], " & _
                "[TagNoofBales], " & _
                "[TagNoofCores], " & _
                "[TagTotalCoreWgt], " & _
                "[TagNoofBaleTags], " & _
                "[TagNoofTestLabels], " & _
                "[TagCancelled], " & _
                "[TagTestResult], " & _
                "[TagTestLinesGenerated], " & _
                "[TagDescription], " & _
                "[TagInspector], " & _
                "[TagScheduledInspectionDate], " & _
                "[TagGrowerNo], " & _
                "[TagGrowerName], " & _
                "[TagPaddockName], " & _
                "[TagPrintSequence], " & _
                "[TagPrintSet], " & _
                "[TagReceipted], " & _
                "[TagDateCreated], " & _
                "[TagTimeCreated], " & _
                "[TagUserCreated], " & _
                "[TagGPSMappingRequired], " & _
                "[TagGPSMappingCompleted], " & _
                "[TagImportedDate], " & _
                "[TagSentToNav] " & _
                "FROM [hTag]"

            ' The names are all checked before CheckOrderBy runs. A bad parameter name is
            ' therefore reported even when the sort text would also be rejected.
            For Each sp In aspParams
                If Not sp.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                End If
                If TypeOf sp.Value Is String Then
                    ' Trim strips every leading and trailing '@', so the column becomes
                    ' "[TagGrowerName]" while the text after LIKE keeps the full "@TagGrowerName"
                    ' that AddRange binds later. For example, a value of "Sm%" gives
                    ' "[TagGrowerName] LIKE @TagGrowerName".
                    arrWhereClauses.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
                Else
                    ' For example, @TagSeason with an Integer value gives "[TagSeason] =
                    ' @TagSeason". The value itself is never written into the SQL text.
                    arrWhereClauses.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                End If
            Next sp

            If arrWhereClauses.Count > 0 Then
                ' Join is the Visual Basic string function and puts " AND " only between
                ' fragments. One filter therefore gives a WHERE clause with no AND.
                strSql &= " WHERE " & Join(arrWhereClauses.ToArray, " AND ")
            End If

            ' The ORDER BY is added after the WHERE clause, which T-SQL requires.
            strSql &= " ORDER BY " & CheckOrderBy(strOrderBy)

            ' The connection is opened only after the whole SQL text, sort included, has been
            ' built. If CheckOrderBy throws, no connection is ever opened.
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSql, scConnection)
                    ' The placeholders in the text and the names in this collection match because
                    ' both come from the same sp.ParameterName.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataSetLikeSort = New clsDshTag
                        ' Fill appends rows in the order the reader returns them, so the row index
                        ' of the hTag table follows the ORDER BY.
                        sdaAdapter.Fill(GetDataSetLikeSort, "hTag")
                    End Using
                End Using
                scConnection.Close()
            End Using
            Exit Function
        Catch exThreadEx As System.Threading.ThreadAbortException
            ' This clause must stay ahead of the general Catch. Visual Basic tries Catch clauses
            ' in order, so placing it below would let the Exception clause take thread aborts.
            Throw
        Catch exSQL As Exception
            ' Failures from CheckOrderBy, rejected parameter names and server errors all reach the
            ' caller through this one wrapper, with the original as InnerException.
            Throw New ApplicationException("clsDbhTag.GetDataSet: Error retrieving data from table ""hTag"": " & exSQL.Message, exSQL)
        End Try
    End Function
    ''' <summary>
    ''' Returns the hTag row whose TagID equals the given Guid. The table is empty when no row has
    ''' that ID.
    ''' </summary>
    Friend Shared Overloads Function GetDataSet( _
        ByVal guidTagID As Guid) As clsDshTag

        ' There is nothing to validate before the query. The Guid is a value type, so it can never
        ' be Nothing.
        Try
            Dim strSql As String

            ' The filter is fixed text with one placeholder, so no part of the WHERE clause comes
            ' from the caller.
            strSql = "SELECT " & _
                "[TagID], " & _
                "[TagTagNo], " & _
                "[TagRFiD], " & _
                "[TagARGTReferenceNo], " & _
                "[TagLocationCode], " & _
                "[TagTestModel], " & _
                "[TagPaddockNo], " & _
                "[TagSeason], " & _
                "[TagLotNo], " & _
                "[TagLevel], " & _
                "[TagSubAreaNo], " & _
                "[TagGroupNo], " & _
                "[TagBaleNo], " & _
                "[TagNoofBales], " & _
                "[TagNoofCores], " & _
                "[TagTotalCoreWgt], " & _
                "[TagNoofBaleTags], " & _
                "[TagNoofTestLabels], " & _
                "[TagCancelled], " & _
                "[TagTestResult], " & _
                "[TagTestLinesGenerated], " & _
                "[TagDescription], " & _
                "[TagInspector], " & _
                "[TagScheduledInspectionDate], " & _
                "[TagGrowerNo], " & _
                "[TagGrowerName], " & _
                "[TagPaddockName], " & _
                "[TagPrintSequence], " & _
                "[TagPrintSet], " & _
                "[TagReceipted], " & _
                "[TagDateCreated], " & _
                "[TagTimeCreated], " & _
                "[TagUserCreated], " & _
                "[TagGPSMappingRequired], " & _
                "[TagGPSMappingCompleted], " & _
                "[TagImportedDate], " & _
                "[TagSentToNav] " & _
                "FROM [hTag] " & _
                "WHERE [TagID] = @TagID"

            ' As in GetDataSetLike, this method creates, opens and disposes its own connection, so
            ' it never joins a caller's transaction.
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSql, scConnection)
                    ' AddWithValue infers the SQL type from the Guid and sends it as
                    ' uniqueidentifier. A new parameter object is built on every call, so nothing
                    ' is shared between calls.
                    scCommand.Parameters.AddWithValue("@TagID", guidTagID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataSet = New clsDshTag
                        ' Fill returns the number of rows it added, and that count is ignored
                        ' here. A caller detects "not found" by checking the row count of the hTag
                        ' table.
                        sdaAdapter.Fill(GetDataSet, "hTag")
                    End Using
                End Using
                scConnection.Close()
            End Using
            ' Returns the dataset filled above. Any failure instead leaves through the handlers
            ' below, wrapped in an ApplicationException.
            Exit Function
        Catch exThreadEx As System.Threading.ThreadAbortException
            Throw
        Catch exSQL As Exception
            ' The wrapper keeps the original exception, so a SqlException from the server can
            ' still be examined through InnerException.
            Throw New ApplicationException("clsDbhTag.GetDataSet: Error retrieving data from table ""hTag"": " & exSQL.Message, exSQL)
        End Try
    End Function
    ''' <summary>
    ''' Same as GetDataSet, with an ORDER BY applied to the result of the TagID match.
    ''' </summary>
    Friend Shared Overloads Function GetDataSetSort( _
        ByVal strOrderBy As String, _
        ByVal guidTagID As Guid) As clsDshTag

        Try
            Dim strSql As String

            ' The sort text is checked before the query is built, as in GetDataSetLikeSort, and
            ' then appended verbatim after ORDER BY.
            CheckOrderBy(strOrderBy)

            ' The ORDER BY follows the fixed WHERE clause. When several rows share the TagID it
            ' decides their order; with one row or none it has no visible effect.
            strSql = "SELECT " & _
                "[TagID], " & _
                "[TagTagNo], " & _
                "[TagRFiD], " & _
                "[TagARGTReferenceNo], " & _
                "[TagLocationCode], " & _
                "[TagTestModel], " & _
                "[TagPaddockNo], " & _
                "[TagSeason], " & _
                "[TagLotNo], " & _
                "[TagLevel], " & _
                "[TagSubAreaNo], " & _
                "[TagGroupNo], " & _
                "[TagBaleNo], " & _
                "[TagNoofBales], " & _
                "[TagNoofCores], " & _
                "[TagTotalCoreWgt], " & _
                "[TagNoofBaleTags], " & _
                "[TagNoofTestLabels], " & _
                "[TagCancelled], " & _
                "[TagTestResult], " & _
                "[TagTestLinesGenerated], " & _
                "[TagDescription], " & _
                "[TagInspector], " & _
                "[TagScheduledInspectionDate], " & _
                "[TagGrowerNo], " & _
                "[TagGrowerName], " & _
                "[TagPaddockName], " & _
                "[TagPrintSequence], " & _
                "[TagPrintSet], " & _
                "[TagReceipted], " & _
                "[TagDateCreated], " & _
                "[TagTimeCreated], " & _
                "[TagUserCreated], " & _
                "[TagGPSMappingRequired], " & _
                "[TagGPSMappingCompleted], " & _
                "[TagImportedDate], " & _
                "[TagSentToNav] " & _
                "FROM [hTag] " & _
                "WHERE [TagID] = @TagID " & _
                "ORDER BY " & strOrderBy

            ' The connection is opened only after CheckOrderBy has returned, so a sort that
            ' CheckOrderBy rejects never reaches the server.
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSql, scConnection)
                    ' As in GetDataSet, the Guid is the only value sent as a parameter.
                    scCommand.Parameters.AddWithValue("@TagID", guidTagID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataSetSort = New clsDshTag
                        sdaAdapter.Fill(GetDataSetSort, "hTag")
                    End Using
                End Using
                scConnection.Close()
            End Using
            Exit Function
        Catch exThreadEx As System.Threading.ThreadAbortException
            ' Thread aborts pass through unchanged, as in every method of this class.
            Throw
        Catch exSQL As Exception
            ' Errors from CheckOrderBy, from Open and from the server are all wrapped here with
            ' the original kept as InnerException.
            Throw New ApplicationException("clsDbhTag.GetDataSet: Error retrieving data from table ""hTag"": " & exSQL.Message, exSQL)
        End Try
    End Function
    ''' <summary>
    ''' Fetches a single tag by TagID and returns it in a new dataset. The dataset's "hTag" table
    ''' holds no rows when the ID is not found.
    ''' </summary>
    Friend Shared Function GetRecord( _
        ByVal guidTagID As Guid) As clsDshTag

        ' Builds the same query and the same kind of result as the GetDataSet(Guid) overload. Only
        ' the method name in the wrapped error message differs.
        Try
            Dim strSql As String

            strSql = "SELECT " & _
                "[TagID], " & _
                "[TagTagNo], " & _
                "[TagRFiD], " & _
                "[TagARGTReferenceNo], " & _
                "[TagLocationCode], " & _
                "[TagTestModel], " & _
                "[TagPaddockNo], " & _
                "[TagSeason], " & _
                "[TagLotNo], " & _
                "[TagLevel], " & _
                "[TagSubAreaNo], " & _
                "[TagGroupNo], " & _
                "[TagBaleNo], " & _
                "[TagNoofBales], " & _
                "[TagNoofCores], " & _
                "[TagTotalCoreWgt], " & _
                "[TagNoofBaleTags], " & _
                "[TagNoofTestLabels], " & _
                "[TagCancelled], " & _
                "[TagTestResult], " & _
                "[TagTestLinesGenerated], " & _
                "[TagDescription], " & _
                "[TagInspector], " & _
                "[TagScheduledInspectionDate], " & _
                "[TagGrowerNo], " & _
                "[TagGrowerName], " & _
                "[TagPaddockName], " & _
                "[TagPrintSequence], " & _
                "[TagPrintSet], " & _
                "[TagReceipted], " & _
                "[TagDateCreated], " & _
                "[TagTimeCreated], " & _
                "[TagUserCreated], " & _
                "[TagGPSMappingRequired], " & _
                "[TagGPSMappingCompleted], " & _
                "[TagImportedDate], " & _
                "[TagSentToNav] " & _
                "FROM [hTag] " & _
                "WHERE [TagID] = @TagID"

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSql, scConnection)
                    ' This name must match "@TagID" in the SQL text exactly. Renaming one without
                    ' the other makes the server report an undeclared variable, and that error is
                    ' wrapped below.
                    scCommand.Parameters.AddWithValue("@TagID", guidTagID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetRecord = New clsDshTag
                        ' A new dataset is filled on every call, so changes a caller makes to an
                        ' earlier result are not seen here.
                        sdaAdapter.Fill(GetRecord, "hTag")
                    End Using
                End Using
                scConnection.Close()
            End Using
            Exit Function
        Catch exThreadEx As System.Threading.ThreadAbortException
            Throw
        Catch exSQL As Exception
            ' The message names GetRecord, and InnerException keeps the original error.
            Throw New ApplicationException("clsDbhTag.GetRecord: Error retrieving data from table ""hTag"": " & exSQL.Message, exSQL)
        End Try
    End Function
    ''' <summary>
    ''' Returns the hTag rows whose columns equal the given parameter values. Unlike the Like
    ''' variants, strings are matched with = too.
    ''' </summary>
    Friend Shared Function GetRecord( _
        ByVal ParamArray aspParams As SqlParameter()) As clsDshTag

        ' This overload differs from GetRecordLike only in how values are compared: every filter
        ' here uses =, whatever the type of the value.
        Try
            Dim strSql As String
            Dim sp As SqlParameter
            Dim arrWhereClauses As New List(Of String)

            strSql = "SELECT " & _
                "[TagID], " & _
                "[TagTagNo], " & _
                "[TagRFiD], " & _
                "[TagARGTReferenceNo], " & _
                "[TagLocationCode], " & _
                "[TagTestModel], " & _
                "[TagPaddockNo], " & _
                "[TagSeason], " & _
                "[TagLotNo], " & _
                "[TagLevel], " & _
                "[TagSubAreaNo], " & _
                "[TagGroupNo], " & _
                "[TagBaleNo], " & _
                "[TagNoofBales], " & _
                "[TagNoofCores], " & _
                "[TagTotalCoreWgt], " & _
                "[TagNoofBaleTags], " & _
                "[TagNoofTestLabels], " & _
                "[TagCancelled], " & _
                "[TagTestResult], " & _
                "[TagTestLinesGenerated], " & _
                "[TagDescription], " & _
                "[TagInspector], " & _
                "[TagScheduledInspectionDate], " & _
                "[TagGrowerNo], " & _
                "[TagGrowerName], " & _
                "[TagPaddockName], " & _
                "[TagPrintSequence], " & _
                "[TagPrintSet], " & _
                "[TagReceipted], " & _
                "[TagDateCreated], " & _
                "[TagTimeCreated], " & _
                "[TagUserCreated], " & _
                "[TagGPSMappingRequired], " & _
                "[TagGPSMappingCompleted], " & _
                "[TagImportedDate], " & _
                "[TagSentToNav] " & _
                "FROM [hTag]"

            ' Names are validated in the caller's order, and the first bad one stops the loop
            ' before any later parameter is looked at.
            For Each sp In aspParams
                If Not sp.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                End If
                ' Every value, strings included, is compared with =, so wildcards in a string are
                ' matched literally.
                arrWhereClauses.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
            Next sp

            ' For example, @TagTagNo with value "A%" gives "[TagTagNo] = @TagTagNo", which matches
            ' only a stored value that is literally A%.
            If arrWhereClauses.Count > 0 Then
                strSql &= " WHERE " & Join(arrWhereClauses.ToArray, " AND ")
            End If

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSql, scConnection)
                    ' The placeholders in the text and the names in this collection both come from
                    ' sp.ParameterName, so they always pair up.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetRecord = New clsDshTag
                        ' Every matching row is loaded into the dataset, not just one. A caller
                        ' that wants a single record reads the first row itself.
                        sdaAdapter.Fill(GetRecord, "hTag")
                    End Using
                End Using
                scConnection.Close()
            End Using
            Exit Function
        Catch exThreadEx As System.Threading.ThreadAbortException
            Throw
        Catch exSQL As Exception
            ' Any failure, the name check included, reaches the caller as an ApplicationException
            ' that carries the original as InnerException.
            Throw New ApplicationException("clsDbhTag.GetRecord: Error retrieving data from table ""hTag"": " & exSQL.Message, exSQL)
        End Try
    End Function
    ''' <summary>
    ''' Same filtering as GetDataSetLike: String values use LIKE and all other values use =.
    ''' </summary>
    Friend Shared Function GetRecordLike( _
        ByVal ParamArray aspParams As SqlParameter()) As clsDshTag

        ' Builds the same query and returns the same result type as GetDataSetLike. The two differ
        ' only in the text of the wrapped error message.
        Try
            Dim strSql As String
            Dim sp As SqlParameter
            Dim arrWhereClauses As New List(Of String)

            strSql = "SELECT " & _
                "[TagID], " & _
                "[TagTagNo], " & _
                "[TagRFiD], " & _
                "[TagARGTReferenceNo], " & _
                "[TagLocationCode], " & _
                "[TagTestModel], " & _
                "[TagPaddockNo], " & _
                "[TagSeason], " & _
                "[TagLotNo], " & _
                "[TagLevel], " & _
                "[TagSubAreaNo], " & _
                "[TagGroupNo], " & _
                "[TagBaleNo], " & _
                "[TagNoofBales], " & _
                "[TagNoofCores], " & _
                "[TagTotalCoreWgt], " & _
                "[TagNoofBaleTags], " & _
                "[TagNoofTestLabels], " & _
                "[TagCancelled], " & _
                "[TagTestResult], " & _
                "[TagTestLinesGenerated], " & _
                "[TagDescription], " & _
                "[TagInspector], " & _
                "[TagScheduledInspectionDate], " & _
                "[TagGrowerNo], " & _
                "[TagGrowerName], " & _
                "[TagPaddockName], " & _
                "[TagPrintSequence], " & _
                "[TagPrintSet], " & _
                "[TagReceipted], " & _
                "[TagDateCreated], " & _
                "[TagTimeCreated], " & _
                "[TagUserCreated], " & _
                "[TagGPSMappingRequired], " & _
                "[TagGPSMappingCompleted], " & _
                "[TagImportedDate], " & _
                "[TagSentToNav] " & _
                "FROM [hTag]"

            For Each sp In aspParams
                If Not sp.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                End If
                ' A Char value is not a String, so a single character takes the = branch even
                ' though it is text.
                If TypeOf sp.Value Is String Then
                    arrWhereClauses.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
                Else
                    arrWhereClauses.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                End If
            Next sp

            If arrWhereClauses.Count > 0 Then
                ' For example, @TagPaddockName "North%" and @TagLevel with an Integer value give
                ' "WHERE [TagPaddockName] LIKE @TagPaddockName AND [TagLevel] = @TagLevel".
                strSql &= " WHERE " & Join(arrWhereClauses.ToArray, " AND ")
            End If

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetRecordLike = New clsDshTag
                        ' As in GetRecord, all matching rows are loaded, not only the first.
                        sdaAdapter.Fill(GetRecordLike, "hTag")
                    End Using
                End Using
                scConnection.Close()
            End Using
            Exit Function
        Catch exThreadEx As System.Threading.ThreadAbortException
            Throw
        Catch exSQL As Exception
            ' Errors are wrapped in the same way as in the other dataset methods, with the
            ' original kept as InnerException.
            Throw New ApplicationException("clsDbhTag.GetRecord: Error retrieving data from table ""hTag"": " & exSQL.Message, exSQL)
        End Try
    End Function
    ''' <summary>
    ''' Reads hTag on the caller's connection and returns only its first row. The connection is not
    ''' disposed here and stays owned by the caller. If it is closed, Fill opens it and closes it
    ''' again; if it is open, it is left open.
    ''' </summary>
    Friend Shared Function GetDataRow( _
            ByVal scConnection As SqlConnection) As clsDbhTag.clsDrhTag

        ' Starts as Nothing and is set only when at least one row is read. The Return at the end
        ' therefore gives Nothing for an empty result.
        Dim drhTag As clsDbhTag.clsDrhTag = Nothing

        ' The Try covers only the query, not the Return below it. A successful read with no rows
        ' falls through to Return with Nothing.
        Try
            Dim strSql As String

            strSql = "SELECT " & _
                "[TagID], " & _
                "[TagTagNo], " & _
                "[TagRFiD], " & _
                "[TagARGTReferenceNo], " & _
                "[TagLocationCode], " & _
                "[TagTestModel], " & _
                "[TagPaddockNo], " & _
                "[TagSeason], " & _
                "[TagLotNo], " & _
                "[TagLevel], " & _
                "[TagSubAreaNo], " & _
                "[TagGroupNo], " & _
                "[TagBaleNo], " & _
                "[TagNoofBales], " & _
                "[TagNoofCores], " & _
                "[TagTotalCoreWgt], " & _
                "[TagNoofBaleTags], " & _
                "[TagNoofTestLabels], " & _
                "[TagCancelled], " & _
                "[TagTestResult], " & _
                "[TagTestLinesGenerated], " & _
                "[TagDescription], " & _
                "[TagInspector], " & _
                "[TagScheduledInspectionDate], " & _
                "[TagGrowerNo], " & _
                "[TagGrowerName], " & _
                "[TagPaddockName], " & _
                "[TagPrintSequence], " & _
                "[TagPrintSet], " & _
                "[TagReceipted], " & _
                "[TagDateCreated], " & _
                "[TagTimeCreated], " & _
                "[TagUserCreated], " & _
                "[TagGPSMappingRequired], " & _
                "[TagGPSMappingCompleted], " & _
                "[TagImportedDate], " & _
                "[TagSentToNav] " & _
                "FROM [hTag]"

            ' No WHERE clause is used here, so the whole table is read to obtain one row.
            Using scCommand As New SqlCommand(strSql, scConnection)
                ' The caller's connection is used as it stands. If the caller has begun a local
                ' transaction on it, this command has no Transaction set and fails to execute, and
                ' the handler wraps that error.
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    ' A fresh typed table receives the rows, so nothing from an earlier call can
                    ' be returned. Fill(DataTable) loads into this table directly, with no dataset
                    ' around it.
                    Using dthTag As New clsDthTag
                        ' A Nothing connection makes Fill throw an InvalidOperationException
                        ' before anything is sent, and that exception is wrapped below.
                        sdaAdapter.Fill(dthTag)
                        ' Returns Nothing when the query yields no rows. Without an ORDER BY, the
                        ' server decides which row comes first.
                        If dthTag.Rows.Count > 0 Then
                            ' This cast only succeeds if clsDthTag creates its rows as clsDrhTag.
                            ' Otherwise the InvalidCastException is wrapped below.
                            drhTag = DirectCast(dthTag.Rows(0), clsDbhTag.clsDrhTag)
                        End If
                    End Using
                End Using
            End Using

        Catch exThreadEx As System.Threading.ThreadAbortException
            Throw
        Catch exSQL As Exception
            Throw New ApplicationException("clsDbhTag.GetDataRow: Error retrieving data from table ""hTag"": " & exSQL.Message, exSQL)
        End Try

        ' The returned row still belongs to dthTag. Any other rows that were read stay reachable
        ' through the row's Table property.
        Return drhTag
    End Function
    ''' <summary>
    ''' Returns the first hTag row whose columns equal the given values, on the caller's connection.
    ''' Returns Nothing when no row matches. With no parameters it returns the first row of the
    ''' whole table.
    ''' </summary>
    Friend Shared Function GetDataRow( _
        ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams As SqlParameter()) As clsDbhTag.clsDrhTag

        ' The result rule matches the first overload: Nothing unless Fill produced at least one
        ' row.
        Dim drhTag As clsDbhTag.clsDrhTag = Nothing

        Try
            Dim strSql As String
            Dim sp As SqlParameter
            Dim arrWhereClauses As New List(Of String)

            strSql = "SELECT " & _
                "[TagID], " & _
                "[TagTagNo], " & _
                "[TagRFiD], " & _
                "[TagARGTReferenceNo], " & _
                "[TagLocationCode], " & _
                "[TagTestModel], " & _
                "[TagPaddockNo], " & _
                "[TagSeason], " & _
                "[TagLotNo], " & _
                "[TagLevel], " & _
                "[TagSubAreaNo], " & _
                "[TagGroupNo], " & _
                "[TagBaleNo], " & _
                "[TagNoofBales], " & _
                "[TagNoofCores], " & _
                "[TagTotalCoreWgt], " & _
                "[TagNoofBaleTags], " & _
                "[TagNoofTestLabels], " & _
                "[TagCancelled], " & _
                "[TagTestResult], " & _
                "[TagTestLinesGenerated], " & _
                "[TagDescription], " & _
                "[TagInspector], " & _
                "[TagScheduledInspectionDate], " & _
                "[TagGrowerNo], " & _
                "[TagGrowerName], " & _
                "[TagPaddockName], " & _
                "[TagPrintSequence], " & _
                "[TagPrintSet], " & _
                "[TagReceipted], " & _
                "[TagDateCreated], " & _
                "[TagTimeCreated], " & _
                "[TagUserCreated], " & _
                "[TagGPSMappingRequired], " & _
                "[TagGPSMappingCompleted], " & _
                "[TagImportedDate], " & _
                "[TagSentToNav] " & _
                "FROM [hTag]"

            ' Every name is checked before the command is created, so a rejected name never
            ' touches the caller's connection.
            For Each sp In aspParams
                If Not sp.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                End If
                ' Every value, strings included, is matched with =.
                arrWhereClauses.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
            Next sp

            If arrWhereClauses.Count > 0 Then
                ' For example, @TagTagNo and @TagSeason give "WHERE [TagTagNo] = @TagTagNo AND
                ' [TagSeason] = @TagSeason". Only a row matching both can be returned.
                strSql &= " WHERE " & Join(arrWhereClauses.ToArray, " AND ")
            End If

            ' No Open or Close is called here. The connection's state before the call decides
            ' whether Fill opens and closes it.
            Using scCommand As New SqlCommand(strSql, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using dthTag As New clsDthTag
                        ' Every matching row is read into dthTag even though only the first is
                        ' kept. With many matches, the whole result is still sent over the
                        ' caller's connection.
                        sdaAdapter.Fill(dthTag)
                        If dthTag.Rows.Count > 0 Then
                            ' When more than one row matches, this query does not decide which of
                            ' them comes first.
                            drhTag = DirectCast(dthTag.Rows(0), clsDbhTag.clsDrhTag)
                        End If
                    End Using
                End Using
            End Using

        Catch exThreadEx As System.Threading.ThreadAbortException
            Throw
        Catch exSQL As Exception
            ' A failure leaves the caller's connection undisposed; cleaning it up stays with the
            ' caller.
            Throw New ApplicationException("clsDbhTag.GetDataRow: Error retrieving data from table ""hTag"": " & exSQL.Message, exSQL)
        End Try

        Return drhTag
    End Function
    ''' <summary>
    ''' Returns the first hTag row matching the filters, on the caller's connection. String values
    ''' use LIKE and other values use =. Returns Nothing when no row matches.
    ''' </summary>
    Friend Shared Function GetDataRowLike( _
            ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams As SqlParameter()) As clsDbhTag.clsDrhTag

        ' Stays Nothing unless the filtered read returns a row.
        Dim drhTag As clsDbhTag.clsDrhTag = Nothing

        Try
            Dim strSql As String
            Dim sp As SqlParameter
            Dim arrWhereClauses As New List(Of String)

            strSql = "SELECT " & _
                "[TagID], " & _
                "[TagTagNo], " & _
                "[TagRFiD], " & _
                "[TagARGTReferenceNo], " & _
                "[TagLocationCode], " & _
                "[TagTestModel], " & _
                "[TagPaddockNo], " & _
                "[TagSeason], " & _
                "[TagLotNo], " & _
                "[TagLevel], " & _
                "[TagSubAreaNo], " & _
                "[TagGroupNo], " & _
                "[TagBaleNo], " & _
                "[TagNoofBales], " & _
                "[TagNoofCores], " & _
                "[TagTotalCoreWgt], " & _
                "[TagNoofBaleTags], " & _
                "[TagNoofTestLabels], " & _
                "[TagCancelled], " & _
                "[TagTestResult], " & _
                "[TagTestLinesGenerated], " & _
                "[TagDescription], " & _
                "[TagInspector], " & _
                "[TagScheduledInspectionDate], " & _
                "[TagGrowerNo], " & _
                "[TagGrowerName], " & _
                "[TagPaddockName], " & _
                "[TagPrintSequence], " & _
                "[TagPrintSet], " & _
                "[TagReceipted], " & _
                "[TagDateCreated], " & _
                "[TagTimeCreated], " & _
                "[TagUserCreated], " & _
                "[TagGPSMappingRequired], " & _
                "[TagGPSMappingCompleted], " & _
                "[TagImportedDate], " & _
                "[TagSentToNav] " & _
                "FROM [hTag]"

            ' Uses the same LIKE/= split as GetDataSetLike, but runs on the caller's connection
            ' and keeps only the first row.
            For Each sp In aspParams
                If Not sp.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                End If
                If TypeOf sp.Value Is String Then
                    ' For example, @TagGrowerName with value "%son" matches every name ending in
                    ' "son". With several such rows, only one is returned.
                    arrWhereClauses.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
                Else
                    arrWhereClauses.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                End If
            Next sp

            If arrWhereClauses.Count > 0 Then
                strSql &= " WHERE " & Join(arrWhereClauses.ToArray, " AND ")
            End If

            ' As in the other GetDataRow overloads, the command has no Transaction of its own, and
            ' the connection is neither opened nor disposed explicitly here.
            Using scCommand As New SqlCommand(strSql, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using dthTag As New clsDthTag
                        sdaAdapter.Fill(dthTag)
                        If dthTag.Rows.Count > 0 Then
                            ' The cast relies on clsDthTag creating clsDrhTag rows, as in the
                            ' first GetDataRow overload.
                            drhTag = DirectCast(dthTag.Rows(0), clsDbhTag.clsDrhTag)
                        End If
                    End Using
                End Using
            End Using

        Catch exThreadEx As System.Threading.ThreadAbortException
            Throw
        Catch exSQL As Exception
            ' The message names GetDataRow for this method as well.
            Throw New ApplicationException("clsDbhTag.GetDataRow: Error retrieving data from table ""hTag"": " & exSQL.Message, exSQL)
        End Try

        Return drhTag
    End Function
    ''' <summary>
    ''' Returns the row with the given TagID on the caller's connection, or Nothing when no row has
    ''' that ID. The connection is left as described for the first GetDataRow.
    ''' </summary>
    Friend Shared Function GetDataRow( _
            ByVal scConnection As SqlConnection, _
            ByVal guidTagID As Guid) As clsDbhTag.clsDrhTag

        ' Nothing is the result when no row carries this TagID.
        Dim drhTag As clsDbhTag.clsDrhTag = Nothing

        Try
            Dim strSql As String

            strSql = "SELECT " & _
                "[TagID], " & _
                "[TagTagNo], " & _
                "[TagRFiD], " & _
                "[TagARGTReferenceNo], " & _
                "[TagLocationCode], " & _
                "[TagTestModel], " & _
                "[TagPaddockNo], " & _
                "[TagSeason], " & _
                "[TagLotNo], " & _
                "[TagLevel], " & _
                "[TagSubAreaNo], " & _
                "[TagGroupNo], " & _
                "[TagBaleNo], " & _
                "[TagNoofBales], " & _
                "[TagNoofCores], " & _
                "[TagTotalCoreWgt], " & _
                "[TagNoofBaleTags], " & _
                "[TagNoofTestLabels], " & _
                "[TagCancelled], " & _
                "[TagTestResult], " & _
                "[TagTestLinesGenerated], " & _
                "[TagDescription], " & _
                "[TagInspector], " & _
                "[TagScheduledInspectionDate], " & _
                "[TagGrowerNo], " & _
                "[TagGrowerName], " & _
                "[TagPaddockName], " & _
                "[TagPrintSequence], " & _
                "[TagPrintSet], " & _
                "[TagReceipted], " & _
                "[TagDateCreated], " & _
                "[TagTimeCreated], " & _
                "[TagUserCreated], " & _
                "[TagGPSMappingRequired], " & _
                "[TagGPSMappingCompleted], " & _
                "[TagImportedDate], " & _
                "[TagSentToNav] " & _
                "FROM [hTag] " & _
                "WHERE [TagID] = @TagID"

            Using scCommand As New SqlCommand(strSql, scConnection)
                ' The Guid goes to the server as a uniqueidentifier parameter. It cannot be
                ' Nothing, so no check comes before the query.
                scCommand.Parameters.AddWithValue("@TagID", guidTagID)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using dthTag As New clsDthTag
                        sdaAdapter.Fill(dthTag)
                        If dthTag.Rows.Count > 0 Then
                            ' If more than one row carried this TagID, only the first one read
                            ' would be returned.
                            drhTag = DirectCast(dthTag.Rows(0), clsDbhTag.clsDrhTag)
                        End If
                    End Using
                End Using
            End Using

        Catch exThreadEx As System.Threading.ThreadAbortException
            Throw
        Catch exSQL As Exception
            Throw New ApplicationException("clsDbhTag.GetDataRow: Error retrieving data from table ""hTag"": " & exSQL.Message, exSQL)
        End Try

        ' Reached only when no exception occurred, so Nothing here always means that no row
        ' matched.
        Return drhTag
    End Function
    ''' <summary>
    ''' Loads every row of hTag into a new typed table, on the caller's connection. The connection
    ''' is not disposed here.
    ''' </summary>
    Friend Shared Overloads Function GetDataTable( _
            ByVal scConnection As SqlConnection) As clsDbhTag.clsDthTag

        ' There is no WHERE and no ORDER BY, so every row of hTag is read, in whatever order the
        ' server returns them.
        Try
            Dim strSql As String

            strSql = "SELECT " & _
                "[TagID], " & _
                "[TagTagNo], " & _
                "[TagRFiD], " & _
                "[TagARGTReferenceNo], " & _
                "[TagLocationCode], " & _
                "[TagTestModel], " & _
                "[TagPaddockNo], " & _
                "[TagSeason], " & _
                "[TagLotNo], " & _
                "[TagLevel], " & _
                "[TagSubAreaNo], " & _
                "[TagGroupNo], " & _
                "[TagBaleNo], " & _
                "[TagNoofBales], " & _
                "[TagNoofCores], " & _
                "[TagTotalCoreWgt], " & _
                "[TagNoofBaleTags], " & _
                "[TagNoofTestLabels], " & _
                "[TagCancelled], " & _
                "[TagTestResult], " & _
                "[TagTestLinesGenerated], " & _
                "[TagDescription], " & _
                "[TagInspector], " & _
                "[TagScheduledInspectionDate], " & _
                "[TagGrowerNo], " & _
                "[TagGrowerName], " & _
                "[TagPaddockName], " & _
                "[TagPrintSequence], " & _
                "[TagPrintSet], " & _
                "[TagReceipted], " & _
                "[TagDateCreated], " & _
                "[TagTimeCreated], " & _
                "[TagUserCreated], " & _
                "[TagGPSMappingRequired], " & _
                "[TagGPSMappingCompleted], " & _
                "[TagImportedDate], " & _
                "[TagSentToNav] " & _
                "FROM [hTag]"

            ' The command runs on the caller's connection without a Transaction of its own. Fill
            ' opens and closes the connection when it arrives closed, and leaves it open
            ' otherwise.
            Using scCommand As New SqlCommand(strSql, scConnection)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    ' A partly filled table is never returned. If Fill throws, control leaves
                    ' through the handler below instead of reaching the end of the function.
                    GetDataTable = New clsDthTag
                    ' The returned table is not disposed here. The caller owns it and any rows
                    ' taken from it.
                    sdaAdapter.Fill(GetDataTable)
                End Using
            End Using

        Catch exThreadEx As System.Threading.ThreadAbortException
            Throw
        Catch exSQL As Exception
            ' The function has no Return statement. On success it ends after the Try and returns
            ' the table assigned to the function name above.
            Throw New ApplicationException("clsDbhTag.GetDataTable: Error retrieving data from table ""hTag"": " & exSQL.Message, exSQL)
        End Try

    End Function

End Class
