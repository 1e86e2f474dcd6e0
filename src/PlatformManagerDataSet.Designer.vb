Option Strict Off
Option Explicit On

'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0"),  _
 Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema"),  _
 Global.System.Xml.Serialization.XmlRootAttribute("PlatformManagerDataSet"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet"),  _
 Global.System.ComponentModel.ToolboxItem(true)>  _
Public Class PlatformManagerDataSet
	Inherits Global.System.Data.DataSet

	Private tableDriverRestrictions As DriverRestrictionsDataTable

	Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Public Sub New()
		MyBase.New
		Me.BeginInit
		Me.InitClass
		Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
		AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
		AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
		Me.EndInit
	End Sub

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
		MyBase.New(info, context, false)
		If (Me.IsBinarySerialized(info, context) = true) Then
			Me.InitVars(false)
			Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
			AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
			AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
			Return
		End If
		Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
		If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
			Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
			ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
			If (Not (ds.Tables("DriverRestrictions")) Is Nothing) Then
				MyBase.Tables.Add(New DriverRestrictionsDataTable(ds.Tables("DriverRestrictions")))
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
			Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
		End If
		Me.GetSerializationData(info, context)
		Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
		AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
		AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
	End Sub

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
	 Global.System.ComponentModel.Browsable(false),  _
	 Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
	Public ReadOnly Property DriverRestrictions() As DriverRestrictionsDataTable
		Get
			Return Me.tableDriverRestrictions
		End Get
	End Property

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
	 Global.System.ComponentModel.BrowsableAttribute(true),  _
	 Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
	Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
		Get
			Return Me._schemaSerializationMode
		End Get
		Set(ByVal value As Global.System.Data.SchemaSerializationMode)
			Me._schemaSerializationMode = value
		End Set
	End Property

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
	 Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
	Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
		Get
			Return MyBase.Tables
		End Get
	End Property

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
	 Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
	Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
		Get
			Return MyBase.Relations
		End Get
	End Property

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Protected Overrides Sub InitializeDerivedDataSet()
		Me.BeginInit
		Me.InitClass
		Me.EndInit
	End Sub

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Public Overrides Function Clone() As Global.System.Data.DataSet
		Dim cln As PlatformManagerDataSet = CType(MyBase.Clone,PlatformManagerDataSet)
		cln.InitVars
		cln.SchemaSerializationMode = Me.SchemaSerializationMode
		Return cln
	End Function

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Protected Overrides Function ShouldSerializeTables() As Boolean
		Return false
	End Function

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Protected Overrides Function ShouldSerializeRelations() As Boolean
		Return false
	End Function

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
		If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
			Me.Reset
			Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
			ds.ReadXml(reader)
			If (Not (ds.Tables("DriverRestrictions")) Is Nothing) Then
				MyBase.Tables.Add(New DriverRestrictionsDataTable(ds.Tables("DriverRestrictions")))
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
			Me.ReadXml(reader)
			Me.InitVars
		End If
	End Sub

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
		Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
		Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
		stream.Position = 0
		Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
	End Function

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Friend Overloads Sub InitVars()
		Me.InitVars(true)
	End Sub

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Friend Overloads Sub InitVars(ByVal initTable As Boolean)
		Me.tableDriverRestrictions = CType(MyBase.Tables("DriverRestrictions"),DriverRestrictionsDataTable)
		If (initTable = true) Then
			If (Not (Me.tableDriverRestrictions) Is Nothing) Then
				Me.tableDriverRestrictions.InitVars
			End If
		End If
	End Sub

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Private Sub InitClass()
		Me.DataSetName = "PlatformManagerDataSet"
		Me.Prefix = ""
		Me.Namespace = "http://tempuri.org/PlatformManagerDataSet.xsd"
		Me.EnforceConstraints = true
		Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
		Me.tableDriverRestrictions = New DriverRestrictionsDataTable()
		MyBase.Tables.Add(Me.tableDriverRestrictions)
	End Sub

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Private Function ShouldSerializeDriverRestrictions() As Boolean
		Return false
	End Function

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
		If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
			Me.InitVars
		End If
	End Sub

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
		Dim ds As PlatformManagerDataSet = New PlatformManagerDataSet()
		Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
		Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
		Dim any As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
		any.Namespace = ds.Namespace
		sequence.Items.Add(any)
		type.Particle = sequence
		Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
		If xs.Contains(dsSchema.TargetNamespace) Then
			Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
			Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
			Try
				Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
				dsSchema.Write(s1)
				Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
				Do While schemas.MoveNext
					schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
					s2.SetLength(0)
					schema.Write(s2)
					If (s1.Length = s2.Length) Then
						s1.Position = 0
						s2.Position = 0

						Do While ((s1.Position <> s1.Length)  _
									AndAlso (s1.ReadByte = s2.ReadByte))


						Loop
						If (s1.Position = s1.Length) Then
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
		xs.Add(dsSchema)
		Return type
	End Function

	Public Delegate Sub DriverRestrictionsRowChangeEventHandler(ByVal sender As Object, ByVal e As DriverRestrictionsRowChangeEvent)

	<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0"),  _
	 Global.System.Serializable(),  _
	 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
	Public Class DriverRestrictionsDataTable
		Inherits Global.System.Data.DataTable
		Implements Global.System.Collections.IEnumerable

		Private columnSourceType As Global.System.Data.DataColumn

		Private columnSourceName As Global.System.Data.DataColumn

		Private columnDriverType As Global.System.Data.DataColumn

		Private columnDriverName As Global.System.Data.DataColumn

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Sub New()
			MyBase.New
			Me.TableName = "DriverRestrictions"
			Me.BeginInit
			Me.InitClass
			Me.EndInit
		End Sub

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Friend Sub New(ByVal table As Global.System.Data.DataTable)
			MyBase.New
			Me.TableName = table.TableName
			If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
				Me.CaseSensitive = table.CaseSensitive
			End If
			If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
				Me.Locale = table.Locale
			End If
			If (table.Namespace <> table.DataSet.Namespace) Then
				Me.Namespace = table.Namespace
			End If
			Me.Prefix = table.Prefix
			Me.MinimumCapacity = table.MinimumCapacity
		End Sub

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			Me.InitVars
		End Sub

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public ReadOnly Property SourceTypeColumn() As Global.System.Data.DataColumn
			Get
				Return Me.columnSourceType
			End Get
		End Property

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public ReadOnly Property SourceNameColumn() As Global.System.Data.DataColumn
			Get
				Return Me.columnSourceName
			End Get
		End Property

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public ReadOnly Property DriverTypeColumn() As Global.System.Data.DataColumn
			Get
				Return Me.columnDriverType
			End Get
		End Property

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public ReadOnly Property DriverNameColumn() As Global.System.Data.DataColumn
			Get
				Return Me.columnDriverName
			End Get
		End Property

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.ComponentModel.Browsable(false)>  _
		Public ReadOnly Property Count() As Integer
			Get
				Return Me.Rows.Count
			End Get
		End Property

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Default ReadOnly Property Item(ByVal index As Integer) As DriverRestrictionsRow
			Get
				Return CType(Me.Rows(index),DriverRestrictionsRow)
			End Get
		End Property

		Public Event DriverRestrictionsRowChanging As DriverRestrictionsRowChangeEventHandler

		Public Event DriverRestrictionsRowChanged As DriverRestrictionsRowChangeEventHandler

		Public Event DriverRestrictionsRowDeleting As DriverRestrictionsRowChangeEventHandler

		Public Event DriverRestrictionsRowDeleted As DriverRestrictionsRowChangeEventHandler

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Overloads Sub AddDriverRestrictionsRow(ByVal row As DriverRestrictionsRow)
			Me.Rows.Add(row)
		End Sub

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Overloads Function AddDriverRestrictionsRow(ByVal SourceType As String, ByVal SourceName As String, ByVal DriverType As String, ByVal DriverName As String) As DriverRestrictionsRow
			Dim rowDriverRestrictionsRow As DriverRestrictionsRow = CType(Me.NewRow,DriverRestrictionsRow)
			Dim columnValuesArray() As Object = New Object() {SourceType, SourceName, DriverType, DriverName}
			rowDriverRestrictionsRow.ItemArray = columnValuesArray
			Me.Rows.Add(rowDriverRestrictionsRow)
			Return rowDriverRestrictionsRow
		End Function

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Overridable Function GetEnumerator() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
			Return Me.Rows.GetEnumerator
		End Function

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Overrides Function Clone() As Global.System.Data.DataTable
			Dim cln As DriverRestrictionsDataTable = CType(MyBase.Clone,DriverRestrictionsDataTable)
			cln.InitVars
			Return cln
		End Function

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
			Return New DriverRestrictionsDataTable()
		End Function

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Friend Sub InitVars()
			Me.columnSourceType = MyBase.Columns("SourceType")
			Me.columnSourceName = MyBase.Columns("SourceName")
			Me.columnDriverType = MyBase.Columns("DriverType")
			Me.columnDriverName = MyBase.Columns("DriverName")
		End Sub

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Private Sub InitClass()
			Me.columnSourceType = New Global.System.Data.DataColumn("SourceType", GetType(String), Nothing, Global.System.Data.MappingType.Element)
			MyBase.Columns.Add(Me.columnSourceType)
			Me.columnSourceName = New Global.System.Data.DataColumn("SourceName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
			MyBase.Columns.Add(Me.columnSourceName)
			Me.columnDriverType = New Global.System.Data.DataColumn("DriverType", GetType(String), Nothing, Global.System.Data.MappingType.Element)
			MyBase.Columns.Add(Me.columnDriverType)
			Me.columnDriverName = New Global.System.Data.DataColumn("DriverName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
			MyBase.Columns.Add(Me.columnDriverName)
			Me.columnSourceType.Caption = "Source Type"
			Me.columnSourceType.DefaultValue = ""
			Me.columnSourceName.Caption = "Source Name"
			Me.columnDriverType.Caption = "Driver Type"
			Me.columnDriverName.Caption = "Driver Name"
		End Sub

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Function NewDriverRestrictionsRow() As DriverRestrictionsRow
			Return CType(Me.NewRow,DriverRestrictionsRow)
		End Function

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
			Return New DriverRestrictionsRow(builder)
		End Function

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Protected Overrides Function GetRowType() As Global.System.Type
			Return GetType(DriverRestrictionsRow)
		End Function

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
			MyBase.OnRowChanged(e)
			If (Not (Me.DriverRestrictionsRowChangedEvent) Is Nothing) Then
				RaiseEvent DriverRestrictionsRowChanged(Me, New DriverRestrictionsRowChangeEvent(CType(e.Row,DriverRestrictionsRow), e.Action))
			End If
		End Sub

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
			MyBase.OnRowChanging(e)
			If (Not (Me.DriverRestrictionsRowChangingEvent) Is Nothing) Then
				RaiseEvent DriverRestrictionsRowChanging(Me, New DriverRestrictionsRowChangeEvent(CType(e.Row,DriverRestrictionsRow), e.Action))
			End If
		End Sub

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
			MyBase.OnRowDeleted(e)
			If (Not (Me.DriverRestrictionsRowDeletedEvent) Is Nothing) Then
				RaiseEvent DriverRestrictionsRowDeleted(Me, New DriverRestrictionsRowChangeEvent(CType(e.Row,DriverRestrictionsRow), e.Action))
			End If
		End Sub

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
			MyBase.OnRowDeleting(e)
			If (Not (Me.DriverRestrictionsRowDeletingEvent) Is Nothing) Then
				RaiseEvent DriverRestrictionsRowDeleting(Me, New DriverRestrictionsRowChangeEvent(CType(e.Row,DriverRestrictionsRow), e.Action))
			End If
		End Sub

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Sub RemoveDriverRestrictionsRow(ByVal row As DriverRestrictionsRow)
			Me.Rows.Remove(row)
		End Sub

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
			Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
			Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
			Dim ds As PlatformManagerDataSet = New PlatformManagerDataSet()
			Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
			any1.Namespace = "http://www.w3.org/2001/XMLSchema"
			any1.MinOccurs = New Decimal(0)
			any1.MaxOccurs = Decimal.MaxValue
			any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
			sequence.Items.Add(any1)
			Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
			any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
			any2.MinOccurs = New Decimal(1)
			any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
			sequence.Items.Add(any2)
			Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
			attribute1.Name = "namespace"
			attribute1.FixedValue = ds.Namespace
			type.Attributes.Add(attribute1)
			Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
			attribute2.Name = "tableTypeName"
			attribute2.FixedValue = "DriverRestrictionsDataTable"
			type.Attributes.Add(attribute2)
			type.Particle = sequence
			Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
			If xs.Contains(dsSchema.TargetNamespace) Then
				Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
				Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
				Try
					Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
					dsSchema.Write(s1)
					Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
					Do While schemas.MoveNext
						schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
						s2.SetLength(0)
						schema.Write(s2)
						If (s1.Length = s2.Length) Then
							s1.Position = 0
							s2.Position = 0

							Do While ((s1.Position <> s1.Length)  _
										AndAlso (s1.ReadByte = s2.ReadByte))


							Loop
							If (s1.Position = s1.Length) Then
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
			xs.Add(dsSchema)
			Return type
		End Function
	End Class

	<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
	Public Class DriverRestrictionsRow
		Inherits Global.System.Data.DataRow

		Private tableDriverRestrictions As DriverRestrictionsDataTable

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
			MyBase.New(rb)
			Me.tableDriverRestrictions = CType(Me.Table,DriverRestrictionsDataTable)
		End Sub

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Property SourceType() As String
			Get
				If Me.IsSourceTypeNull Then
					Return String.Empty
				Else
					Return CType(Me(Me.tableDriverRestrictions.SourceTypeColumn),String)
				End If
			End Get
			Set(ByVal value As String)
				Me(Me.tableDriverRestrictions.SourceTypeColumn) = value
			End Set
		End Property

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Property SourceName() As String
			Get
				If Me.IsSourceNameNull Then
					Return String.Empty
				Else
					Return CType(Me(Me.tableDriverRestrictions.SourceNameColumn),String)
				End If
			End Get
			Set(ByVal value As String)
				Me(Me.tableDriverRestrictions.SourceNameColumn) = value
			End Set
		End Property

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Property DriverType() As String
			Get
				If Me.IsDriverTypeNull Then
					Return String.Empty
				Else
					Return CType(Me(Me.tableDriverRestrictions.DriverTypeColumn),String)
				End If
			End Get
			Set(ByVal value As String)
				Me(Me.tableDriverRestrictions.DriverTypeColumn) = value
			End Set
		End Property

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Property DriverName() As String
			Get
				If Me.IsDriverNameNull Then
					Return String.Empty
				Else
					Return CType(Me(Me.tableDriverRestrictions.DriverNameColumn),String)
				End If
			End Get
			Set(ByVal value As String)
				Me(Me.tableDriverRestrictions.DriverNameColumn) = value
			End Set
		End Property

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Function IsSourceTypeNull() As Boolean
			Return Me.IsNull(Me.tableDriverRestrictions.SourceTypeColumn)
		End Function

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Sub SetSourceTypeNull()
			Me(Me.tableDriverRestrictions.SourceTypeColumn) = Global.System.Convert.DBNull
		End Sub

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Function IsSourceNameNull() As Boolean
			Return Me.IsNull(Me.tableDriverRestrictions.SourceNameColumn)
		End Function

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Sub SetSourceNameNull()
			Me(Me.tableDriverRestrictions.SourceNameColumn) = Global.System.Convert.DBNull
		End Sub

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Function IsDriverTypeNull() As Boolean
			Return Me.IsNull(Me.tableDriverRestrictions.DriverTypeColumn)
		End Function

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Sub SetDriverTypeNull()
			Me(Me.tableDriverRestrictions.DriverTypeColumn) = Global.System.Convert.DBNull
		End Sub

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Function IsDriverNameNull() As Boolean
			Return Me.IsNull(Me.tableDriverRestrictions.DriverNameColumn)
		End Function

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Sub SetDriverNameNull()
			Me(Me.tableDriverRestrictions.DriverNameColumn) = Global.System.Convert.DBNull
		End Sub
	End Class

	<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
	Public Class DriverRestrictionsRowChangeEvent
		Inherits Global.System.EventArgs

		Private eventRow As DriverRestrictionsRow

		Private eventAction As Global.System.Data.DataRowAction

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public Sub New(ByVal row As DriverRestrictionsRow, ByVal action As Global.System.Data.DataRowAction)
			MyBase.New
			Me.eventRow = row
			Me.eventAction = action
		End Sub

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public ReadOnly Property Row() As DriverRestrictionsRow
			Get
				Return Me.eventRow
			End Get
		End Property

		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
		Public ReadOnly Property Action() As Global.System.Data.DataRowAction
			Get
				Return Me.eventAction
			End Get
		End Property
	End Class
End Class
