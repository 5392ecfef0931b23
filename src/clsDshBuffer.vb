''' <summary>
''' A typed DataSet that holds one table named "hBuffer", of type clsDbhBuffer.clsDthBuffer, and
''' keeps the dthBuffer field pointing at it. The public constructor, the serialization constructor,
''' ReadXmlSerializable and Clone each build or restore the tables first. They then call InitVars,
''' which looks the table up by name and re-binds the field, so the hBuffer property follows
''' whatever table is in the collection. A handler on the Tables and Relations collections repeats
''' that re-binding whenever something is removed. GetTypedDataSetSchema publishes this DataSet's
''' schema into an XmlSchemaSet unless a byte-identical schema is already there.
''' </summary>
Friend Class clsDshBuffer
    Inherits Global.System.Data.DataSet
    
    ''' <summary>
    ''' Set by InitClass and refreshed by InitVars; it is Nothing when no table named "hBuffer" is
    ''' present.
    ''' </summary>
    Private dthBuffer As clsDbhBuffer.clsDthBuffer
    
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        ' The handler is attached only after InitClass has run, so adding the table there never
        ' reaches SchemaChanged.
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        ' Passing false means the base constructor does not construct the schema from info; the
        ' branches below do that.
        MyBase.New(info, context, false)
        If (Me.IsBinarySerialized(info, context) = true) Then
            ' In the binary path, InitVars(false) only re-binds the field and skips the table's
            ' own InitVars.
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' Outside the binary path, the schema arrives as an XML string stored under the
        ' "XmlSchema" key.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet
            Dim schemaReader As Global.System.Xml.XmlTextReader = New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema))
            ' With XmlResolver set to Nothing, the reader does not fetch anything external that
            ' the schema text refers to.
            schemaReader.XmlResolver = Nothing
            ds.ReadXmlSchema(schemaReader)
            ' The plain table read from the schema is wrapped in the typed table class, so hBuffer
            ' returns the typed type.
            If (Not (ds.Tables("hBuffer")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbhBuffer.clsDthBuffer(ds.Tables("hBuffer")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' With preserveChanges false and MissingSchemaAction.Add, any further tables or
            ' columns in ds that this instance lacks are added.
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Dim schemaReader As Global.System.Xml.XmlTextReader = New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema))
            schemaReader.XmlResolver = Nothing
            ' Under ExcludeSchema the schema text is read straight into this instance instead of
            ' going through a scratch DataSet.
            Me.ReadXmlSchema(schemaReader)
        End If
        ' Row data is restored only after either branch has put the schema in place.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
    
    <Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property hBuffer() As clsDbhBuffer.clsDthBuffer
        Get
            ' This can be Nothing after deserialization or ReadXmlSerializable if the incoming
            ' data had no "hBuffer" table.
            Return Me.dthBuffer
        End Get
    End Property
    
    <Global.System.ComponentModel.BrowsableAttribute(true),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property
    
    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            ' Shadowed only so the designer attribute can hide it; it returns the base collection
            ' unchanged.
            Return MyBase.Tables
        End Get
    End Property
    
    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        ' This runs the same table setup as the public constructor, but without wiring the
        ' SchemaChanged handler.
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As clsDshBuffer = CType(MyBase.Clone,clsDshBuffer)
        ' Without this call, the clone's field would not be bound to the clone's own copy of the
        ' table.
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        ' Returning false keeps designer serialization from writing out Tables or Relations.
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        ' Reset clears the existing tables first, because adding a second table named "hBuffer"
        ' would raise a duplicate-name error.
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet
            ' ReadXml on the scratch DataSet reads both schema and data from the reader.
            ds.ReadXml(reader)
            If (Not (ds.Tables("hBuffer")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbhBuffer.clsDthBuffer(ds.Tables("hBuffer")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            ' Under ExcludeSchema, the data is read into the current schema and then the field is
            ' re-bound.
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        ' The stream is rewound to 0 so XmlSchema.Read parses from the start of what was just
        ' written.
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Friend Overloads Sub InitVars()
        Me.InitVars(true)
    End Sub
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        ' The lookup gives Nothing if no table has this name; if the table exists but is not of
        ' the typed class, the cast throws InvalidCastException.
        Me.dthBuffer = CType(MyBase.Tables("hBuffer"),clsDbhBuffer.clsDthBuffer)
        If (initTable = true) Then
            If (Not (Me.dthBuffer) Is Nothing) Then
                Me.dthBuffer.InitVars
            End If
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Private Sub InitClass()
        Me.DataSetName = "hBuffer"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/hBuffer.xsd"
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        ' The typed table is created here and added under its own name, which InitVars later looks
        ' up.
        Me.dthBuffer = New clsDbhBuffer.clsDthBuffer
        MyBase.Tables.Add(Me.dthBuffer)
    End Sub
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Private Function ShouldSerializehBuffer() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals matter, since a removed table would leave the field pointing at a detached
        ' object; additions are ignored.
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        ' A throwaway instance supplies the namespace and the schema.
        Dim ds As clsDshBuffer = New clsDshBuffer
        Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType
        Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence
        Dim any As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        ' The returned type is a sequence holding one xs:any element restricted to this DataSet's
        ' namespace.
        type.Particle = sequence
        Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' When the set already holds schemas for the same target namespace, each one is serialized
        ' and compared byte for byte with this one.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream
            Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream
            Try 
                Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)
                    ' Lengths must match before bytes are compared. For two 900-byte schemas that
                    ' differ at byte 10, the loop stops with s1.Position at 11, not 900, so the
                    ' next candidate is tried.
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0
                        Do While ((s1.Position <> s1.Length)  _
                                    AndAlso (s1.ReadByte = s2.ReadByte))
                        Loop
                        If (s1.Position = s1.Length) Then
                            ' An exact match means the schema is already in the set, so the type
                            ' is returned without adding a duplicate.
                            Return type
                        End If
                    End If
                Loop
            Finally
                If (Not (s1) Is Nothing) Then
                    s1.Close
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close
                End If
            End Try
        End If
        ' This is reached when the namespace is absent or no identical schema was found.
        xs.Add(dsSchema)
        Return type
    End Function
    
    ''' <summary>
    ''' This is the handler signature for row change events raised with the typed table's event
    ''' arguments.
    ''' </summary>
    Public Delegate Sub hBufferRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbhBuffer.clsDthBufferRowChangeEventArgs)
    
End Class
