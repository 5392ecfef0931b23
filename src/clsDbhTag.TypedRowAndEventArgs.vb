' Typed access to one row of the Tag table: each column gets a property whose getter casts the raw
' DataRow cell to the column's .NET type and whose setter stores the value, plus an IsXNull check
' and a SetXNull writer. Every read and write reaches its cell through a column object taken from
' m_dthTag, so the row and its table must agree on the column set. A getter turns a failed cast,
' which is what happens when the cell holds DBNull, into a StrongTypingException, so callers
' should test IsXNull before reading a column that may be empty. The event-args class pairs one
' such row with the DataRowAction that changed it.
Partial Friend NotInheritable Class clsDbhTag
    Partial Friend Class clsDrhTag
        Inherits DataRow

        ''' <summary>
        ''' Asks DataRow.IsNull with the column object itself, so no lookup by column name happens;
        ''' the result is True only while the cell holds DBNull.
        ''' </summary>
        Public Function IsTagTotalCoreWgtNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagTotalCoreWgtColumn)
        End Function

        ''' <summary>
        ''' Writes DBNull rather than a default value such as zero, which is what makes
        ''' IsTagTotalCoreWgtNull report True afterwards.
        ''' </summary>
        Public Sub SetTagTotalCoreWgtNull()
            Me(Me.m_dthTag.TagTotalCoreWgtColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Integer view of the bale-tag count. Example: after TagNoofBaleTags = 3 the getter
        ''' returns 3 and IsTagNoofBaleTagsNull returns False; after SetTagNoofBaleTagsNull the
        ''' check returns True and the getter throws StrongTypingException with the
        ''' InvalidCastException as its inner exception.
        ''' </summary>
        Public Property TagNoofBaleTags() As Integer
            Get
                ' The Try exists only to translate a cast failure; any other exception raised by
                ' the row indexer passes through unchanged.
                Try
                    Return CType(Me(Me.m_dthTag.TagNoofBaleTagsColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagNoofBaleTags' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As Integer)
                ' Goes through the DataRow indexer, so the row's usual column and row change
                ' events and version tracking apply to this write as to any other.
                Me(Me.m_dthTag.TagNoofBaleTagsColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Check this before reading TagNoofBaleTags, because the getter has no fallback value for
        ''' an empty cell.
        ''' </summary>
        Public Function IsTagNoofBaleTagsNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagNoofBaleTagsColumn)
        End Function

        Public Sub SetTagNoofBaleTagsNull()
            Me(Me.m_dthTag.TagNoofBaleTagsColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Follows the same pattern as TagNoofBaleTags: a DBNull cell makes CType fail and the
        ''' getter throw, so reading code should branch on IsTagNoofTestLabelsNull first.
        ''' </summary>
        Public Property TagNoofTestLabels() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagNoofTestLabelsColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagNoofTestLabels' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As Integer)
                Me(Me.m_dthTag.TagNoofTestLabelsColumn) = value
            End Set
        End Property

        Public Function IsTagNoofTestLabelsNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagNoofTestLabelsColumn)
        End Function

        ''' <summary>
        ''' Clears the test-label count; the getter throws from now until a new Integer is assigned.
        ''' </summary>
        Public Sub SetTagNoofTestLabelsNull()
            Me(Me.m_dthTag.TagNoofTestLabelsColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' String columns keep the same rule: a DBNull cell does not come back as Nothing or an
        ''' empty string, because converting DBNull to String fails and the getter raises
        ''' StrongTypingException.
        ''' </summary>
        Public Property TagCancelled() As String
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagCancelledColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagCancelled' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As String)
                ' Stores the text as given; this property does no trimming, case folding or
                ' validation of allowed values.
                Me(Me.m_dthTag.TagCancelledColumn) = value
            End Set
        End Property

        Public Function IsTagCancelledNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagCancelledColumn)
        End Function

        ''' <summary>
        ''' Puts the TagCancelled cell back to DBNull, after which IsTagCancelledNull is True and
        ''' the getter throws.
        ''' </summary>
        Public Sub SetTagCancelledNull()
            Me(Me.m_dthTag.TagCancelledColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Returns the result text exactly as stored in the cell, with no parsing or normalising.
        ''' </summary>
        Public Property TagTestResult() As String
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagTestResultColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagTestResult' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As String)
                Me(Me.m_dthTag.TagTestResultColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' True only for DBNull; an empty string stored in the cell counts as a value and returns
        ''' False here.
        ''' </summary>
        Public Function IsTagTestResultNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagTestResultColumn)
        End Function

        Public Sub SetTagTestResultNull()
            Me(Me.m_dthTag.TagTestResultColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Typed as String, not Boolean, so whatever text the cell holds is returned unchanged and
        ''' any interpretation is left to callers.
        ''' </summary>
        Public Property TagTestLinesGenerated() As String
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagTestLinesGeneratedColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagTestLinesGenerated' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As String)
                Me(Me.m_dthTag.TagTestLinesGeneratedColumn) = value
            End Set
        End Property

        Public Function IsTagTestLinesGeneratedNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagTestLinesGeneratedColumn)
        End Function

        Public Sub SetTagTestLinesGeneratedNull()
            Me(Me.m_dthTag.TagTestLinesGeneratedColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Free-text description; same DBNull rule as the other String properties.
        ''' </summary>
        Public Property TagDescription() As String
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagDescriptionColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagDescription' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As String)
                Me(Me.m_dthTag.TagDescriptionColumn) = value
            End Set
        End Property

        Public Function IsTagDescriptionNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagDescriptionColumn)
        End Function

        Public Sub SetTagDescriptionNull()
            Me(Me.m_dthTag.TagDescriptionColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Inspector value as text; it is not checked against any other table here.
        ''' </summary>
        Public Property TagInspector() As String
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagInspectorColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagInspector' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As String)
                Me(Me.m_dthTag.TagInspectorColumn) = value
            End Set
        End Property

        Public Function IsTagInspectorNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagInspectorColumn)
        End Function

        ''' <summary>
        ''' Clears the inspector cell to DBNull; reads then need IsTagInspectorNull to avoid the
        ''' exception.
        ''' </summary>
        Public Sub SetTagInspectorNull()
            Me(Me.m_dthTag.TagInspectorColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The scheduled inspection date is typed String here, unlike TagDateCreated, so this row
        ''' does no date parsing and callers comparing dates must convert the text themselves.
        ''' </summary>
        Public Property TagScheduledInspectionDate() As String
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagScheduledInspectionDateColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagScheduledInspectionDate' in table 'dtDataTable' is D" &
                            "BNull.", e)
                End Try
            End Get

            Set(ByVal value As String)
                Me(Me.m_dthTag.TagScheduledInspectionDateColumn) = value
            End Set
        End Property

        Public Function IsTagScheduledInspectionDateNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagScheduledInspectionDateColumn)
        End Function

        Public Sub SetTagScheduledInspectionDateNull()
            Me(Me.m_dthTag.TagScheduledInspectionDateColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Integer grower number; a DBNull cell throws on read just as for the other Integer
        ''' columns.
        ''' </summary>
        Public Property TagGrowerNo() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagGrowerNoColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagGrowerNo' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As Integer)
                Me(Me.m_dthTag.TagGrowerNoColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Lets callers tell a missing grower number from a real one before the Integer getter is
        ''' used.
        ''' </summary>
        Public Function IsTagGrowerNoNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagGrowerNoColumn)
        End Function

        Public Sub SetTagGrowerNoNull()
            Me(Me.m_dthTag.TagGrowerNoColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Grower name is held in its own column beside TagGrowerNo, and this row does nothing to
        ''' keep the two consistent.
        ''' </summary>
        Public Property TagGrowerName() As String
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagGrowerNameColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagGrowerName' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As String)
                Me(Me.m_dthTag.TagGrowerNameColumn) = value
            End Set
        End Property

        Public Function IsTagGrowerNameNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagGrowerNameColumn)
        End Function

        Public Sub SetTagGrowerNameNull()
            Me(Me.m_dthTag.TagGrowerNameColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Paddock name text; empty cells raise StrongTypingException on read.
        ''' </summary>
        Public Property TagPaddockName() As String
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagPaddockNameColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagPaddockName' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As String)
                Me(Me.m_dthTag.TagPaddockNameColumn) = value
            End Set
        End Property

        Public Function IsTagPaddockNameNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagPaddockNameColumn)
        End Function

        Public Sub SetTagPaddockNameNull()
            Me(Me.m_dthTag.TagPaddockNameColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Integer print sequence. Example: after TagPrintSequence = 5 a read returns 5; after
        ''' SetTagPrintSequenceNull a read throws.
        ''' </summary>
        Public Property TagPrintSequence() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagPrintSequenceColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagPrintSequence' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As Integer)
                Me(Me.m_dthTag.TagPrintSequenceColumn) = value
            End Set
        End Property

        Public Function IsTagPrintSequenceNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagPrintSequenceColumn)
        End Function

        Public Sub SetTagPrintSequenceNull()
            Me(Me.m_dthTag.TagPrintSequenceColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Print set as text, passed through unchanged in both directions.
        ''' </summary>
        Public Property TagPrintSet() As String
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagPrintSetColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagPrintSet' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As String)
                Me(Me.m_dthTag.TagPrintSetColumn) = value
            End Set
        End Property

        Public Function IsTagPrintSetNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagPrintSetColumn)
        End Function

        Public Sub SetTagPrintSetNull()
            Me(Me.m_dthTag.TagPrintSetColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Typed as String, so the stored text is returned as is rather than converted to a flag.
        ''' </summary>
        Public Property TagReceipted() As String
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagReceiptedColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagReceipted' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As String)
                Me(Me.m_dthTag.TagReceiptedColumn) = value
            End Set
        End Property

        Public Function IsTagReceiptedNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagReceiptedColumn)
        End Function

        Public Sub SetTagReceiptedNull()
            Me(Me.m_dthTag.TagReceiptedColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Date-typed: CType converts the stored value, and a DBNull cell still ends in
        ''' StrongTypingException instead of a default date.
        ''' </summary>
        Public Property TagDateCreated() As Date
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagDateCreatedColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagDateCreated' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As Date)
                Me(Me.m_dthTag.TagDateCreatedColumn) = value
            End Set
        End Property

        Public Function IsTagDateCreatedNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagDateCreatedColumn)
        End Function

        Public Sub SetTagDateCreatedNull()
            Me(Me.m_dthTag.TagDateCreatedColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Also Date-typed but kept in its own column, so the creation date and time are read,
        ''' written and nulled independently; combining them is left to callers.
        ''' </summary>
        Public Property TagTimeCreated() As Date
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagTimeCreatedColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagTimeCreated' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As Date)
                Me(Me.m_dthTag.TagTimeCreatedColumn) = value
            End Set
        End Property

        Public Function IsTagTimeCreatedNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagTimeCreatedColumn)
        End Function

        Public Sub SetTagTimeCreatedNull()
            Me(Me.m_dthTag.TagTimeCreatedColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Creating user as text; the row does not fill it in automatically.
        ''' </summary>
        Public Property TagUserCreated() As String
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagUserCreatedColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagUserCreated' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As String)
                Me(Me.m_dthTag.TagUserCreatedColumn) = value
            End Set
        End Property

        Public Function IsTagUserCreatedNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagUserCreatedColumn)
        End Function

        Public Sub SetTagUserCreatedNull()
            Me(Me.m_dthTag.TagUserCreatedColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' GPS-mapping requirement as text, not Boolean; callers decide which strings count as yes.
        ''' </summary>
        Public Property TagGPSMappingRequired() As String
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagGPSMappingRequiredColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagGPSMappingRequired' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As String)
                Me(Me.m_dthTag.TagGPSMappingRequiredColumn) = value
            End Set
        End Property

        Public Function IsTagGPSMappingRequiredNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagGPSMappingRequiredColumn)
        End Function

        Public Sub SetTagGPSMappingRequiredNull()
            Me(Me.m_dthTag.TagGPSMappingRequiredColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Completion marker kept as text like TagGPSMappingRequired, with the same DBNull rule.
        ''' </summary>
        Public Property TagGPSMappingCompleted() As String
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagGPSMappingCompletedColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagGPSMappingCompleted' in table 'dtDataTable' is DBNull." &
                            "", e)
                End Try
            End Get

            Set(ByVal value As String)
                Me(Me.m_dthTag.TagGPSMappingCompletedColumn) = value
            End Set
        End Property

        Public Function IsTagGPSMappingCompletedNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagGPSMappingCompletedColumn)
        End Function

        Public Sub SetTagGPSMappingCompletedNull()
            Me(Me.m_dthTag.TagGPSMappingCompletedColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Date-typed import stamp; check IsTagImportedDateNull first, as an unimported row would
        ''' otherwise throw on read.
        ''' </summary>
        Public Property TagImportedDate() As Date
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagImportedDateColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagImportedDate' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As Date)
                Me(Me.m_dthTag.TagImportedDateColumn) = value
            End Set
        End Property

        Public Function IsTagImportedDateNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagImportedDateColumn)
        End Function

        Public Sub SetTagImportedDateNull()
            Me(Me.m_dthTag.TagImportedDateColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Boolean getter: a DBNull cell throws rather than reading as False, so a row with no
        ''' value differs from one explicitly set to False; test IsTagSentToNavNull first.
        ''' </summary>
        Public Property TagSentToNav() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dthTag.TagSentToNavColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'TagSentToNav' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get

            Set(ByVal value As Boolean)
                Me(Me.m_dthTag.TagSentToNavColumn) = value
            End Set
        End Property

        Public Function IsTagSentToNavNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagSentToNavColumn)
        End Function

        Public Sub SetTagSentToNavNull()
            ' Returns the flag to the unknown state, distinct from False.
            Me(Me.m_dthTag.TagSentToNavColumn) = System.Convert.DBNull
        End Sub

    End Class

    ''' <summary>
    ''' Read-only carrier of one row and the DataRowAction for row-change notifications; both values
    ''' are fixed in the constructor and cannot change afterwards.
    ''' </summary>
    Friend Class clsDthTagRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrhTag
        Private eventAction As DataRowAction

        ''' <summary>
        ''' Stores the arguments as given, without checks, so a Nothing row reaches handlers as
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal row As clsDrhTag, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        ''' <summary>
        ''' Returns the same row object passed to the constructor, so a handler that edits it edits
        ''' the table's row.
        ''' </summary>
        Public ReadOnly Property Row() As clsDrhTag
            Get
                Return Me.eventRow
            End Get
        End Property

        ''' <summary>
        ''' Tells handlers which kind of change this was, such as Add, Change or Delete.
        ''' </summary>
        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

End Class
