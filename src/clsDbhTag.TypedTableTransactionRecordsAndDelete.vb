' Holds a typed DataTable for the hTag table and shared data-access methods that read rows of
' [hTag] into a new clsDshTag or delete one row by TagID. The select methods share one 37-column
' SELECT list and add WHERE clauses built from caller SqlParameters. A parameter name, minus its
' '@', must match a column of a freshly built clsDthTag before it is placed in the SQL text, and
' sort expressions go through the same check in BuildOrderBy. Each method rethrows
' ThreadAbortException unchanged and wraps any other exception in an ApplicationException that
' keeps the original as InnerException.
Partial Friend NotInheritable Class clsDbhTag

#Region " Typed DataTable "

    Partial Friend Class clsDthTag
        Inherits TypedTableBase(Of clsDrhTag)

        ''' <summary>
        ''' Each field holds one column of this table and is returned unchanged by the matching
        ''' read-only property below; a property returns Nothing if its field has not been assigned.
        ''' </summary>
        Private m_dcTagID As DataColumn
        Private m_dcTagTagNo As DataColumn
        Private m_dcTagRFiD As DataColumn
        Private m_dcTagARGTReferenceNo As DataColumn
        Private m_dcTagLocationCode As DataColumn
        Private m_dcTagTestModel As DataColumn
        Private m_dcTagPaddockNo As DataColumn
        Private m_dcTagSeason As DataColumn
        Private m_dcTagLotNo As DataColumn
        Private m_dcTagLevel As DataColumn
        Private m_dcTagSubAreaNo As DataColumn
        Private m_dcTagGroupNo As DataColumn
        Private m_dcTagBaleNo As DataColumn
        Private m_dcTagNoofBales As DataColumn
        Private m_dcTagNoofCores As DataColumn
        Private m_dcTagTotalCoreWgt As DataColumn
        Private m_dcTagNoofBaleTags As DataColumn
        Private m_dcTagNoofTestLabels As DataColumn
        Private m_dcTagCancelled As DataColumn
        Private m_dcTagTestResult As DataColumn
        Private m_dcTagTestLinesGenerated As DataColumn
        Private m_dcTagDescription As DataColumn
        Private m_dcTagInspector As DataColumn
        Private m_dcTagScheduledInspectionDate As DataColumn
        Private m_dcTagGrowerNo As DataColumn
        Private m_dcTagGrowerName As DataColumn
        Private m_dcTagPaddockName As DataColumn
        Private m_dcTagPrintSequence As DataColumn
        Private m_dcTagPrintSet As DataColumn
        Private m_dcTagReceipted As DataColumn
        Private m_dcTagDateCreated As DataColumn
        Private m_dcTagTimeCreated As DataColumn
        Private m_dcTagUserCreated As DataColumn
        Private m_dcTagGPSMappingRequired As DataColumn
        Private m_dcTagGPSMappingCompleted As DataColumn
        Private m_dcTagImportedDate As DataColumn
        Private m_dcTagSentToNav As DataColumn

        ''' <summary>
        ''' Names the table "hTag", the same name the select methods pass to Fill. InitClass runs
        ''' between BeginInit and EndInit, so the column setup is applied as one initialization.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "hTag"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies only table-level settings from another table, not its columns or rows.
        ''' CaseSensitive, Locale and Namespace are copied only when the source differs from its own
        ''' DataSet; otherwise this table keeps its defaults. table.DataSet is read without a check,
        ''' so the source table must belong to a DataSet or a NullReferenceException is thrown.
        ''' Locales are compared by culture name through ToString.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then
                Me.Locale = table.Locale
            End If
            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' The base constructor restores the table from serialized data, then InitVars is called.
        ''' Unlike the default constructor this path does not call InitClass, so the columns come
        ''' from the serialized schema.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        ''' <summary>
        ''' These properties return the DataColumn objects themselves, for use where a DataColumn is
        ''' needed rather than a column name.
        ''' </summary>
        Public ReadOnly Property TagIDColumn() As DataColumn
            Get
                Return Me.m_dcTagID
            End Get
        End Property

        Public ReadOnly Property TagTagNoColumn() As DataColumn
            Get
                Return Me.m_dcTagTagNo
            End Get
        End Property

        Public ReadOnly Property TagRFiDColumn() As DataColumn
            Get
                Return Me.m_dcTagRFiD
            End Get
        End Property

        Public ReadOnly Property TagARGTReferenceNoColumn() As DataColumn
            Get
                Return Me.m_dcTagARGTReferenceNo
            End Get
        End Property

        Public ReadOnly Property TagLocationCodeColumn() As DataColumn
            Get
                Return Me.m_dcTagLocationCode
            End Get
        End Property

        Public ReadOnly Property TagTestModelColumn() As DataColumn
            Get
                Return Me.m_dcTagTestModel
            End Get
        End Property

        Public ReadOnly Property TagPaddockNoColumn() As DataColumn
            Get
                Return Me.m_dcTagPaddockNo
            End Get
        End Property

        Public ReadOnly Property TagSeasonColumn() As DataColumn
            Get
                Return Me.m_dcTagSeason
            End Get
        End Property

        Public ReadOnly Property TagLotNoColumn() As DataColumn
            Get
                Return Me.m_dcTagLotNo
            End Get
        End Property

        Public ReadOnly Property TagLevelColumn() As DataColumn
            Get
                Return Me.m_dcTagLevel
            End Get
        End Property

        Public ReadOnly Property TagSubAreaNoColumn() As DataColumn
            Get
                Return Me.m_dcTagSubAreaNo
            End Get
        End Property

        Public ReadOnly Property TagGroupNoColumn() As DataColumn
            Get
                Return Me.m_dcTagGroupNo
            End Get
        End Property

        Public ReadOnly Property TagBaleNoColumn() As DataColumn
            Get
                Return Me.m_dcTagBaleNo
            End Get
        End Property

        Public ReadOnly Property TagNoofBalesColumn() As DataColumn
            Get
                Return Me.m_dcTagNoofBales
            End Get
        End Property

        Public ReadOnly Property TagNoofCoresColumn() As DataColumn
            Get
                Return Me.m_dcTagNoofCores
            End Get
        End Property

        Public ReadOnly Property TagTotalCoreWgtColumn() As DataColumn
            Get
                Return Me.m_dcTagTotalCoreWgt
            End Get
        End Property

        Public ReadOnly Property TagNoofBaleTagsColumn() As DataColumn
            Get
                Return Me.m_dcTagNoofBaleTags
            End Get
        End Property

        Public ReadOnly Property TagNoofTestLabelsColumn() As DataColumn
            Get
                Return Me.m_dcTagNoofTestLabels
            End Get
        End Property

        Public ReadOnly Property TagCancelledColumn() As DataColumn
            Get
                Return Me.m_dcTagCancelled
            End Get
        End Property

        Public ReadOnly Property TagTestResultColumn() As DataColumn
            Get
                Return Me.m_dcTagTestResult
            End Get
        End Property

        Public ReadOnly Property TagTestLinesGeneratedColumn() As DataColumn
            Get
                Return Me.m_dcTagTestLinesGenerated
            End Get
        End Property

        Public ReadOnly Property TagDescriptionColumn() As DataColumn
            Get
                Return Me.m_dcTagDescription
            End Get
        End Property

        Public ReadOnly Property TagInspectorColumn() As DataColumn
            Get
                Return Me.m_dcTagInspector
            End Get
        End Property

        Public ReadOnly Property TagScheduledInspectionDateColumn() As DataColumn
            Get
                Return Me.m_dcTagScheduledInspectionDate
            End Get
        End Property

        Public ReadOnly Property TagGrowerNoColumn() As DataColumn
            Get
                Return Me.m_dcTagGrowerNo
            End Get
        End Property

        Public ReadOnly Property TagGrowerNameColumn() As DataColumn
            Get
                Return Me.m_dcTagGrowerName
            End Get
        End Property

        Public ReadOnly Property TagPaddockNameColumn() As DataColumn
            Get
                Return Me.m_dcTagPaddockName
            End Get
        End Property

        Public ReadOnly Property TagPrintSequenceColumn() As DataColumn
            Get
                Return Me.m_dcTagPrintSequence
            End Get
        End Property

        Public ReadOnly Property TagPrintSetColumn() As DataColumn
            Get
                Return Me.m_dcTagPrintSet
            End Get
        End Property

        Public ReadOnly Property TagReceiptedColumn() As DataColumn
            Get
                Return Me.m_dcTagReceipted
            End Get
        End Property

        Public ReadOnly Property TagDateCreatedColumn() As DataColumn
            Get
                Return Me.m_dcTagDateCreated
            End Get
        End Property

        Public ReadOnly Property TagTimeCreatedColumn() As DataColumn
            Get
                Return Me.m_dcTagTimeCreated
            End Get
        End Property

        Public ReadOnly Property TagUserCreatedColumn() As DataColumn
            Get
                Return Me.m_dcTagUserCreated
            End Get
        End Property

        Public ReadOnly Property TagGPSMappingRequiredColumn() As DataColumn
            Get
                Return Me.m_dcTagGPSMappingRequired
            End Get
        End Property

        Public ReadOnly Property TagGPSMappingCompletedColumn() As DataColumn
            Get
                Return Me.m_dcTagGPSMappingCompleted
            End Get
        End Property

        Public ReadOnly Property TagImportedDateColumn() As DataColumn
            Get
                Return Me.m_dcTagImportedDate
            End Get
        End Property

        Public ReadOnly Property TagSentToNavColumn() As DataColumn
            Get
                Return Me.m_dcTagSentToNav
            End Get
        End Property

        Public Event hTagRowChanging As hTagRowChangeEventHandler

        Public Event hTagRowChanged As hTagRowChangeEventHandler

        Public Event hTagRowDeleting As hTagRowChangeEventHandler

        Public Event hTagRowDeleted As hTagRowChangeEventHandler

        ''' <summary>
        ''' Adds an existing row object through Rows.Add. DataRowCollection throws ArgumentException
        ''' if the row already belongs to this or another table, so the row should come from this
        ''' table's NewRow and not have been added before.
        ''' </summary>
        Public Overloads Sub AddhTagRow(ByVal row As clsDrhTag)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Counts every row in Rows, including rows marked Deleted that have not yet been accepted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Indexes Rows by position and casts the result to clsDrhTag; an index outside 0 to Count
        ''' - 1 throws from Rows before the cast is reached.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrhTag
            Get
                Return CType(Me.Rows(index), clsDrhTag)
            End Get
        End Property

    End Class

#End Region

    ''' <summary>
    ''' Acts as the whitelist for every identifier placed into SQL text in this class: a name is
    ''' accepted only if a newly built clsDthTag holds a column of that name. A new table is built
    ''' and disposed on every call, so each parameter or sort term costs one table construction.
    ''' </summary>
    Private Shared Function IsTagColumn(ByVal strColumn As String) As Boolean
        Using dthTag As New clsDthTag()
            Return dthTag.Columns.Contains(strColumn)
        End Using
    End Function

    Private Shared Function GetWhereColumn(ByVal spParam As System.Data.SqlClient.SqlParameter) As String
        Dim strColumn As String = spParam.ParameterName.Trim("@"c)
        If Not IsTagColumn(strColumn) Then
            Throw New ApplicationException("Unknown column for parameter. Parameter: " & spParam.ParameterName)
        End If
        Return "[" & strColumn & "]"
    End Function

    ''' <summary>
    ''' Rebuilds a caller's sort expression from checked parts instead of passing it through. Terms
    ''' are split on commas, and each term must hold one or two tokens separated by spaces or tabs.
    ''' For example, "TagLotNo desc, [TagSeason]" becomes "[TagLotNo] DESC, [TagSeason]". An empty
    ''' string, or a trailing comma such as "TagLotNo,", leaves a term with no tokens and throws. A
    ''' Nothing argument fails at Split, which the caller wraps like any other error.
    ''' </summary>
    Private Shared Function BuildOrderBy(ByVal strOrderBy As String) As String
        Dim lstTerms As New List(Of String)
        For Each strTerm As String In strOrderBy.Split(","c)
            Dim astrParts() As String = strTerm.Trim().Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If astrParts.Length < 1 OrElse astrParts.Length > 2 Then
                Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
            End If
            Dim strColumn As String = astrParts(0)
            ' Removes one enclosing pair of brackets so "[TagSeason]" and "TagSeason" are checked
            ' the same way. A lone "[" is shorter than two characters and stays as it is, then
            ' fails the column check.
            If strColumn.Length >= 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then
                strColumn = strColumn.Substring(1, strColumn.Length - 2)
            End If
            If Not IsTagColumn(strColumn) Then
                Throw New ApplicationException("Invalid sort column: " & astrParts(0))
            End If
            Dim strSortTerm As String = "[" & strColumn & "]"
            If astrParts.Length = 2 Then
                ' The direction is upper-cased before the check, so "desc" and "Desc" are accepted
                ' and written out as "DESC". Any other word, such as "DOWN", throws.
                Dim strDirection As String = astrParts(1).ToUpperInvariant()
                If strDirection <> "ASC" AndAlso strDirection <> "DESC" Then
                    Throw New ApplicationException("Invalid sort direction: " & astrParts(1))
                End If
                strSortTerm &= " " & strDirection
            End If
            lstTerms.Add(strSortTerm)
        Next
        Return Join(lstTerms.ToArray(), ", ")
    End Function

    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDshTag
        Dim dshTag As clsDshTag
        Try
            Dim strSQLBase As String
            Dim spParam As System.Data.SqlClient.SqlParameter
            Dim lstWhereParams As New List(Of String)

            strSQLBase = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " & _
                "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], " & _
                "[TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], " & _
                "[TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], " & _
                "[TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], " & _
                "[TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " & _
                "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                "[TagDateCreated], [TagTimeCreated], [TagUserCreated], " & _
                "[TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                "[TagImportedDate], [TagSentToNav] " & _
                "FROM [hTag]"

            ' The '@' prefix is checked before the name is used both as a placeholder in the SQL
            ' text and, after trimming, as the column name.
            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                If TypeOf spParam.Value Is String Then
                    lstWhereParams.Add(GetWhereColumn(spParam) & " LIKE " & spParam.ParameterName)
                Else
                    lstWhereParams.Add(GetWhereColumn(spParam) & " = " & spParam.ParameterName)
                End If
            Next

            ' With no parameters the WHERE clause is left out and every row of [hTag] is returned
            ' in the requested order.
            If lstWhereParams.Count > 0 Then
                strSQLBase &= " WHERE " & Join(lstWhereParams.ToArray(), " AND ")
            End If

            ' The sort expression is validated only after the WHERE clause is built. An invalid
            ' sort throws here and is wrapped by the Catch below, so the caller sees an
            ' ApplicationException around it.
            strSQLBase &= " ORDER BY " & BuildOrderBy(strOrderBy)

            ' The command uses the caller's connection and transaction and neither opens nor
            ' closes the connection. Fill opens a closed connection for the read and closes it
            ' again, and leaves an open one open.
            Using cmdSelect As New SqlClient.SqlCommand(strSQLBase, scConnection, stTransaction)
                ' The same SqlParameter objects are attached to this command. A SqlParameter can
                ' sit in only one parameter collection, and disposing the command does not detach
                ' it, so callers should pass new parameter objects on each call.
                cmdSelect.Parameters.AddRange(aspParams)

                Using adpTable As New SqlClient.SqlDataAdapter(cmdSelect)
                    dshTag = New clsDshTag()
                    ' A query that matches nothing still returns a new dataset whose table has no
                    ' rows, never Nothing.
                    adpTable.Fill(dshTag, "hTag")
                End Using
            End Using
        Catch ThreadEx As Threading.ThreadAbortException
            ' ThreadAbortException is rethrown as it is so the abort is not hidden inside an
            ' ApplicationException. Every other exception is wrapped with the prefix
            ' "clsDbhTag.GetDataSet", the same prefix the GetDataSet overload uses.
            Throw
        Catch Ex As Exception
            Throw New ApplicationException("clsDbhTag.GetDataSet: Error retrieving data from table ""hTag"": " & Ex.Message, Ex)
        End Try

        Return dshTag
    End Function

    ''' <summary>
    ''' Selects by exact TagID with no ORDER BY. An unknown id gives an empty table rather than an
    ''' error. The query and result match GetRecord(connection, transaction, Guid); only the
    ''' error-message prefix differs.
    ''' </summary>
    Friend Shared Overloads Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidTagID As System.Guid) As clsDshTag
        Dim dshTag As clsDshTag
        Try
            Dim strSQLBase As String

            strSQLBase = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " & _
                "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], " & _
                "[TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], " & _
                "[TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], " & _
                "[TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], " & _
                "[TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " & _
                "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                "[TagDateCreated], [TagTimeCreated], [TagUserCreated], " & _
                "[TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                "[TagImportedDate], [TagSentToNav] " & _
                "FROM [hTag]" & _
                " WHERE [TagID] = @TagID"

            Using cmdSelect As New SqlClient.SqlCommand(strSQLBase, scConnection, stTransaction)
                ' AddWithValue infers the parameter type from the Guid, so TagID is sent as a
                ' uniqueidentifier value rather than as text.
                cmdSelect.Parameters.AddWithValue("@TagID", guidTagID)

                Using adpTable As New SqlClient.SqlDataAdapter(cmdSelect)
                    dshTag = New clsDshTag()
                    adpTable.Fill(dshTag, "hTag")
                End Using
            End Using
        Catch ThreadEx As Threading.ThreadAbortException
            Throw
        Catch Ex As Exception
            Throw New ApplicationException("clsDbhTag.GetDataSet: Error retrieving data from table ""hTag"": " & Ex.Message, Ex)
        End Try

        Return dshTag
    End Function

    ''' <summary>
    ''' Runs the same single-TagID query as the Guid overload of GetDataSet and returns rows the
    ''' same way, with error messages prefixed "clsDbhTag.GetRecord".
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidTagID As System.Guid) As clsDshTag
        Dim dshTag As clsDshTag
        Try
            Dim strSQL As String

            strSQL = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " & _
                "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], " & _
                "[TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], " & _
                "[TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], " & _
                "[TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], " & _
                "[TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " & _
                "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                "[TagDateCreated], [TagTimeCreated], [TagUserCreated], " & _
                "[TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                "[TagImportedDate], [TagSentToNav] " & _
                "FROM [hTag]" & _
                " WHERE [TagID] = @TagID"
            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                cmdSelect.Parameters.AddWithValue("@TagID", guidTagID)

                Using adpTable As New SqlClient.SqlDataAdapter(cmdSelect)
                    dshTag = New clsDshTag()
                    adpTable.Fill(dshTag, "hTag")
                End Using
            End Using

        Catch ThreadEx As Threading.ThreadAbortException
            Throw
        Catch Ex As Exception
            Throw New ApplicationException("clsDbhTag.GetRecord: Error retrieving data from table ""hTag"": " & Ex.Message, Ex)
        End Try

        Return dshTag
    End Function

    ''' <summary>
    ''' Every parameter becomes an equality test, including String values, so '%' and '_' in a value
    ''' are matched literally rather than as wildcards. Conditions are joined with AND. With no
    ''' parameters the whole table is returned, and because there is no ORDER BY the query sets no
    ''' row order.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDshTag
        Dim dshTag As clsDshTag
        Try
            Dim strSQLBase As String
            Dim spParam As System.Data.SqlClient.SqlParameter
            Dim lstWhereParams As New List(Of String)

            strSQLBase = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " & _
                "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], " & _
                "[TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], " & _
                "[TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], " & _
                "[TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], " & _
                "[TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " & _
                "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                "[TagDateCreated], [TagTimeCreated], [TagUserCreated], " & _
                "[TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                "[TagImportedDate], [TagSentToNav] " & _
                "FROM [hTag]"

            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' GetWhereColumn throws for a name that is not a column, and the Catch below wraps
                ' that error like a database error.
                lstWhereParams.Add(GetWhereColumn(spParam) & " = " & spParam.ParameterName)
            Next

            If lstWhereParams.Count > 0 Then
                strSQLBase &= " WHERE " & Join(lstWhereParams.ToArray(), " AND ")
            End If

            Using cmdSelect As New SqlClient.SqlCommand(strSQLBase, scConnection, stTransaction)
                cmdSelect.Parameters.AddRange(aspParams)

                Using adpTable As New SqlClient.SqlDataAdapter(cmdSelect)
                    dshTag = New clsDshTag()
                    adpTable.Fill(dshTag, "hTag")
                End Using
            End Using
        Catch ThreadEx As Threading.ThreadAbortException
            Throw
        Catch Ex As Exception
            Throw New ApplicationException("clsDbhTag.GetRecord: Error retrieving data from table ""hTag"": " & Ex.Message, Ex)
        End Try

        Return dshTag
    End Function

    ''' <summary>
    ''' Uses the same LIKE-or-equals rules as GetDataSetLikeSort but adds no ORDER BY, so row order
    ''' is not set by the query. Its error messages use the "clsDbhTag.GetRecord" prefix, the same
    ''' as GetRecord.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDshTag
        Dim dshTag As clsDshTag
        Try
            Dim strSQLBase As String
            Dim spParam As System.Data.SqlClient.SqlParameter
            Dim lstWhereParams As New List(Of String)

            strSQLBase = "SELECT [TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " & _
                "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], [TagLotNo], " & _
                "[TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], [TagNoofBales], " & _
                "[TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], [TagNoofTestLabels], " & _
                "[TagCancelled], [TagTestResult], [TagTestLinesGenerated], [TagDescription], " & _
                "[TagInspector], [TagScheduledInspectionDate], [TagGrowerNo], [TagGrowerName], " & _
                "[TagPaddockName], [TagPrintSequence], [TagPrintSet], [TagReceipted], " & _
                "[TagDateCreated], [TagTimeCreated], [TagUserCreated], " & _
                "[TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
                "[TagImportedDate], [TagSentToNav] " & _
                "FROM [hTag]"

            For Each spParam In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                If TypeOf spParam.Value Is String Then
                    lstWhereParams.Add(GetWhereColumn(spParam) & " LIKE " & spParam.ParameterName)
                Else
                    lstWhereParams.Add(GetWhereColumn(spParam) & " = " & spParam.ParameterName)
                End If
            Next

            If lstWhereParams.Count > 0 Then
                strSQLBase &= " WHERE " & Join(lstWhereParams.ToArray(), " AND ")
            End If

            Using cmdSelect As New SqlClient.SqlCommand(strSQLBase, scConnection, stTransaction)
                cmdSelect.Parameters.AddRange(aspParams)

                Using adpTable As New SqlClient.SqlDataAdapter(cmdSelect)
                    dshTag = New clsDshTag()
                    adpTable.Fill(dshTag, "hTag")
                End Using
            End Using
        Catch ThreadEx As Threading.ThreadAbortException
            Throw
        Catch Ex As Exception
            Throw New ApplicationException("clsDbhTag.GetRecord: Error retrieving data from table ""hTag"": " & Ex.Message, Ex)
        End Try

        Return dshTag
    End Function

    ''' <summary>
    ''' Opens its own connection from mdlDeclaration.g_strConnectionString, so the delete runs
    ''' outside any transaction the caller holds and takes effect as soon as the statement
    ''' completes. The count of affected rows is not read, so an unknown TagID deletes nothing and
    ''' raises no error.
    ''' </summary>
    Friend Shared Sub Delete(ByVal guidTagID As System.Guid)
        Try
            Dim strDelete As String
            strDelete = "DELETE FROM [hTag] WHERE [TagID] = @TagID"
            Using scConnection As New SqlClient.SqlConnection(mdlDeclaration.g_strConnectionString)
                scConnection.Open()

                Using cmdDelete As New SqlClient.SqlCommand(strDelete, scConnection)
                    cmdDelete.Parameters.AddWithValue("@TagID", guidTagID)
                    cmdDelete.ExecuteNonQuery()
                End Using

                scConnection.Close()
            End Using
        Catch ThreadEx As Threading.ThreadAbortException
            Throw
        Catch Ex As Exception
            Throw New ApplicationException("clsDbhTag.Delete: Error deleting data from table ""hTag"": " & Ex.Message, Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the caller's connection with no transaction. The connection must already be open,
    ''' and SqlClient throws InvalidOperationException if that connection has a pending local
    ''' transaction, because the command is not enlisted in it; use the transaction overload in that
    ''' case.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal guidTagID As System.Guid)
        Try
            Dim strDelete As String
            strDelete = "DELETE FROM [hTag] WHERE [TagID] = @TagID"
            Using cmdDelete As New SqlClient.SqlCommand(strDelete, scConnection)
                cmdDelete.Parameters.AddWithValue("@TagID", guidTagID)
                cmdDelete.ExecuteNonQuery()
            End Using
        Catch ThreadEx As Threading.ThreadAbortException
            Throw
        Catch Ex As Exception
            Throw New ApplicationException("clsDbhTag.Delete: Error deleting data from table ""hTag"": " & Ex.Message, Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the delete inside the caller's transaction, so it becomes permanent only when the
    ''' caller commits and is undone by a rollback. The transaction must belong to scConnection.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidTagID As System.Guid)
        Try
            Dim strDelete As String
            strDelete = "DELETE FROM [hTag] WHERE [TagID] = @TagID"
            Using cmdDelete As New SqlClient.SqlCommand(strDelete, scConnection, stTransaction)
                cmdDelete.Parameters.AddWithValue("@TagID", guidTagID)
                cmdDelete.ExecuteNonQuery()
            End Using
        Catch ThreadEx As Threading.ThreadAbortException
            Throw
        Catch Ex As Exception
            Throw New ApplicationException("clsDbhTag.Delete: Error deleting data from table ""hTag"": " & Ex.Message, Ex)
        End Try
    End Sub

End Class
