' Deletes a row from the hDevice database table by key, and defines an in-memory typed table, row
' and event-args class for the same fourteen columns. Delete runs inside a connection and
' transaction supplied by the caller. The table class either builds its columns (InitClass, for a
' new table) or binds its column fields by name to columns that already exist (InitVars, after
' deserialization or Clone). Every row it creates is a clsDrhDevice that keeps a reference to its
' table and reads and writes values through that table's column objects. The row-change overrides
' pass each base DataTable event on as a typed event that carries the typed row.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbhDevice

#Region " Table Data Manipulation "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Delete data in table [hDevice]. 
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
      ByVal stTransaction As SqlTransaction, _
      ByVal guidDeviceID As Guid)

        ' scConnection must be open and stTransaction must belong to it, because the command is
        ' enlisted in that transaction. Commit or rollback is left to the caller, so a deleted row
        ' is only durable once the caller commits.
        Try
            ' Build DELETE command
            Dim strSQL As String = _
              "DELETE FROM [hDevice] WHERE" & _
              " [DeviceID] = @DeviceID"

            ' Execute SQL command
            Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' The key is passed as a parameter rather than joined into the SQL text.
                ' AddWithValue infers the SQL parameter type from the Guid value.
                cmdCommand.Parameters.AddWithValue("@DeviceID", guidDeviceID)
                ' The affected-row count is discarded, so deleting a DeviceID that matches no row
                ' completes without error.
                cmdCommand.ExecuteNonQuery()
            End Using
        Catch ex As Threading.ThreadAbortException
            ' A thread abort is rethrown unchanged so the general handler below cannot turn it
            ' into an ApplicationException.
            Throw
        Catch ex As Exception
            ' Every other failure is wrapped with the method and table name in the message, and
            ' the original exception is kept as InnerException for callers that need the provider
            ' error.
            Throw New ApplicationException( _
              "clsDbhDevice.Delete: Error deleting data from table ""hDevice"": " & _
              ex.Message, ex)
        End Try

    End Sub

#End Region


#Region " Table Class "


    ''' <summary>
    ''' Typed DataTable for hDevice whose rows are clsDrhDevice. The fourteen column fields must
    ''' always refer to columns of this table instance, because the typed row properties read and
    ''' write through them.
    ''' </summary>
    Friend Class clsDthDevice
        Inherits TypedTableBase(Of clsDrhDevice)

#Region " Class Member Declarations "
        ''' <summary>
        ''' These fields are set by InitClass for a new table or by InitVars for a deserialized or
        ''' cloned one. A field stays Nothing if neither has run or if its name does not match an
        ''' existing column.
        ''' </summary>
        Private m_dcDeviceID As DataColumn
        Private m_dcDeviceName As DataColumn
        Private m_dcDeviceIPAddress As DataColumn
        Private m_dcDeviceCode As DataColumn
        Private m_dcDeviceMACAddress As DataColumn
        Private m_dcDeviceUserName As DataColumn
        Private m_dcDevicePassword As DataColumn
        Private m_dcDeviceLocation As DataColumn
        Private m_dcDeviceIsIn As DataColumn
        Private m_dcDeviceCreated As DataColumn
        Private m_dcDeviceIsActive As DataColumn
        Private m_dcDeviceIsNew As DataColumn
        Private m_dcDevicePEPortEntry As DataColumn
        Private m_dcDevicePEPortExit As DataColumn
#End Region

#Region " Constructors "

        ''' <summary>
        ''' BeginInit and EndInit bracket InitClass so that the columns are added while the table is
        ''' in initialization mode.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            TableName = "hDevice"
            BeginInit()
            InitClass()
            EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from another table but adds no columns and does not call
        ''' InitVars, so the column properties return Nothing until the columns exist and InitVars
        ''' runs. table.DataSet must not be Nothing, because CaseSensitive, Locale and Namespace are
        ''' compared against it and copied only when they differ.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString() <> table.DataSet.Locale.ToString()) Then
                Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                [Namespace] = table.Namespace
            End If
            Prefix = table.Prefix
            MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' The base constructor restores the columns from the serialized data, and InitVars then
        ''' binds the fields to them by name.
        ''' </summary>
        Protected Sub New( _
            ByVal info As System.Runtime.Serialization.SerializationInfo, _
            ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            InitVars()
        End Sub

#End Region

#Region " Public Properties "

        Public ReadOnly Property DeviceIDColumn() As DataColumn
            Get
                Return m_dcDeviceID
            End Get
        End Property

        Public ReadOnly Property DeviceNameColumn() As DataColumn
            Get
                Return m_dcDeviceName
            End Get
        End Property

        Public ReadOnly Property DeviceIPAddressColumn() As DataColumn
            Get
                Return m_dcDeviceIPAddress
            End Get
        End Property

        Public ReadOnly Property DeviceCodeColumn() As DataColumn
            Get
                Return m_dcDeviceCode
            End Get
        End Property

        Public ReadOnly Property DeviceMACAddressColumn() As DataColumn
            Get
                Return m_dcDeviceMACAddress
            End Get
        End Property

        Public ReadOnly Property DeviceUserNameColumn() As DataColumn
            Get
                Return m_dcDeviceUserName
            End Get
        End Property

        Public ReadOnly Property DevicePasswordColumn() As DataColumn
            Get
                Return m_dcDevicePassword
            End Get
        End Property

        Public ReadOnly Property DeviceLocationColumn() As DataColumn
            Get
                Return m_dcDeviceLocation
            End Get
        End Property

        Public ReadOnly Property DeviceIsInColumn() As DataColumn
            Get
                Return m_dcDeviceIsIn
            End Get
        End Property

        Public ReadOnly Property DeviceCreatedColumn() As DataColumn
            Get
                Return m_dcDeviceCreated
            End Get
        End Property

        Public ReadOnly Property DeviceIsActiveColumn() As DataColumn
            Get
                Return m_dcDeviceIsActive
            End Get
        End Property

        Public ReadOnly Property DeviceIsNewColumn() As DataColumn
            Get
                Return m_dcDeviceIsNew
            End Get
        End Property

        Public ReadOnly Property DevicePEPortEntryColumn() As DataColumn
            Get
                Return m_dcDevicePEPortEntry
            End Get
        End Property

        Public ReadOnly Property DevicePEPortExitColumn() As DataColumn
            Get
                Return m_dcDevicePEPortExit
            End Get
        End Property

        ''' <summary>
        ''' Counts every row in Rows, including rows in the Deleted state that are still held in the
        ''' collection.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Casts the row at that position to the typed row. An index outside 0 to Count - 1 throws
        ''' from Rows.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrhDevice
            Get
                Return CType(Rows(index), clsDrhDevice)
            End Get
        End Property

#End Region

#Region " Events "

        ''' <summary>
        ''' Handler signature shared by the four typed row events below. It receives a
        ''' clsDthDeviceRowChangeEventArgs instead of the base DataRowChangeEventArgs.
        ''' </summary>
        Public Delegate Sub hDeviceRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDthDeviceRowChangeEventArgs)

        Public Event hDeviceRowChanging As hDeviceRowChangeEventHandler

        Public Event hDeviceRowChanged As hDeviceRowChangeEventHandler

        Public Event hDeviceRowDeleting As hDeviceRowChangeEventHandler

        Public Event hDeviceRowDeleted As hDeviceRowChangeEventHandler

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' The row should come from NewhDeviceRow on this table. DataRowCollection.Add throws if
        ''' the row already belongs to a table.
        ''' </summary>
        Public Sub AddhDeviceRow(ByVal row As clsDrhDevice)
            Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Creates, fills and attaches a row in one call, and returns it so the caller can keep
        ''' using it.
        ''' </summary>
        Public Function AddhDeviceRow( _
          ByVal DeviceID As Guid, _
          ByVal DeviceName As String, _
          ByVal DeviceIPAddress As String, _
          ByVal DeviceCode As Integer, _
          ByVal DeviceMACAddress As String, _
          ByVal DeviceUserName As String, _
          ByVal DevicePassword As String, _
          ByVal DeviceLocation As String, _
          ByVal DeviceIsIn As String, _
          ByVal DeviceCreated As DateTime, _
          ByVal DeviceIsActive As Boolean, _
          ByVal DeviceIsNew As Boolean, ByVal DevicePEPortEntry As Integer, ByVal DevicePEPortExit As Integer) As clsDrhDevice

            Dim rowhDeviceRow As clsDrhDevice = CType(NewRow, clsDrhDevice)
            ' ItemArray assigns values by position, so this array must follow the order in which
            ' InitClass adds the columns. For example, DeviceCode is the fourth entry because it
            ' is the fourth column added. Reordering either list silently puts values in the wrong
            ' columns, or fails on a type conversion.
            Dim columnValuesArray() As Object = New Object() {DeviceID, DeviceName, DeviceIPAddress, DeviceCode, DeviceMACAddress, DeviceUserName, DevicePassword, DeviceLocation, DeviceIsIn, DeviceCreated, DeviceIsActive, DeviceIsNew, DevicePEPortEntry, DevicePEPortExit}
            rowhDeviceRow.ItemArray = columnValuesArray
            ' No primary key is defined on this table, so a duplicate DeviceID is not rejected
            ' here.
            Rows.Add(rowhDeviceRow)
            Return rowhDeviceRow
        End Function

        ''' <summary>
        ''' After the base Clone, InitVars rebinds the fields by name to the returned table's own
        ''' columns. Without this call, the clone's column properties would not refer to the clone's
        ''' columns.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDthDevice = CType(MyBase.Clone, clsDthDevice)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' The base DataTable calls this when it needs a new table of the same type, for example
        ''' during Clone, so the copy stays a clsDthDevice.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDthDevice
        End Function

#End Region

#Region " Internal Methods "

        ''' <summary>
        ''' Looks up each column by name. A name that is not in Columns leaves its field Nothing,
        ''' and later row property access through that field then fails.
        ''' </summary>
        Friend Sub InitVars()
            m_dcDeviceID = Columns("DeviceID")
            m_dcDeviceName = Columns("DeviceName")
            m_dcDeviceIPAddress = Columns("DeviceIPAddress")
            m_dcDeviceCode = Columns("DeviceCode")
            m_dcDeviceMACAddress = Columns("DeviceMACAddress")
            m_dcDeviceUserName = Columns("DeviceUserName")
            m_dcDevicePassword = Columns("DevicePassword")
            m_dcDeviceLocation = Columns("DeviceLocation")
            m_dcDeviceIsIn = Columns("DeviceIsIn")
            m_dcDeviceCreated = Columns("DeviceCreated")
            m_dcDeviceIsActive = Columns("DeviceIsActive")
            m_dcDeviceIsNew = Columns("DeviceIsNew")
            m_dcDevicePEPortEntry = Columns("DevicePEPortEntry")
            m_dcDevicePEPortExit = Columns("DevicePEPortExit")
        End Sub

#End Region

#Region " Private Methods "

        ''' <summary>
        ''' The order of Columns.Add here sets the column ordinals that AddhDeviceRow relies on. No
        ''' column allows DBNull and none has a default value, so a row cannot be added until every
        ''' one of the fourteen columns has been given a value.
        ''' </summary>
        Private Sub InitClass()
            ' DeviceID Column
            m_dcDeviceID = New DataColumn("DeviceID", GetType(Guid), Nothing, MappingType.Element)
            m_dcDeviceID.AllowDBNull = False
            Columns.Add(m_dcDeviceID)

            ' DeviceName Column
            m_dcDeviceName = New DataColumn("DeviceName", GetType(String), Nothing, MappingType.Element)
            m_dcDeviceName.AllowDBNull = False
            Columns.Add(m_dcDeviceName)

            ' DeviceIPAddress Column
            m_dcDeviceIPAddress = New DataColumn("DeviceIPAddress", GetType(String), Nothing, MappingType.Element)
            m_dcDeviceIPAddress.AllowDBNull = False
            Columns.Add(m_dcDeviceIPAddress)

            ' DeviceCode Column
            m_dcDeviceCode = New DataColumn("DeviceCode", GetType(Integer), Nothing, MappingType.Element)
            m_dcDeviceCode.AllowDBNull = False
            Columns.Add(m_dcDeviceCode)

            ' DeviceMACAddress Column
            m_dcDeviceMACAddress = New DataColumn("DeviceMACAddress", GetType(String), Nothing, MappingType.Element)
            m_dcDeviceMACAddress.AllowDBNull = False
            Columns.Add(m_dcDeviceMACAddress)

            ' DeviceUserName Column
            m_dcDeviceUserName = New DataColumn("DeviceUserName", GetType(String), Nothing, MappingType.Element)
            m_dcDeviceUserName.AllowDBNull = False
            Columns.Add(m_dcDeviceUserName)

            ' DevicePassword Column
            m_dcDevicePassword = New DataColumn("DevicePassword", GetType(String), Nothing, MappingType.Element)
            m_dcDevicePassword.AllowDBNull = False
            Columns.Add(m_dcDevicePassword)

            ' DeviceLocation Column
            m_dcDeviceLocation = New DataColumn("DeviceLocation", GetType(String), Nothing, MappingType.Element)
            m_dcDeviceLocation.AllowDBNull = False
            Columns.Add(m_dcDeviceLocation)

            ' DeviceIsIn Column
            m_dcDeviceIsIn = New DataColumn("DeviceIsIn", GetType(String), Nothing, MappingType.Element)
            m_dcDeviceIsIn.AllowDBNull = False
            Columns.Add(m_dcDeviceIsIn)

            ' DeviceCreated Column
            m_dcDeviceCreated = New DataColumn("DeviceCreated", GetType(DateTime), Nothing, MappingType.Element)
            m_dcDeviceCreated.AllowDBNull = False
            Columns.Add(m_dcDeviceCreated)

            ' DeviceIsActive Column
            m_dcDeviceIsActive = New DataColumn("DeviceIsActive", GetType(Boolean), Nothing, MappingType.Element)
            m_dcDeviceIsActive.AllowDBNull = False
            Columns.Add(m_dcDeviceIsActive)

            ' DeviceIsNew Column
            m_dcDeviceIsNew = New DataColumn("DeviceIsNew", GetType(Boolean), Nothing, MappingType.Element)
            m_dcDeviceIsNew.AllowDBNull = False
            Columns.Add(m_dcDeviceIsNew)

            ' DevicePEPortEntry Column
            m_dcDevicePEPortEntry = New DataColumn("DevicePEPortEntry", GetType(Integer), Nothing, MappingType.Element)
            m_dcDevicePEPortEntry.AllowDBNull = False
            Columns.Add(m_dcDevicePEPortEntry)

            ' DevicePEPortExit Column
            m_dcDevicePEPortExit = New DataColumn("DevicePEPortExit", GetType(Integer), Nothing, MappingType.Element)
            m_dcDevicePEPortExit.AllowDBNull = False
            Columns.Add(m_dcDevicePEPortExit)
        End Sub

        ''' <summary>
        ''' Returns a detached typed row. The caller sets every column on it, then attaches it with
        ''' AddhDeviceRow.
        ''' </summary>
        Public Function NewhDeviceRow() As clsDrhDevice
            Return CType(NewRow(), clsDrhDevice)
        End Function

        ''' <summary>
        ''' NewRow calls this hook, so every row this table creates is a clsDrhDevice. The casts in
        ''' Item, NewhDeviceRow and the event overrides depend on it.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrhDevice(builder)
        End Function

        ''' <summary>
        ''' Tells the base DataTable which row type this table creates, so rows built through the
        ''' base class are clsDrhDevice too.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrhDevice)
        End Function

        ''' <summary>
        ''' The base handling and untyped RowChanged event run first, then the typed event. The
        ''' hidden hDeviceRowChangedEvent field is checked so that the event-args object is only
        ''' built when a handler is attached.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (hDeviceRowChangedEvent) Is Nothing) Then
                RaiseEvent hDeviceRowChanged(Me, New clsDthDeviceRowChangeEventArgs(CType(e.Row, clsDrhDevice), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Raised before the change is applied; the typed handler sees the same row and action as
        ''' the base RowChanging event.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (hDeviceRowChangingEvent) Is Nothing) Then
                RaiseEvent hDeviceRowChanging(Me, New clsDthDeviceRowChangeEventArgs(CType(e.Row, clsDrhDevice), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Raised after deletion, when the row is in the Deleted state.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (hDeviceRowDeletedEvent) Is Nothing) Then
                RaiseEvent hDeviceRowDeleted(Me, New clsDthDeviceRowChangeEventArgs(CType(e.Row, clsDrhDevice), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Raised before the row is marked Deleted.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (hDeviceRowDeletingEvent) Is Nothing) Then
                RaiseEvent hDeviceRowDeleting(Me, New clsDthDeviceRowChangeEventArgs(CType(e.Row, clsDrhDevice), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Rows.Remove deletes the row and detaches it at once, rather than only marking it
        ''' Deleted.
        ''' </summary>
        Public Sub RemovehDeviceRow(ByVal row As clsDrhDevice)
            Rows.Remove(row)
        End Sub

#End Region

    End Class

#End Region


#Region " Row Class "


    ''' <summary>
    ''' Typed row for clsDthDevice, with one strongly typed property for each column.
    ''' </summary>
    Friend Class clsDrhDevice
        Inherits DataRow

#Region " Class Member Declarations "
        ''' <summary>
        ''' The owning table, cached once at construction. It gives the properties direct access to
        ''' the column objects.
        ''' </summary>
        Private m_dthDevice As clsDthDevice
#End Region

#Region " Constructors "

        ''' <summary>
        ''' Rows are built through NewRowFromBuilder, so Me.Table is already a clsDthDevice here;
        ''' the cast fails for a row built for any other table type.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            m_dthDevice = CType(Me.Table, clsDthDevice)
        End Sub

#End Region

#Region " Public Properties "

        Public Property DeviceID() As Guid
            Get
                Dim value As Object = Me(m_dthDevice.DeviceIDColumn)
                ' A Nothing value returns the default Guid. Otherwise the stored object is cast to
                ' Guid.
                If value Is Nothing Then
                    Return Nothing
                Else
                    Return CType(value, Guid)
                End If
            End Get
            Set(ByVal Value As Guid)
                Me(m_dthDevice.DeviceIDColumn) = Value
            End Set
        End Property

        Public Property DeviceName() As String
            Get
                ' The string getters use CStr on the raw column value. Reading a column of a new
                ' row before it is set throws, because no defaults are defined.
                Return CStr(Me(m_dthDevice.DeviceNameColumn))
            End Get
            Set(ByVal Value As String)
                Me(m_dthDevice.DeviceNameColumn) = Value
            End Set
        End Property

        Public Property DeviceIPAddress() As String
            Get
                Return CStr(Me(m_dthDevice.DeviceIPAddressColumn))
            End Get
            Set(ByVal Value As String)
                Me(m_dthDevice.DeviceIPAddressColumn) = Value
            End Set
        End Property

        Public Property DeviceCode() As Integer
            Get
                ' CInt converts the stored Integer. Like the other getters, it throws if the
                ' column has no value yet.
                Return CInt(Me(m_dthDevice.DeviceCodeColumn))
            End Get
            Set(ByVal Value As Integer)
                Me(m_dthDevice.DeviceCodeColumn) = Value
            End Set
        End Property

        Public Property DeviceMACAddress() As String
            Get
                Return CStr(Me(m_dthDevice.DeviceMACAddressColumn))
            End Get
            Set(ByVal Value As String)
                Me(m_dthDevice.DeviceMACAddressColumn) = Value
            End Set
        End Property

        Public Property DeviceUserName() As String
            Get
                Return CStr(Me(m_dthDevice.DeviceUserNameColumn))
            End Get
            Set(ByVal Value As String)
                Me(m_dthDevice.DeviceUserNameColumn) = Value
            End Set
        End Property

        Public Property DevicePassword() As String
            Get
                Return CStr(Me(m_dthDevice.DevicePasswordColumn))
            End Get
            Set(ByVal Value As String)
                Me(m_dthDevice.DevicePasswordColumn) = Value
            End Set
        End Property

        Public Property DeviceLocation() As String
            Get
                Return CStr(Me(m_dthDevice.DeviceLocationColumn))
            End Get
            Set(ByVal Value As String)
                Me(m_dthDevice.DeviceLocationColumn) = Value
            End Set
        End Property

        Public Property DeviceIsIn() As String
            Get
                ' DeviceIsIn is stored and returned as a String, matching its column type in
                ' InitClass.
                Return CStr(Me(m_dthDevice.DeviceIsInColumn))
            End Get
            Set(ByVal Value As String)
                Me(m_dthDevice.DeviceIsInColumn) = Value
            End Set
        End Property

        Public Property DeviceCreated() As Date
            Get
                ' DeviceCreated holds a DateTime value and is returned through CDate.
                Return CDate(Me(m_dthDevice.DeviceCreatedColumn))
            End Get
            Set(ByVal Value As Date)
                Me(m_dthDevice.DeviceCreatedColumn) = Value
            End Set
        End Property

        Public Property DeviceIsActive() As Boolean
            Get
                ' The Boolean getters use CBool, so an unset value on a new row throws just as the
                ' other getters do.
                Return CBool(Me(m_dthDevice.DeviceIsActiveColumn))
            End Get
            Set(ByVal Value As Boolean)
                Me(m_dthDevice.DeviceIsActiveColumn) = Value
            End Set
        End Property

        Public Property DeviceIsNew() As Boolean
            Get
                Return CBool(Me(m_dthDevice.DeviceIsNewColumn))
            End Get
            Set(ByVal Value As Boolean)
                Me(m_dthDevice.DeviceIsNewColumn) = Value
            End Set
        End Property

        Public Property DevicePEPortEntry() As Integer
            Get
                Return CInt(Me(m_dthDevice.DevicePEPortEntryColumn))
            End Get
            Set(ByVal Value As Integer)
                ' Assigning a value goes through the DataRow indexer, so the Changing and Changed
                ' events fire and the row state is updated.
                Me(m_dthDevice.DevicePEPortEntryColumn) = Value
            End Set
        End Property

        Public Property DevicePEPortExit() As Integer
            Get
                Return CInt(Me(m_dthDevice.DevicePEPortExitColumn))
            End Get
            Set(ByVal Value As Integer)
                ' Setting the value on a row that is attached to the table raises the typed
                ' hDeviceRowChanging and hDeviceRowChanged events through the table's overrides.
                Me(m_dthDevice.DevicePEPortExitColumn) = Value
            End Set
        End Property

#End Region

    End Class

#End Region


#Region " Row Event Class "


    ''' <summary>
    ''' Event data for the four typed row events: the affected typed row and the DataRowAction taken
    ''' from the base event.
    ''' </summary>
    Friend Class clsDthDeviceRowChangeEventArgs
        Inherits System.EventArgs

#Region " Class Member Declarations "
        Private eventRow As clsDrhDevice
        Private eventAction As DataRowAction
#End Region

#Region " Constructors "

        ''' <summary>
        ''' Stores the row and action as they were passed when the event was raised. Neither can be
        ''' changed afterwards.
        ''' </summary>
        Public Sub New(ByVal row As clsDrhDevice, ByVal action As DataRowAction)
            MyBase.New()
            eventRow = row
            eventAction = action
        End Sub

#End Region

#Region " Public Properties "

        Public ReadOnly Property Row() As clsDrhDevice
            Get
                Return eventRow
            End Get
        End Property

        ''' <summary>
        ''' Values come from DataRowAction, for example Add, Change or Delete, depending on the
        ''' operation that raised the event.
        ''' </summary>
        Public ReadOnly Property Action() As DataRowAction
            Get
                Return eventAction
            End Get
        End Property

#End Region

    End Class

#End Region

End Class
