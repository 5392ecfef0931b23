Option Strict Off
Option Explicit On

Partial Friend NotInheritable Class clsDbhTag
    
    Partial Friend Class clsDthTag
        Inherits Global.System.Data.TypedTableBase(Of clsDrhTag)
        
        Public Delegate Sub hTagRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDthTagRowChangeEventArgs)
        
        Public Overloads Function AddhTagRow( _
                    ByVal TagID As System.Guid,  _
                    ByVal TagTagNo As String,  _
                    ByVal TagRFiD As String,  _
                    ByVal TagARGTReferenceNo As String,  _
                    ByVal TagLocationCode As String,  _
                    ByVal TagTestModel As String,  _
                    ByVal TagPaddockNo As String,  _
                    ByVal TagSeason As Integer,  _
                    ByVal TagLotNo As String,  _
                    ByVal TagLevel As String,  _
                    ByVal TagSubAreaNo As Integer,  _
                    ByVal TagGroupNo As Integer,  _
                    ByVal TagBaleNo As Integer,  _
                    ByVal TagNoofBales As Integer,  _
                    ByVal TagNoofCores As Integer,  _
                    ByVal TagTotalCoreWgt As Double,  _
                    ByVal TagNoofBaleTags As Integer,  _
                    ByVal TagNoofTestLabels As Integer,  _
                    ByVal TagCancelled As String,  _
                    ByVal TagTestResult As String,  _
                    ByVal TagTestLinesGenerated As String,  _
                    ByVal TagDescription As String,  _
                    ByVal TagInspector As String,  _
                    ByVal TagScheduledInspectionDate As String,  _
                    ByVal TagGrowerNo As Integer,  _
                    ByVal TagGrowerName As String,  _
                    ByVal TagPaddockName As String,  _
                    ByVal TagPrintSequence As Integer,  _
                    ByVal TagPrintSet As String,  _
                    ByVal TagReceipted As String,  _
                    ByVal TagDateCreated As Date,  _
                    ByVal TagTimeCreated As Date,  _
                    ByVal TagUserCreated As String,  _
                    ByVal TagGPSMappingRequired As String,  _
                    ByVal TagGPSMappingCompleted As String,  _
                    ByVal TagImportedDate As Date,  _
                    ByVal TagSentToNav As Boolean) As clsDrhTag
            Dim rowhTagRow As clsDrhTag = CType(Me.NewRow,clsDrhTag)
            Dim columnValuesArray() As Object = New Object() {TagID, TagTagNo, TagRFiD, TagARGTReferenceNo, TagLocationCode, TagTestModel, TagPaddockNo, TagSeason, TagLotNo, TagLevel, TagSubAreaNo, TagGroupNo, TagBaleNo, TagNoofBales, TagNoofCores, TagTotalCoreWgt, TagNoofBaleTags, TagNoofTestLabels, TagCancelled, TagTestResult, TagTestLinesGenerated, TagDescription, TagInspector, TagScheduledInspectionDate, TagGrowerNo, TagGrowerName, TagPaddockName, TagPrintSequence, TagPrintSet, TagReceipted, TagDateCreated, TagTimeCreated, TagUserCreated, TagGPSMappingRequired, TagGPSMappingCompleted, TagImportedDate, TagSentToNav}
            rowhTagRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowhTagRow)
            Return rowhTagRow
        End Function
        
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As clsDthTag = CType(MyBase.Clone,clsDthTag)
            cln.InitVars
            Return cln
        End Function
        
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New clsDthTag()
        End Function
        
        Friend Sub InitVars()
            Me.m_dcTagID = MyBase.Columns("TagID")
            Me.m_dcTagTagNo = MyBase.Columns("TagTagNo")
            Me.m_dcTagRFiD = MyBase.Columns("TagRFiD")
            Me.m_dcTagARGTReferenceNo = MyBase.Columns("TagARGTReferenceNo")
            Me.m_dcTagLocationCode = MyBase.Columns("TagLocationCode")
            Me.m_dcTagTestModel = MyBase.Columns("TagTestModel")
            Me.m_dcTagPaddockNo = MyBase.Columns("TagPaddockNo")
            Me.m_dcTagSeason = MyBase.Columns("TagSeason")
            Me.m_dcTagLotNo = MyBase.Columns("TagLotNo")
            Me.m_dcTagLevel = MyBase.Columns("TagLevel")
            Me.m_dcTagSubAreaNo = MyBase.Columns("TagSubAreaNo")
            Me.m_dcTagGroupNo = MyBase.Columns("TagGroupNo")
            Me.m_dcTagBaleNo = MyBase.Columns("TagBaleNo")
            Me.m_dcTagNoofBales = MyBase.Columns("TagNoofBales")
            Me.m_dcTagNoofCores = MyBase.Columns("TagNoofCores")
            Me.m_dcTagTotalCoreWgt = MyBase.Columns("TagTotalCoreWgt")
            Me.m_dcTagNoofBaleTags = MyBase.Columns("TagNoofBaleTags")
            Me.m_dcTagNoofTestLabels = MyBase.Columns("TagNoofTestLabels")
            Me.m_dcTagCancelled = MyBase.Columns("TagCancelled")
            Me.m_dcTagTestResult = MyBase.Columns("TagTestResult")
            Me.m_dcTagTestLinesGenerated = MyBase.Columns("TagTestLinesGenerated")
            Me.m_dcTagDescription = MyBase.Columns("TagDescription")
            Me.m_dcTagInspector = MyBase.Columns("TagInspector")
            Me.m_dcTagScheduledInspectionDate = MyBase.Columns("TagScheduledInspectionDate")
            Me.m_dcTagGrowerNo = MyBase.Columns("TagGrowerNo")
            Me.m_dcTagGrowerName = MyBase.Columns("TagGrowerName")
            Me.m_dcTagPaddockName = MyBase.Columns("TagPaddockName")
            Me.m_dcTagPrintSequence = MyBase.Columns("TagPrintSequence")
            Me.m_dcTagPrintSet = MyBase.Columns("TagPrintSet")
            Me.m_dcTagReceipted = MyBase.Columns("TagReceipted")
            Me.m_dcTagDateCreated = MyBase.Columns("TagDateCreated")
            Me.m_dcTagTimeCreated = MyBase.Columns("TagTimeCreated")
            Me.m_dcTagUserCreated = MyBase.Columns("TagUserCreated")
            Me.m_dcTagGPSMappingRequired = MyBase.Columns("TagGPSMappingRequired")
            Me.m_dcTagGPSMappingCompleted = MyBase.Columns("TagGPSMappingCompleted")
            Me.m_dcTagImportedDate = MyBase.Columns("TagImportedDate")
            Me.m_dcTagSentToNav = MyBase.Columns("TagSentToNav")
        End Sub
        
        Private Sub InitClass()
            Me.m_dcTagID = New Global.System.Data.DataColumn("TagID", GetType(Global.System.Guid), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagID.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcTagID)
            Me.m_dcTagTagNo = New Global.System.Data.DataColumn("TagTagNo", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagTagNo.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagTagNo)
            Me.m_dcTagRFiD = New Global.System.Data.DataColumn("TagRFiD", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagRFiD.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagRFiD)
            Me.m_dcTagARGTReferenceNo = New Global.System.Data.DataColumn("TagARGTReferenceNo", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagARGTReferenceNo.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagARGTReferenceNo)
            Me.m_dcTagLocationCode = New Global.System.Data.DataColumn("TagLocationCode", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagLocationCode.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagLocationCode)
            Me.m_dcTagTestModel = New Global.System.Data.DataColumn("TagTestModel", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagTestModel.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagTestModel)
            Me.m_dcTagPaddockNo = New Global.System.Data.DataColumn("TagPaddockNo", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagPaddockNo.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagPaddockNo)
            Me.m_dcTagSeason = New Global.System.Data.DataColumn("TagSeason", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagSeason.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagSeason)
            Me.m_dcTagLotNo = New Global.System.Data.DataColumn("TagLotNo", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagLotNo.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagLotNo)
            Me.m_dcTagLevel = New Global.System.Data.DataColumn("TagLevel", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagLevel.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagLevel)
            Me.m_dcTagSubAreaNo = New Global.System.Data.DataColumn("TagSubAreaNo", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagSubAreaNo.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagSubAreaNo)
            Me.m_dcTagGroupNo = New Global.System.Data.DataColumn("TagGroupNo", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagGroupNo.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagGroupNo)
            Me.m_dcTagBaleNo = New Global.System.Data.DataColumn("TagBaleNo", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagBaleNo.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagBaleNo)
            Me.m_dcTagNoofBales = New Global.System.Data.DataColumn("TagNoofBales", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagNoofBales.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagNoofBales)
            Me.m_dcTagNoofCores = New Global.System.Data.DataColumn("TagNoofCores", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagNoofCores.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagNoofCores)
            Me.m_dcTagTotalCoreWgt = New Global.System.Data.DataColumn("TagTotalCoreWgt", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagTotalCoreWgt.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagTotalCoreWgt)
            Me.m_dcTagNoofBaleTags = New Global.System.Data.DataColumn("TagNoofBaleTags", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagNoofBaleTags.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagNoofBaleTags)
            Me.m_dcTagNoofTestLabels = New Global.System.Data.DataColumn("TagNoofTestLabels", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagNoofTestLabels.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagNoofTestLabels)
            Me.m_dcTagCancelled = New Global.System.Data.DataColumn("TagCancelled", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagCancelled.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagCancelled)
            Me.m_dcTagTestResult = New Global.System.Data.DataColumn("TagTestResult", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagTestResult.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagTestResult)
            Me.m_dcTagTestLinesGenerated = New Global.System.Data.DataColumn("TagTestLinesGenerated", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagTestLinesGenerated.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagTestLinesGenerated)
            Me.m_dcTagDescription = New Global.System.Data.DataColumn("TagDescription", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagDescription.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagDescription)
            Me.m_dcTagInspector = New Global.System.Data.DataColumn("TagInspector", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagInspector.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagInspector)
            Me.m_dcTagScheduledInspectionDate = New Global.System.Data.DataColumn("TagScheduledInspectionDate", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagScheduledInspectionDate.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagScheduledInspectionDate)
            Me.m_dcTagGrowerNo = New Global.System.Data.DataColumn("TagGrowerNo", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagGrowerNo.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagGrowerNo)
            Me.m_dcTagGrowerName = New Global.System.Data.DataColumn("TagGrowerName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagGrowerName.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagGrowerName)
            Me.m_dcTagPaddockName = New Global.System.Data.DataColumn("TagPaddockName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagPaddockName.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagPaddockName)
            Me.m_dcTagPrintSequence = New Global.System.Data.DataColumn("TagPrintSequence", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagPrintSequence.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagPrintSequence)
            Me.m_dcTagPrintSet = New Global.System.Data.DataColumn("TagPrintSet", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagPrintSet.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagPrintSet)
            Me.m_dcTagReceipted = New Global.System.Data.DataColumn("TagReceipted", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagReceipted.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagReceipted)
            Me.m_dcTagDateCreated = New Global.System.Data.DataColumn("TagDateCreated", GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagDateCreated.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagDateCreated)
            Me.m_dcTagTimeCreated = New Global.System.Data.DataColumn("TagTimeCreated", GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagTimeCreated.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagTimeCreated)
            Me.m_dcTagUserCreated = New Global.System.Data.DataColumn("TagUserCreated", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagUserCreated.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagUserCreated)
            Me.m_dcTagGPSMappingRequired = New Global.System.Data.DataColumn("TagGPSMappingRequired", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagGPSMappingRequired.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagGPSMappingRequired)
            Me.m_dcTagGPSMappingCompleted = New Global.System.Data.DataColumn("TagGPSMappingCompleted", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagGPSMappingCompleted.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagGPSMappingCompleted)
            Me.m_dcTagImportedDate = New Global.System.Data.DataColumn("TagImportedDate", GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagImportedDate.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagImportedDate)
            Me.m_dcTagSentToNav = New Global.System.Data.DataColumn("TagSentToNav", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcTagSentToNav.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcTagSentToNav)
        End Sub
        
        Public Function NewhTagRow() As clsDrhTag
            Return CType(Me.NewRow,clsDrhTag)
        End Function
        
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New clsDrhTag(builder)
        End Function
        
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(clsDrhTag)
        End Function
        
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.hTagRowChangedEvent) Is Nothing) Then
                RaiseEvent hTagRowChanged(Me, New clsDthTagRowChangeEventArgs(CType(e.Row,clsDrhTag), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.hTagRowChangingEvent) Is Nothing) Then
                RaiseEvent hTagRowChanging(Me, New clsDthTagRowChangeEventArgs(CType(e.Row,clsDrhTag), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.hTagRowDeletedEvent) Is Nothing) Then
                RaiseEvent hTagRowDeleted(Me, New clsDthTagRowChangeEventArgs(CType(e.Row,clsDrhTag), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.hTagRowDeletingEvent) Is Nothing) Then
                RaiseEvent hTagRowDeleting(Me, New clsDthTagRowChangeEventArgs(CType(e.Row,clsDrhTag), e.Action))
            End If
        End Sub
        
        Public Sub RemovehTagRow(ByVal row As clsDrhTag)
            Me.Rows.Remove(row)
        End Sub
        
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Friend Class clsDrhTag
        Inherits Global.System.Data.DataRow
        
        Private m_dthTag As clsDthTag
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.m_dthTag = CType(Me.Table,clsDthTag)
        End Sub
        
        Public Property TagID() As System.Guid
            Get
                Return CType(Me(Me.m_dthTag.TagIDColumn),System.Guid)
            End Get
            Set
                Me(Me.m_dthTag.TagIDColumn) = value
            End Set
        End Property
        
        Public Property TagTagNo() As String
            Get
                Try 
                    Return CType(Me(Me.m_dthTag.TagTagNoColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TagTagNo' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthTag.TagTagNoColumn) = value
            End Set
        End Property
        
        Public Function IsTagTagNoNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagTagNoColumn)
        End Function
        
        Public Sub SetTagTagNoNull()
            Me(Me.m_dthTag.TagTagNoColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property TagRFiD() As String
            Get
                Try 
                    Return CType(Me(Me.m_dthTag.TagRFiDColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TagRFiD' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthTag.TagRFiDColumn) = value
            End Set
        End Property
        
        Public Function IsTagRFiDNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagRFiDColumn)
        End Function
        
        Public Sub SetTagRFiDNull()
            Me(Me.m_dthTag.TagRFiDColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property TagARGTReferenceNo() As String
            Get
                Try 
                    Return CType(Me(Me.m_dthTag.TagARGTReferenceNoColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TagARGTReferenceNo' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthTag.TagARGTReferenceNoColumn) = value
            End Set
        End Property
        
        Public Function IsTagARGTReferenceNoNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagARGTReferenceNoColumn)
        End Function
        
        Public Sub SetTagARGTReferenceNoNull()
            Me(Me.m_dthTag.TagARGTReferenceNoColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property TagLocationCode() As String
            Get
                Try 
                    Return CType(Me(Me.m_dthTag.TagLocationCodeColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TagLocationCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthTag.TagLocationCodeColumn) = value
            End Set
        End Property
        
        Public Function IsTagLocationCodeNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagLocationCodeColumn)
        End Function
        
        Public Sub SetTagLocationCodeNull()
            Me(Me.m_dthTag.TagLocationCodeColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property TagTestModel() As String
            Get
                Try 
                    Return CType(Me(Me.m_dthTag.TagTestModelColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TagTestModel' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthTag.TagTestModelColumn) = value
            End Set
        End Property
        
        Public Function IsTagTestModelNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagTestModelColumn)
        End Function
        
        Public Sub SetTagTestModelNull()
            Me(Me.m_dthTag.TagTestModelColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property TagPaddockNo() As String
            Get
                Try 
                    Return CType(Me(Me.m_dthTag.TagPaddockNoColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TagPaddockNo' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthTag.TagPaddockNoColumn) = value
            End Set
        End Property
        
        Public Function IsTagPaddockNoNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagPaddockNoColumn)
        End Function
        
        Public Sub SetTagPaddockNoNull()
            Me(Me.m_dthTag.TagPaddockNoColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property TagSeason() As Integer
            Get
                Try 
                    Return CType(Me(Me.m_dthTag.TagSeasonColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TagSeason' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthTag.TagSeasonColumn) = value
            End Set
        End Property
        
        Public Function IsTagSeasonNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagSeasonColumn)
        End Function
        
        Public Sub SetTagSeasonNull()
            Me(Me.m_dthTag.TagSeasonColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property TagLotNo() As String
            Get
                Try 
                    Return CType(Me(Me.m_dthTag.TagLotNoColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TagLotNo' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthTag.TagLotNoColumn) = value
            End Set
        End Property
        
        Public Function IsTagLotNoNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagLotNoColumn)
        End Function
        
        Public Sub SetTagLotNoNull()
            Me(Me.m_dthTag.TagLotNoColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property TagLevel() As String
            Get
                Try 
                    Return CType(Me(Me.m_dthTag.TagLevelColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TagLevel' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthTag.TagLevelColumn) = value
            End Set
        End Property
        
        Public Function IsTagLevelNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagLevelColumn)
        End Function
        
        Public Sub SetTagLevelNull()
            Me(Me.m_dthTag.TagLevelColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property TagSubAreaNo() As Integer
            Get
                Try 
                    Return CType(Me(Me.m_dthTag.TagSubAreaNoColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TagSubAreaNo' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthTag.TagSubAreaNoColumn) = value
            End Set
        End Property
        
        Public Function IsTagSubAreaNoNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagSubAreaNoColumn)
        End Function
        
        Public Sub SetTagSubAreaNoNull()
            Me(Me.m_dthTag.TagSubAreaNoColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property TagGroupNo() As Integer
            Get
                Try 
                    Return CType(Me(Me.m_dthTag.TagGroupNoColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TagGroupNo' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthTag.TagGroupNoColumn) = value
            End Set
        End Property
        
        Public Function IsTagGroupNoNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagGroupNoColumn)
        End Function
        
        Public Sub SetTagGroupNoNull()
            Me(Me.m_dthTag.TagGroupNoColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property TagBaleNo() As Integer
            Get
                Try 
                    Return CType(Me(Me.m_dthTag.TagBaleNoColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TagBaleNo' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthTag.TagBaleNoColumn) = value
            End Set
        End Property
        
        Public Function IsTagBaleNoNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagBaleNoColumn)
        End Function
        
        Public Sub SetTagBaleNoNull()
            Me(Me.m_dthTag.TagBaleNoColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property TagNoofBales() As Integer
            Get
                Try 
                    Return CType(Me(Me.m_dthTag.TagNoofBalesColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TagNoofBales' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthTag.TagNoofBalesColumn) = value
            End Set
        End Property
        
        Public Function IsTagNoofBalesNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagNoofBalesColumn)
        End Function
        
        Public Sub SetTagNoofBalesNull()
            Me(Me.m_dthTag.TagNoofBalesColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property TagNoofCores() As Integer
            Get
                Try 
                    Return CType(Me(Me.m_dthTag.TagNoofCoresColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TagNoofCores' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthTag.TagNoofCoresColumn) = value
            End Set
        End Property
        
        Public Function IsTagNoofCoresNull() As Boolean
            Return Me.IsNull(Me.m_dthTag.TagNoofCoresColumn)
        End Function
        
        Public Sub SetTagNoofCoresNull()
            Me(Me.m_dthTag.TagNoofCoresColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property TagTotalCoreWgt() As Double
            Get
                Try 
                    Return CType(Me(Me.m_dthTag.TagTotalCoreWgtColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TagTotalCoreWgt' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthTag.TagTotalCoreWgtColumn) = value
            End Set
        End Property
        
    End Class
    
End Class
