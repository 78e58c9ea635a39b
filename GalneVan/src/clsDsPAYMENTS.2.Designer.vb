Partial Public NotInheritable Class clsDbPAYMENTS

	Partial Public Class clsDtPAYMENTS
		Inherits System.Data.TypedTableBase(Of clsDrPAYMENTS)

		Public Overloads Sub AddPAYMENTSRow(ByVal row As clsDrPAYMENTS)

			Rows.Add(row)

		End Sub

		Public Overloads Function AddPAYMENTSRow(ByVal fldPaymentID As Long, ByVal fldPaymentDescription As String, ByVal fldPaymentActive As Boolean, ByVal fldPaymentProcess As String) As clsDrPAYMENTS

			Dim rowPAYMENTSRow As clsDrPAYMENTS = CType(NewRow, clsDrPAYMENTS)
			Dim columnValuesArray() As Object = New Object() {fldPaymentID, fldPaymentDescription, fldPaymentActive, fldPaymentProcess}
			rowPAYMENTSRow.ItemArray = columnValuesArray
			Rows.Add(rowPAYMENTSRow)

			Return rowPAYMENTSRow

		End Function

		Public Overrides Function Clone() As DataTable

			Dim cln As clsDtPAYMENTS = CType(MyBase.Clone, clsDtPAYMENTS)
			cln.InitVars()
			Return cln

		End Function

		Protected Overrides Function CreateInstance() As DataTable

			Return New clsDtPAYMENTS()

		End Function

		Friend Sub InitVars()

			m_dcfldPaymentID = MyBase.Columns(FieldNamefldPaymentID)
			m_dcfldPaymentDescription = MyBase.Columns(FieldNamefldPaymentDescription)
			m_dcfldPaymentActive = MyBase.Columns(FieldNamefldPaymentActive)
			m_dcfldPaymentProcess = MyBase.Columns(FieldNamefldPaymentProcess)

		End Sub

		Private Sub InitClass()

			m_dcfldPaymentID = New System.Data.DataColumn(FieldNamefldPaymentID, GetType(Long), Nothing, System.Data.MappingType.Element)
			m_dcfldPaymentID.AllowDBNull = False
			MyBase.Columns.Add(m_dcfldPaymentID)

			m_dcfldPaymentDescription = New System.Data.DataColumn(FieldNamefldPaymentDescription, GetType(String), Nothing, System.Data.MappingType.Element)
			m_dcfldPaymentDescription.AllowDBNull = False
			MyBase.Columns.Add(m_dcfldPaymentDescription)

			m_dcfldPaymentActive = New System.Data.DataColumn(FieldNamefldPaymentActive, GetType(Boolean), Nothing, System.Data.MappingType.Element)
			m_dcfldPaymentActive.AllowDBNull = False
			MyBase.Columns.Add(m_dcfldPaymentActive)

			m_dcfldPaymentProcess = New System.Data.DataColumn(FieldNamefldPaymentProcess, GetType(String), Nothing, System.Data.MappingType.Element)
			m_dcfldPaymentProcess.AllowDBNull = True
			MyBase.Columns.Add(m_dcfldPaymentProcess)

		End Sub

		Public Function NewPAYMENTSRow() As clsDrPAYMENTS

			Return CType(NewRow, clsDrPAYMENTS)

		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As System.Data.DataRow

			Return New clsDrPAYMENTS(builder)

		End Function

		Protected Overrides Function GetRowType() As System.Type

			Return GetType(clsDrPAYMENTS)

		End Function

		Protected Overrides Sub OnRowChanged(ByVal e As System.Data.DataRowChangeEventArgs)

			MyBase.OnRowChanged(e)
			If (Not (PAYMENTSRowChangedEvent) Is Nothing) Then

				RaiseEvent PAYMENTSRowChanged(Me, New clsDtPAYMENTSRowChangeEventArgs(CType(e.Row, clsDrPAYMENTS), e.Action))

			End If

		End Sub

		Protected Overrides Sub OnRowChanging(ByVal e As System.Data.DataRowChangeEventArgs)

			MyBase.OnRowChanging(e)
			If (Not (PAYMENTSRowChangingEvent) Is Nothing) Then

				RaiseEvent PAYMENTSRowChanging(Me, New clsDtPAYMENTSRowChangeEventArgs(CType(e.Row, clsDrPAYMENTS), e.Action))

			End If

		End Sub

		Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)

			MyBase.OnRowDeleted(e)
			If (Not (PAYMENTSRowDeletedEvent) Is Nothing) Then

				RaiseEvent PAYMENTSRowDeleted(Me, New clsDtPAYMENTSRowChangeEventArgs(CType(e.Row, clsDrPAYMENTS), e.Action))

			End If

		End Sub

		Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)

			MyBase.OnRowDeleting(e)
			If (Not (PAYMENTSRowDeletingEvent) Is Nothing) Then

				RaiseEvent PAYMENTSRowDeleting(Me, New clsDtPAYMENTSRowChangeEventArgs(CType(e.Row, clsDrPAYMENTS), e.Action))

			End If

		End Sub

		Public Sub RemovePAYMENTSRow(ByVal row As clsDrPAYMENTS)

			Rows.Remove(row)

		End Sub

		Public Delegate Sub PAYMENTSRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPAYMENTSRowChangeEventArgs)

	End Class

	Public Class clsDrPAYMENTS
		Inherits System.Data.DataRow

		Private m_dtPAYMENTS As clsDtPAYMENTS

		Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
			MyBase.New(rb)

			m_dtPAYMENTS = CType(Me.Table, clsDtPAYMENTS)

		End Sub

		Public Property fldPaymentID() As Long
			Get
				Return CLng(Me(m_dtPAYMENTS.fldPaymentIDColumn))
			End Get
			Set(ByVal value As Long)
				Me(m_dtPAYMENTS.fldPaymentIDColumn) = value
			End Set
		End Property

		Public Property fldPaymentDescription() As String
			Get
				Return CStr(Me(m_dtPAYMENTS.fldPaymentDescriptionColumn))
			End Get
			Set(ByVal value As String)
				Me(m_dtPAYMENTS.fldPaymentDescriptionColumn) = value
			End Set
		End Property

		Public Property fldPaymentActive() As Boolean
			Get
				Return CBool(Me(m_dtPAYMENTS.fldPaymentActiveColumn))
			End Get
			Set(ByVal value As Boolean)
				Me(m_dtPAYMENTS.fldPaymentActiveColumn) = value
			End Set
		End Property

		Public Property fldPaymentProcess() As String
			Get
				Try
					Return CStr(Me(m_dtPAYMENTS.fldPaymentProcessColumn))
				Catch e As InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'fldPaymentProcess' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As String)
				Me(m_dtPAYMENTS.fldPaymentProcessColumn) = value
			End Set
		End Property

		Public Function IsfldPaymentProcessNull() As Boolean

			Return Me.IsNull(m_dtPAYMENTS.fldPaymentProcessColumn)

		End Function

		Public Sub SetfldPaymentProcessNull()

			Me(m_dtPAYMENTS.fldPaymentProcessColumn) = System.Convert.DBNull

		End Sub

	End Class

	Public Class clsDtPAYMENTSRowChangeEventArgs
		Inherits System.EventArgs

		Private eventRow As clsDrPAYMENTS

		Private eventAction As System.Data.DataRowAction

		Public Sub New(ByVal row As clsDrPAYMENTS, ByVal action As System.Data.DataRowAction)
			MyBase.New()

			eventRow = row
			eventAction = action

		End Sub

		Public ReadOnly Property Row() As clsDrPAYMENTS
			Get
				Return eventRow
			End Get
		End Property

		Public ReadOnly Property Action() As System.Data.DataRowAction
			Get
				Return eventAction
			End Get
		End Property

	End Class

End Class

Public Class clsDsPAYMENTS
	Inherits System.Data.DataSet

	Private dtPAYMENTS As clsDbPAYMENTS.clsDtPAYMENTS

	Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

	<System.Diagnostics.DebuggerStepThrough()> _
	Public Sub New()
		MyBase.New()
		Me.BeginInit()
		Me.InitClass()
		Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
		AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
		AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
		Me.EndInit()

	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		MyBase.New(info, context, False)
		If (Me.IsBinarySerialized(info, context) = True) Then

			Me.InitVars(False)
			Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
			AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
			AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1

		Else

			Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
			If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then

				Dim ds As System.Data.DataSet = New System.Data.DataSet()
				ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
				If (Not (ds.Tables("PAYMENTS")) Is Nothing) Then

					MyBase.Tables.Add(New clsDbPAYMENTS.clsDtPAYMENTS(ds.Tables("PAYMENTS")))

				End If

				Me.DataSetName = ds.DataSetName
				Me.Prefix = ds.Prefix
				Me.Namespace = ds.Namespace
				Me.Locale = ds.Locale
				Me.CaseSensitive = ds.CaseSensitive
				Me.EnforceConstraints = ds.EnforceConstraints
				Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
				Me.InitVars()

			Else

				Me.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))

			End If
			Me.GetSerializationData(info, context)
			Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
			AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
			AddHandler Me.Relations.CollectionChanged, schemaChangedHandler

		End If

	End Sub

	<System.ComponentModel.Browsable(False), _
	System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
	Public ReadOnly Property PAYMENTS() As clsDbPAYMENTS.clsDtPAYMENTS
		Get
			Return Me.dtPAYMENTS
		End Get
	End Property

	<System.ComponentModel.BrowsableAttribute(True), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
	Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
		Get
			Return Me._schemaSerializationMode
		End Get
		Set(ByVal value As System.Data.SchemaSerializationMode)
			Me._schemaSerializationMode = value
		End Set
	End Property

	<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Shadows ReadOnly Property Tables() As System.Data.DataTableCollection
		Get
			Return MyBase.Tables
		End Get
	End Property

	<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
	Public Shadows ReadOnly Property Relations() As System.Data.DataRelationCollection
		Get
			Return MyBase.Relations
		End Get
	End Property

	<System.Diagnostics.DebuggerStepThrough()> _
	Protected Overrides Sub InitializeDerivedDataSet()
		Me.BeginInit()
		Me.InitClass()
		Me.EndInit()

	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
	Public Overrides Function Clone() As System.Data.DataSet
		Dim cln As clsDsPAYMENTS = CType(MyBase.Clone, clsDsPAYMENTS)
		cln.InitVars()
		cln.SchemaSerializationMode = Me.SchemaSerializationMode
		Return cln

	End Function

	<System.Diagnostics.DebuggerStepThrough()> _
	Protected Overrides Function ShouldSerializeTables() As Boolean
		Return False

	End Function

	<System.Diagnostics.DebuggerStepThrough()> _
	Protected Overrides Function ShouldSerializeRelations() As Boolean
		Return False

	End Function

	<System.Diagnostics.DebuggerStepThrough()> _
	Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
		If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then

			Me.Reset()
			Dim ds As System.Data.DataSet = New System.Data.DataSet()
			ds.ReadXml(reader)
			If (Not (ds.Tables("PAYMENTS")) Is Nothing) Then

				MyBase.Tables.Add(New clsDbPAYMENTS.clsDtPAYMENTS(ds.Tables("PAYMENTS")))

			End If

			Me.DataSetName = ds.DataSetName
			Me.Prefix = ds.Prefix
			Me.Namespace = ds.Namespace
			Me.Locale = ds.Locale
			Me.CaseSensitive = ds.CaseSensitive
			Me.EnforceConstraints = ds.EnforceConstraints
			Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
			Me.InitVars()

		Else

			Me.ReadXml(reader)
			Me.InitVars()

		End If

	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
	Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
		Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
		Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
		stream.Position = 0
		Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)

	End Function

	<System.Diagnostics.DebuggerStepThrough()> _
	Friend Overloads Sub InitVars()
		Me.InitVars(True)

	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
	Friend Overloads Sub InitVars(ByVal initTable As Boolean)
		Me.dtPAYMENTS = CType(Me.Tables("PAYMENTS"), clsDbPAYMENTS.clsDtPAYMENTS)
		If (initTable = True) Then

			If (Not (Me.dtPAYMENTS) Is Nothing) Then

				Me.dtPAYMENTS.InitVars()

			End If

		End If

	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitClass()
		Me.DataSetName = "PAYMENTS"
		Me.Prefix = ""
		Me.Namespace = "http://tempuri.org/PAYMENTS.xsd"
		Me.EnforceConstraints = True
		Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
		Me.dtPAYMENTS = New clsDbPAYMENTS.clsDtPAYMENTS()
		MyBase.Tables.Add(Me.dtPAYMENTS)

	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Function ShouldSerializePAYMENTS() As Boolean
		Return False

	End Function

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
		If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then

			Me.InitVars()

		End If

	End Sub

	<System.Diagnostics.DebuggerStepThrough()> _
	Public Overloads Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType

		Dim ds As clsDsPAYMENTS = New clsDsPAYMENTS()
		Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
		Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
		Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
		any.Namespace = ds.Namespace
		sequence.Items.Add(any)
		type.Particle = sequence
		Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
		If xs.Contains(dsSchema.TargetNamespace) Then
			Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
			Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
			Try
				Dim schema As System.Xml.Schema.XmlSchema = Nothing
				dsSchema.Write(s1)
				Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
				Do While schemas.MoveNext
					schema = CType(schemas.Current, System.Xml.Schema.XmlSchema)
					s2.SetLength(0)
					schema.Write(s2)
					If (s1.Length = s2.Length) Then
						s1.Position = 0
						s2.Position = 0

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
		xs.Add(dsSchema)
		Return type

	End Function

	Public Delegate Sub PAYMENTSRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPAYMENTS.clsDtPAYMENTSRowChangeEventArgs)

End Class
