' Typed DataSet holding one typed table named "hTag", with the field dthTag pointing at it. The
' normal constructor, the serialization constructor, Clone and ReadXmlSerializable each rebuild or
' reload the table and then call InitVars, which points dthTag at whatever table "hTag" now is.
' SchemaChanged reruns InitVars when a table or relation is removed, so the field never keeps a
' table that has left the set. GetTypedDataSetSchema publishes this set's schema into an
' XmlSchemaSet, adding it only when no byte-identical schema is already there.
Option Strict Off
Option Explicit On

Imports System

Friend Class clsDshTag
	Inherits DataSet
	''' <summary>
	''' Cached typed reference; every path that replaces the contents of Tables has to end with
	''' InitVars, or this field keeps pointing at an old table.
	''' </summary>
	Private dthTag As clsDbhTag.clsDthTag
	Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
	
	<System.Diagnostics.DebuggerStepThrough()> Public Sub New()
		MyBase.New()
		
		' InitClass runs inside the DataSet's BeginInit/EndInit bracket, and the handlers are
		' hooked only after the table is built.
		BeginInit()
		InitClass()
		Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf SchemaChanged
		AddHandler Tables.CollectionChanged, schemaChangedHandler
		AddHandler Relations.CollectionChanged, schemaChangedHandler
		EndInit()
	End Sub
	
	''' <summary>
	''' Passing False asks the base not to construct the schema, so this constructor rebuilds it
	''' itself from the serialized data.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		MyBase.New(info, context, False)
		
		' In binary form only the field is re-pointed, without calling the table's InitVars, and
		' the method returns before the XML schema steps.
		If (IsBinarySerialized(info, context) = True) Then
			InitVars(False)
			
			Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf SchemaChanged
			AddHandler Tables.CollectionChanged, schemaChangedHandler1
			AddHandler Relations.CollectionChanged, schemaChangedHandler1
			Exit Sub
		End If
		Dim strSchema As String = info.GetValue("XmlSchema", GetType(String))
		' With an included schema, the schema is read into a scratch DataSet, its "hTag" table is
		' wrapped in the typed class, the DataSet-level settings are copied, and Merge with
		' MissingSchemaAction.Add brings in any other tables; otherwise the schema is read
		' straight into this set.
		If (DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
			Dim ds As DataSet = New DataSet
			ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
			If (Not (ds.Tables("hTag")) Is Nothing) Then
				Tables.Add(New clsDbhTag.clsDthTag(ds.Tables("hTag")))
			End If
			DataSetName = ds.DataSetName
			Prefix = ds.Prefix
			Me.Namespace = ds.Namespace
			Locale = ds.Locale
			CaseSensitive = ds.CaseSensitive
			EnforceConstraints = ds.EnforceConstraints
			Merge(ds, False, System.Data.MissingSchemaAction.Add)
			InitVars()
		Else
			ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
		End If
		' Row data is loaded only after the schema and the typed table exist, so the rows land in
		' the typed table.
		GetSerializationData(info, context)
		Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf SchemaChanged
		AddHandler Tables.CollectionChanged, schemaChangedHandler
		AddHandler Relations.CollectionChanged, schemaChangedHandler
	End Sub
	
	<System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> Public ReadOnly Property hTag() As clsDbhTag.clsDthTag
		Get
			Return Me.dthTag
		End Get
	End Property
	
	<System.ComponentModel.BrowsableAttribute(True), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
		Get
			Return Me._schemaSerializationMode
		End Get
		Set(ByVal value As System.Data.SchemaSerializationMode)
			Me._schemaSerializationMode = value
		End Set
	End Property
	<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Shadows ReadOnly Property Tables() As DataTableCollection
		Get
			Return MyBase.Tables
		End Get
	End Property
	
	<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Shadows ReadOnly Property Relations() As DataRelationCollection
		Get
			Return MyBase.Relations
		End Get
	End Property
	
	<System.Diagnostics.DebuggerStepThrough()> Protected Overrides Sub InitializeDerivedDataSet()
		BeginInit()
		InitClass()
		EndInit()
	End Sub
	
	''' <summary>
	''' MyBase.Clone copies the schema into a new instance; InitVars points its field at the new
	''' table, and the mode is copied by hand because it lives in a private field.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> Public Overrides Function Clone() As DataSet
		Dim cln As clsDshTag = CType(MyBase.Clone, clsDshTag)
		cln.InitVars()
		cln.SchemaSerializationMode = Me.SchemaSerializationMode
		Return cln
	End Function
	
	<System.Diagnostics.DebuggerStepThrough()> Protected Overrides Function ShouldSerializeTables() As Boolean
		Return False
	End Function
	
	<System.Diagnostics.DebuggerStepThrough()> Protected Overrides Function ShouldSerializeRelations() As Boolean
		Return False
	End Function
	
	''' <summary>
	''' With an included schema, Reset first clears this set so the reloaded tables don't collide
	''' with existing ones; the rest mirrors the serialization constructor, reading data and schema
	''' together through ReadXml.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
		If (DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema) Then
			Me.Reset()
			Dim ds As DataSet = New DataSet
			ds.ReadXml(reader)
			If (Not (ds.Tables("hTag")) Is Nothing) Then
				Tables.Add(New clsDbhTag.clsDthTag(ds.Tables("hTag")))
			End If
			DataSetName = ds.DataSetName
			Prefix = ds.Prefix
			Me.Namespace = ds.Namespace
			Locale = ds.Locale
			CaseSensitive = ds.CaseSensitive
			EnforceConstraints = ds.EnforceConstraints
			Merge(ds, False, System.Data.MissingSchemaAction.Add)
			InitVars()
		Else
			ReadXml(reader)
			InitVars()
		End If
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()> Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
		Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream
		WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
		' The stream is rewound after writing, otherwise XmlSchema.Read would start at the end and
		' read nothing.
		stream.Position = 0
		Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
	End Function
	
	<System.Diagnostics.DebuggerStepThrough()> Friend Overloads Sub InitVars()
		InitVars(True)
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()> Friend Overloads Sub InitVars(ByVal initTable As Boolean)
		' If no table is named "hTag" the field becomes Nothing; if one exists but is not the
		' typed class, CType throws InvalidCastException.
		Me.dthTag = CType(Me.Tables("hTag"), clsDbhTag.clsDthTag)
		If (initTable = True) Then
			If (Not (Me.dthTag) Is Nothing) Then
				Me.dthTag.InitVars()
			End If
		End If
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitClass()
		DataSetName = "hTag"
		Prefix = ""
		Me.Namespace = "http://tempuri.org/hTag.xsd"
		EnforceConstraints = True
		SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
		Me.dthTag = New clsDbhTag.clsDthTag
		Tables.Add(Me.dthTag)
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()> Private Function ShouldSerializehTag() As Boolean
		Return False
	End Function
	
	''' <summary>
	''' Only Remove triggers a refresh; additions and refreshes of the collections leave the field
	''' as it is.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
		If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
			InitVars()
		End If
	End Sub
	
	''' <summary>
	''' Builds a complex type that accepts any element in this set's namespace, and makes sure the
	''' set's schema is registered in xs.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
		Dim ds As clsDshTag = New clsDshTag
		Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType
		Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence
		Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny
		any.Namespace = ds.Namespace
		sequence.Items.Add(any)
		type.Particle = sequence
		Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
		If xs.Contains(dsSchema.TargetNamespace) Then
			Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream
			Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream
			Try
				Dim schema As System.Xml.Schema.XmlSchema = Nothing
				dsSchema.Write(s1)
				Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
				Do While schemas.MoveNext
					schema = CType(schemas.Current, System.Xml.Schema.XmlSchema)
					s2.SetLength(0)
					schema.Write(s2)
					' Schemas of different length cannot match, so only same-length ones are
					' compared byte by byte. Example: both write 500 bytes and all 500 agree, so
					' the type is returned and nothing is added.
					If (s1.Length = s2.Length) Then
						s1.Position = 0
						s2.Position = 0
						
						' Stops at the first differing byte or at the end; only reaching the end
						' means the two schemas are identical.
						Do While ((s1.Position <> s1.Length) _
									AndAlso (s1.ReadByte = s2.ReadByte))
							
							
						Loop
						If (s1.Position = s1.Length) Then
							Return type
						End If
					End If
					
				Loop
			Finally
				If (Not (s1) Is Nothing) Then
					s1.Close()
				End If
				If (Not (s2) Is Nothing) Then
					s2.Close()
				End If
			End Try
		End If
		' Reached when the namespace is new or no stored schema matched byte for byte.
		xs.Add(dsSchema)
		Return type
	End Function
	
	''' <summary>
	''' Handler signature whose argument carries the changed row and its DataRowAction.
	''' </summary>
	Public Delegate Sub hTagRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbhTag.clsDthTagRowChangeEventArgs)
End Class
