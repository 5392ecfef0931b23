Partial Friend NotInheritable Class clsDbhBuffer
	
	Partial Friend Class clsDthBuffer
		Inherits Global.System.Data.TypedTableBase(Of clsDrhBuffer)
        
        Private m_dcBufferID As Global.System.Data.DataColumn
        
        Private m_dcBufferBatch As Global.System.Data.DataColumn
        
        Private m_dcBufferRFID As Global.System.Data.DataColumn
        
        Private m_dcBufferReaderName As Global.System.Data.DataColumn
        
        Private m_dcBufferReaderCode As Global.System.Data.DataColumn
        
        Private m_dcBufferDirection As Global.System.Data.DataColumn
        
        Private m_dcBufferLatitude As Global.System.Data.DataColumn
        
        Private m_dcBufferLongitude As Global.System.Data.DataColumn
        
        Private m_dcBufferCreated As Global.System.Data.DataColumn
        
        Private m_dcBufferIsSent As Global.System.Data.DataColumn
        
        Private m_dcBufferSentDateTime As Global.System.Data.DataColumn
        
        Public ReadOnly Property BufferDirectionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcBufferDirection
            End Get
        End Property
        
        Public ReadOnly Property BufferLatitudeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcBufferLatitude
            End Get
        End Property
        
        Public ReadOnly Property BufferLongitudeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcBufferLongitude
            End Get
        End Property
        
        Public ReadOnly Property BufferCreatedColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcBufferCreated
            End Get
        End Property
        
        Public ReadOnly Property BufferIsSentColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcBufferIsSent
            End Get
        End Property
        
        Public ReadOnly Property BufferSentDateTimeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcBufferSentDateTime
            End Get
        End Property
        
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrhBuffer
            Get
                Return CType(Me.Rows(index),clsDrhBuffer)
            End Get
        End Property
        
        Public Event hBufferRowChanging As hBufferRowChangeEventHandler
        
        Public Event hBufferRowChanged As hBufferRowChangeEventHandler
        
        Public Event hBufferRowDeleting As hBufferRowChangeEventHandler
        
        Public Event hBufferRowDeleted As hBufferRowChangeEventHandler
        
        Public Overloads Sub AddhBufferRow(ByVal row As clsDrhBuffer)
            Me.Rows.Add(row)
        End Sub
        
        Public Overloads Function AddhBufferRow( _
                    ByVal BufferID As System.Guid,  _
                    ByVal BufferBatch As String,  _
                    ByVal BufferRFID As String,  _
                    ByVal BufferReaderName As String,  _
                    ByVal BufferReaderCode As String,  _
                    ByVal BufferDirection As String,  _
                    ByVal BufferLatitude As Decimal,  _
                    ByVal BufferLongitude As Decimal,  _
                    ByVal BufferCreated As Date,  _
                    ByVal BufferIsSent As Boolean,  _
                    ByVal BufferSentDateTime As Date) As clsDrhBuffer
            Dim rowclsDrhBuffer As clsDrhBuffer = CType(Me.NewRow,clsDrhBuffer)
            Dim columnValuesArray() As Object = New Object() {BufferID, BufferBatch, BufferRFID, BufferReaderName, BufferReaderCode, BufferDirection, BufferLatitude, BufferLongitude, BufferCreated, BufferIsSent, BufferSentDateTime}
            rowclsDrhBuffer.ItemArray = columnValuesArray
            Me.Rows.Add(rowclsDrhBuffer)
            Return rowclsDrhBuffer
        End Function
        
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As clsDthBuffer = CType(MyBase.Clone,clsDthBuffer)
            cln.InitVars
            Return cln
        End Function
        
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New clsDthBuffer()
        End Function
        
        Friend Sub InitVars()
            Me.m_dcBufferID = MyBase.Columns("BufferID")
            Me.m_dcBufferBatch = MyBase.Columns("BufferBatch")
            Me.m_dcBufferRFID = MyBase.Columns("BufferRFID")
            Me.m_dcBufferReaderName = MyBase.Columns("BufferReaderName")
            Me.m_dcBufferReaderCode = MyBase.Columns("BufferReaderCode")
            Me.m_dcBufferDirection = MyBase.Columns("BufferDirection")
            Me.m_dcBufferLatitude = MyBase.Columns("BufferLatitude")
            Me.m_dcBufferLongitude = MyBase.Columns("BufferLongitude")
            Me.m_dcBufferCreated = MyBase.Columns("BufferCreated")
            Me.m_dcBufferIsSent = MyBase.Columns("BufferIsSent")
            Me.m_dcBufferSentDateTime = MyBase.Columns("BufferSentDateTime")
        End Sub
        
        Private Sub InitClass()
            Me.m_dcBufferID = New Global.System.Data.DataColumn("BufferID", GetType(System.Guid), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcBufferID.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcBufferID)
            Me.m_dcBufferBatch = New Global.System.Data.DataColumn("BufferBatch", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcBufferBatch.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcBufferBatch)
            Me.m_dcBufferRFID = New Global.System.Data.DataColumn("BufferRFID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcBufferRFID.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcBufferRFID)
            Me.m_dcBufferReaderName = New Global.System.Data.DataColumn("BufferReaderName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcBufferReaderName.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcBufferReaderName)
            Me.m_dcBufferReaderCode = New Global.System.Data.DataColumn("BufferReaderCode", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcBufferReaderCode.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcBufferReaderCode)
            Me.m_dcBufferDirection = New Global.System.Data.DataColumn("BufferDirection", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcBufferDirection.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcBufferDirection)
            Me.m_dcBufferLatitude = New Global.System.Data.DataColumn("BufferLatitude", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcBufferLatitude.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcBufferLatitude)
            Me.m_dcBufferLongitude = New Global.System.Data.DataColumn("BufferLongitude", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcBufferLongitude.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcBufferLongitude)
            Me.m_dcBufferCreated = New Global.System.Data.DataColumn("BufferCreated", GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcBufferCreated.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcBufferCreated)
            Me.m_dcBufferIsSent = New Global.System.Data.DataColumn("BufferIsSent", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcBufferIsSent.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcBufferIsSent)
            Me.m_dcBufferSentDateTime = New Global.System.Data.DataColumn("BufferSentDateTime", GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcBufferSentDateTime.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcBufferSentDateTime)
        End Sub
        
        Public Function NewhBufferRow() As clsDrhBuffer
            Return CType(Me.NewRow,clsDrhBuffer)
        End Function
        
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New clsDrhBuffer(builder)
        End Function
        
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(clsDrhBuffer)
        End Function
        
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.hBufferRowChangedEvent) Is Nothing) Then
                RaiseEvent hBufferRowChanged(Me, New clsDthBufferRowChangeEventArgs(CType(e.Row,clsDrhBuffer), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.hBufferRowChangingEvent) Is Nothing) Then
                RaiseEvent hBufferRowChanging(Me, New clsDthBufferRowChangeEventArgs(CType(e.Row,clsDrhBuffer), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.hBufferRowDeletedEvent) Is Nothing) Then
                RaiseEvent hBufferRowDeleted(Me, New clsDthBufferRowChangeEventArgs(CType(e.Row,clsDrhBuffer), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.hBufferRowDeletingEvent) Is Nothing) Then
                RaiseEvent hBufferRowDeleting(Me, New clsDthBufferRowChangeEventArgs(CType(e.Row,clsDrhBuffer), e.Action))
            End If
        End Sub
        
        Public Sub RemovehBufferRow(ByVal row As clsDrhBuffer)
            Me.Rows.Remove(row)
        End Sub
        
        Public Delegate Sub hBufferRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDthBufferRowChangeEventArgs)
        
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Friend Class clsDrhBuffer
        Inherits Global.System.Data.DataRow
        
        Private m_dthBuffer As clsDthBuffer
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.m_dthBuffer = CType(Me.Table,clsDthBuffer)
        End Sub
        
        Public Property BufferID() As System.Guid
            Get
                Return CType(Me(Me.m_dthBuffer.BufferIDColumn),System.Guid)
            End Get
            Set
                Me(Me.m_dthBuffer.BufferIDColumn) = value
            End Set
        End Property
        
        Public Property BufferBatch() As String
            Get
                Return CType(Me(Me.m_dthBuffer.BufferBatchColumn),String)
            End Get
            Set
                Me(Me.m_dthBuffer.BufferBatchColumn) = value
            End Set
        End Property
        
        Public Property BufferRFID() As String
            Get
                Return CType(Me(Me.m_dthBuffer.BufferRFIDColumn),String)
            End Get
            Set
                Me(Me.m_dthBuffer.BufferRFIDColumn) = value
            End Set
        End Property
        
        Public Property BufferReaderName() As String
            Get
                Return CType(Me(Me.m_dthBuffer.BufferReaderNameColumn),String)
            End Get
            Set
                Me(Me.m_dthBuffer.BufferReaderNameColumn) = value
            End Set
        End Property
        
        Public Property BufferReaderCode() As String
            Get
                Return CType(Me(Me.m_dthBuffer.BufferReaderCodeColumn),String)
            End Get
            Set
                Me(Me.m_dthBuffer.BufferReaderCodeColumn) = value
            End Set
        End Property
        
        Public Property BufferDirection() As String
            Get
                Return CType(Me(Me.m_dthBuffer.BufferDirectionColumn),String)
            End Get
            Set
                Me(Me.m_dthBuffer.BufferDirectionColumn) = value
            End Set
        End Property
        
        Public Property BufferLatitude() As Decimal
            Get
                Return CType(Me(Me.m_dthBuffer.BufferLatitudeColumn),Decimal)
            End Get
            Set
                Me(Me.m_dthBuffer.BufferLatitudeColumn) = value
            End Set
        End Property
        
        Public Property BufferLongitude() As Decimal
            Get
                Return CType(Me(Me.m_dthBuffer.BufferLongitudeColumn),Decimal)
            End Get
            Set
                Me(Me.m_dthBuffer.BufferLongitudeColumn) = value
            End Set
        End Property
        
        Public Property BufferCreated() As Date
            Get
                Return CType(Me(Me.m_dthBuffer.BufferCreatedColumn),Date)
            End Get
            Set
                Me(Me.m_dthBuffer.BufferCreatedColumn) = value
            End Set
        End Property
        
        Public Property BufferIsSent() As Boolean
            Get
                Try 
                    Return CType(Me(Me.m_dthBuffer.BufferIsSentColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'BufferIsSent' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthBuffer.BufferIsSentColumn) = value
            End Set
        End Property
        
        Public Function IsBufferIsSentNull() As Boolean
            Return Me.IsNull(Me.m_dthBuffer.BufferIsSentColumn)
        End Function
        
        Public Sub SetBufferIsSentNull()
            Me(Me.m_dthBuffer.BufferIsSentColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property BufferSentDateTime() As Date
            Get
                Try 
                    Return CType(Me(Me.m_dthBuffer.BufferSentDateTimeColumn),Date)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'BufferSentDateTime' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dthBuffer.BufferSentDateTimeColumn) = value
            End Set
        End Property
        
        Public Function IsBufferSentDateTimeNull() As Boolean
            Return Me.IsNull(Me.m_dthBuffer.BufferSentDateTimeColumn)
        End Function
        
        Public Sub SetBufferSentDateTimeNull()
            Me(Me.m_dthBuffer.BufferSentDateTimeColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    Friend Class clsDthBufferRowChangeEventArgs
        Inherits Global.System.EventArgs
        
        Private eventRow As clsDrhBuffer
        
        Private eventAction As Global.System.Data.DataRowAction
        
        Public Sub New(ByVal row As clsDrhBuffer, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        Public ReadOnly Property Row() As clsDrhBuffer
            Get
                Return Me.eventRow
            End Get
        End Property
        
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
End Class
