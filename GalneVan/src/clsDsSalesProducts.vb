' Defines a typed ADO.NET DataSet holding one SalesProducts table, together with the strongly
' typed row class and row-change event arguments nested in clsDbSalesProducts. Each row property
' reads or writes one column through the column objects of the typed table clsDtSalesProducts, and
' each has an Is...Null/Set...Null pair because the getters throw when the column holds DBNull.
' The DataSet keeps its dtSalesProducts field bound to the table named "SalesProducts", and
' InitVars rebinds it after construction, cloning, XML reading, deserialization and table or
' relation removal. Serialization paths rebuild the typed table from a schema carried with the
' data before the rows are loaded.
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Schema


Partial Public NotInheritable Class clsDbSalesProducts


	Partial Public Class clsDrSalesProducts
		Inherits System.Data.DataRow
		
		''' <summary>
		''' Owning typed table; every accessor below indexes the row through this table's column
		''' objects rather than by column name.
		''' </summary>
		Private m_dtSalesProducts As clsDtSalesProducts
		
		Public Property ScannedBarcode() As String
			Get
				' Casting DBNull.Value to String raises InvalidCastException, so a null barcode
				' surfaces as the StrongTypingException below; callers should test
				' IsScannedBarcodeNull first.
				Try 
					Return CType(Me(Me.m_dtSalesProducts.ScannedBarcodeColumn),String)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'ScannedBarcode' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtSalesProducts.ScannedBarcodeColumn) = value
			End Set
		End Property
		
		Public Function IsScannedBarcodeNull() As Boolean
			' Lets callers avoid the throwing getter: for a row whose barcode was never set or was
			' cleared with SetScannedBarcodeNull, this returns True and ScannedBarcode would
			' throw.
			Return Me.IsNull(Me.m_dtSalesProducts.ScannedBarcodeColumn)
		End Function
		
		Public Sub SetScannedBarcodeNull()
			' Stores DBNull rather than an empty string, so afterwards IsScannedBarcodeNull
			' reports True.
			Me(Me.m_dtSalesProducts.ScannedBarcodeColumn) = System.Convert.DBNull
		End Sub
		
		Public Property IsWeightCalculated() As Boolean
			Get
				Try 
					' A Boolean column holding DBNull cannot be unboxed, so the catch turns that
					' case into a StrongTypingException instead of returning False.
					Return CType(Me(Me.m_dtSalesProducts.IsWeightCalculatedColumn),Boolean)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'IsWeightCalculated' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtSalesProducts.IsWeightCalculatedColumn) = value
			End Set
		End Property
		
		Public Function IsIsWeightCalculatedNull() As Boolean
			Return Me.IsNull(Me.m_dtSalesProducts.IsWeightCalculatedColumn)
		End Function
		
		Public Sub SetIsWeightCalculatedNull()
			Me(Me.m_dtSalesProducts.IsWeightCalculatedColumn) = System.Convert.DBNull
		End Sub
		
		''' <summary>
		''' Integer link to another sale-product row; a row with no parent must be left as DBNull
		''' and checked with IsParentSaleProductIDNull, since Integer has no null value to return.
		''' </summary>
		Public Property ParentSaleProductID() As Integer
			Get
				Try 
					Return CType(Me(Me.m_dtSalesProducts.ParentSaleProductIDColumn),Integer)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'ParentSaleProductID' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtSalesProducts.ParentSaleProductIDColumn) = value
			End Set
		End Property
		
		Public Function IsParentSaleProductIDNull() As Boolean
			Return Me.IsNull(Me.m_dtSalesProducts.ParentSaleProductIDColumn)
		End Function
		
		Public Sub SetParentSaleProductIDNull()
			Me(Me.m_dtSalesProducts.ParentSaleProductIDColumn) = System.Convert.DBNull
		End Sub
		
		Public Property PosKitItemID() As System.Guid
			Get
				Try 
					' Guid is a value type, so a DBNull cell fails this cast and is reported
					' through the exception below rather than as Guid.Empty.
					Return CType(Me(Me.m_dtSalesProducts.PosKitItemIDColumn),System.Guid)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'PosKitItemID' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtSalesProducts.PosKitItemIDColumn) = value
			End Set
		End Property
		
		Public Function IsPosKitItemIDNull() As Boolean
			Return Me.IsNull(Me.m_dtSalesProducts.PosKitItemIDColumn)
		End Function
		
		Public Sub SetPosKitItemIDNull()
			Me(Me.m_dtSalesProducts.PosKitItemIDColumn) = System.Convert.DBNull
		End Sub
		
		Public Property PosKitID() As System.Guid
			Get
				Try 
					' Same null rule as PosKitItemID: use IsPosKitIDNull before reading.
					Return CType(Me(Me.m_dtSalesProducts.PosKitIDColumn),System.Guid)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'PosKitID' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtSalesProducts.PosKitIDColumn) = value
			End Set
		End Property
		
		Public Function IsPosKitIDNull() As Boolean
			Return Me.IsNull(Me.m_dtSalesProducts.PosKitIDColumn)
		End Function
		
		Public Sub SetPosKitIDNull()
			Me(Me.m_dtSalesProducts.PosKitIDColumn) = System.Convert.DBNull
		End Sub
		
		Public Property Notes() As String
			Get
				Try 
					' Empty notes and null notes differ here: an empty string reads back normally,
					' DBNull makes this getter throw.
					Return CType(Me(Me.m_dtSalesProducts.NotesColumn),String)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'Notes' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtSalesProducts.NotesColumn) = value
			End Set
		End Property
		
		Public Function IsNotesNull() As Boolean
			Return Me.IsNull(Me.m_dtSalesProducts.NotesColumn)
		End Function
		
		Public Sub SetNotesNull()
			Me(Me.m_dtSalesProducts.NotesColumn) = System.Convert.DBNull
		End Sub
		
		Public Property IsSpecial() As Boolean
			Get
				Try 
					Return CType(Me(Me.m_dtSalesProducts.IsSpecialColumn),Boolean)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'IsSpecial' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtSalesProducts.IsSpecialColumn) = value
			End Set
		End Property
		
		Public Function IsIsSpecialNull() As Boolean
			Return Me.IsNull(Me.m_dtSalesProducts.IsSpecialColumn)
		End Function
		
		Public Sub SetIsSpecialNull()
			Me(Me.m_dtSalesProducts.IsSpecialColumn) = System.Convert.DBNull
		End Sub
		
		Public Property PriceBreakPricePerUnitIncTax() As Decimal
			Get
				Try 
					' Decimal keeps exact money values; a null price-break price throws here, so
					' check IsPriceBreakPricePerUnitIncTaxNull when IsPriceBreak may be False or
					' unset.
					Return CType(Me(Me.m_dtSalesProducts.PriceBreakPricePerUnitIncTaxColumn),Decimal)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'PriceBreakPricePerUnitIncTax' in table 'dtDataTable' is" & _ 
							" DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtSalesProducts.PriceBreakPricePerUnitIncTaxColumn) = value
			End Set
		End Property
		
		Public Function IsPriceBreakPricePerUnitIncTaxNull() As Boolean
			Return Me.IsNull(Me.m_dtSalesProducts.PriceBreakPricePerUnitIncTaxColumn)
		End Function
		
		Public Sub SetPriceBreakPricePerUnitIncTaxNull()
			Me(Me.m_dtSalesProducts.PriceBreakPricePerUnitIncTaxColumn) = System.Convert.DBNull
		End Sub
		
		Public Property PriceBreakTaxPerItem() As Decimal
			Get
				Try 
					' Read like the other Decimal column; DBNull raises StrongTypingException.
					Return CType(Me(Me.m_dtSalesProducts.PriceBreakTaxPerItemColumn),Decimal)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'PriceBreakTaxPerItem' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtSalesProducts.PriceBreakTaxPerItemColumn) = value
			End Set
		End Property
		
		Public Function IsPriceBreakTaxPerItemNull() As Boolean
			Return Me.IsNull(Me.m_dtSalesProducts.PriceBreakTaxPerItemColumn)
		End Function
		
		Public Sub SetPriceBreakTaxPerItemNull()
			Me(Me.m_dtSalesProducts.PriceBreakTaxPerItemColumn) = System.Convert.DBNull
		End Sub
		
		Public Property Taxable() As Boolean
			Get
				Try 
					' Boolean read; unset Taxable throws rather than defaulting to False.
					Return CType(Me(Me.m_dtSalesProducts.TaxableColumn),Boolean)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'Taxable' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtSalesProducts.TaxableColumn) = value
			End Set
		End Property
		
		Public Function IsTaxableNull() As Boolean
			Return Me.IsNull(Me.m_dtSalesProducts.TaxableColumn)
		End Function
		
		Public Sub SetTaxableNull()
			Me(Me.m_dtSalesProducts.TaxableColumn) = System.Convert.DBNull
		End Sub
		
		Public Property ProductPLU() As String
			Get
				Try 
					' String read; DBNull throws, while an empty string is returned as is.
					Return CType(Me(Me.m_dtSalesProducts.ProductPLUColumn),String)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'ProductPLU' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtSalesProducts.ProductPLUColumn) = value
			End Set
		End Property
		
		Public Function IsProductPLUNull() As Boolean
			Return Me.IsNull(Me.m_dtSalesProducts.ProductPLUColumn)
		End Function
		
		Public Sub SetProductPLUNull()
			Me(Me.m_dtSalesProducts.ProductPLUColumn) = System.Convert.DBNull
		End Sub
		
		Public Property Printed() As Boolean
			Get
				Try 
					' Boolean read; DBNull throws.
					Return CType(Me(Me.m_dtSalesProducts.PrintedColumn),Boolean)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'Printed' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtSalesProducts.PrintedColumn) = value
			End Set
		End Property
		
		Public Function IsPrintedNull() As Boolean
			Return Me.IsNull(Me.m_dtSalesProducts.PrintedColumn)
		End Function
		
		Public Sub SetPrintedNull()
			Me(Me.m_dtSalesProducts.PrintedColumn) = System.Convert.DBNull
		End Sub
		
		Public Property GiftCardCode() As String
			Get
				Try 
					' String read; DBNull throws, so test IsGiftCardCodeNull for rows that are not
					' gift cards.
					Return CType(Me(Me.m_dtSalesProducts.GiftCardCodeColumn),String)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'GiftCardCode' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtSalesProducts.GiftCardCodeColumn) = value
			End Set
		End Property
		
		Public Function IsGiftCardCodeNull() As Boolean
			Return Me.IsNull(Me.m_dtSalesProducts.GiftCardCodeColumn)
		End Function
		
		Public Sub SetGiftCardCodeNull()
			Me(Me.m_dtSalesProducts.GiftCardCodeColumn) = System.Convert.DBNull
		End Sub
		
		Public Property IsPriceBreak() As Boolean
			Get
				Try 
					' Boolean read; DBNull throws.
					Return CType(Me(Me.m_dtSalesProducts.IsPriceBreakColumn),Boolean)
				Catch e As System.InvalidCastException
					Throw New System.Data.StrongTypingException("The value for column 'IsPriceBreak' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set
				Me(Me.m_dtSalesProducts.IsPriceBreakColumn) = value
			End Set
		End Property
		
		Public Function IsIsPriceBreakNull() As Boolean
			Return Me.IsNull(Me.m_dtSalesProducts.IsPriceBreakColumn)
		End Function
		
		Public Sub SetIsPriceBreakNull()
			Me(Me.m_dtSalesProducts.IsPriceBreakColumn) = System.Convert.DBNull
		End Sub
	End Class
	
	'''<summary>
	'''Row event argument class
	'''</summary>
	Public Class clsDtSalesProductsRowChangeEventArgs
		Inherits System.EventArgs
		
		''' <summary>
		''' Row whose change raised the event, exposed read-only through Row.
		''' </summary>
		Private eventRow As clsDrSalesProducts
		
		''' <summary>
		''' Kind of change (add, change, delete and so on) as reported by the DataRowAction
		''' enumeration.
		''' </summary>
		Private eventAction As System.Data.DataRowAction
		
		Public Sub New(ByVal row As clsDrSalesProducts, ByVal action As System.Data.DataRowAction)
			MyBase.New
			Me.eventRow = row
			Me.eventAction = action
		End Sub
		
		Public ReadOnly Property Row() As clsDrSalesProducts
			Get
				Return Me.eventRow
			End Get
		End Property
		
		Public ReadOnly Property Action() As System.Data.DataRowAction
			Get
				Return Me.eventAction
			End Get
		End Property
	End Class
End Class

''' <summary>
''' Typed DataSet whose only built-in table is the SalesProducts typed table; the field below is
''' cached so the SalesProducts property avoids a lookup by name.
''' </summary>
Public Class clsDsSalesProducts
	Inherits DataSet
	
	''' <summary>
	''' Kept in step with Tables("SalesProducts") by InitVars; becomes Nothing if that table is
	''' removed.
	''' </summary>
	Private dtSalesProducts As clsDbSalesProducts.clsDtSalesProducts
	
	''' <summary>
	''' Backing value for the overridden SchemaSerializationMode; IncludeSchema makes serialization
	''' carry the schema, which the deserializing paths below rely on to rebuild the typed table.
	''' </summary>
	Private _schemaSerializationMode As SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Public Sub New()
		MyBase.New
		' BeginInit/EndInit bracket schema setup so the table is added as part of a single
		' initialization.
		Me.BeginInit
		Me.InitClass
		' Handlers are attached only after InitClass has added the table, so building the schema
		' does not trigger SchemaChanged.
		Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
		AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
		AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
		Me.EndInit
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		' The False argument tells the base constructor not to build the schema itself; this
		' constructor rebuilds it below depending on how the data was serialized.
		MyBase.New(info, context, false)
		' Binary-serialized data already restores the tables in the base class, so only the field
		' is rebound; InitVars(False) skips table-level InitVars.
		If (Me.IsBinarySerialized(info, context) = true) Then
			Me.InitVars(false)
			Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
			AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
			AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
			Return
		End If
		' The schema travels as an XML string under the "XmlSchema" key.
		Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
		' With the schema included, it is read into a plain DataSet first so its SalesProducts
		' table can be wrapped in the typed table class before merging into this instance.
		If (Me.DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
			Dim ds As DataSet = New DataSet()
			ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
			If (Not (ds.Tables("SalesProducts")) Is Nothing) Then
				Me.Tables.Add(New clsDbSalesProducts.clsDtSalesProducts(ds.Tables("SalesProducts")))
			End If
			Me.DataSetName = ds.DataSetName
			Me.Prefix = ds.Prefix
			Me.Namespace = ds.Namespace
			Me.Locale = ds.Locale
			Me.CaseSensitive = ds.CaseSensitive
			Me.EnforceConstraints = ds.EnforceConstraints
			' MissingSchemaAction.Add brings in any tables or columns present in the stream but
			' not yet in this DataSet; False means existing changes are not preserved over
			' incoming ones.
			Me.Merge(ds, false, System.Data.MissingSchemaAction.Add)
			Me.InitVars
		Else
			' Without the included schema the XML schema is read straight into this instance.
			Me.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
		End If
		' Loads the row data after the schema is in place.
		Me.GetSerializationData(info, context)
		Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
		AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
		AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
	End Sub
	
	<System.ComponentModel.Browsable(false),  _
	System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)>  _
	Public ReadOnly Property SalesProducts() As clsDbSalesProducts.clsDtSalesProducts
		Get
			' Returns the cached field, so it is Nothing after the table has been removed.
			Return Me.dtSalesProducts
		End Get
	End Property
	
	<System.ComponentModel.BrowsableAttribute(true),  _
	System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
	Public Overrides Property SchemaSerializationMode() As SchemaSerializationMode
		Get
			' Overridden so the mode is held in this class's own field, which Clone copies
			' explicitly.
			Return Me._schemaSerializationMode
		End Get
		Set
			Me._schemaSerializationMode = value
		End Set
	End Property
	
	<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
	Public Shadows ReadOnly Property Tables() As System.Data.DataTableCollection
		Get
			' Shadowed only to hide the collection from designer serialization; it returns the
			' base collection unchanged.
			Return MyBase.Tables
		End Get
	End Property
	
	<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
	Public Shadows ReadOnly Property Relations() As System.Data.DataRelationCollection
		Get
			' Same as Tables: hidden from the designer, base collection returned.
			Return MyBase.Relations
		End Get
	End Property
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Protected Overrides Sub InitializeDerivedDataSet()
		Me.BeginInit
		Me.InitClass
		Me.EndInit
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Public Overrides Function Clone() As DataSet
		' The base clone copies the schema, but the field still has to be bound to the clone's own
		' table, which InitVars does.
		Dim cln As clsDsSalesProducts = CType(MyBase.Clone,clsDsSalesProducts)
		cln.InitVars
		' Copied explicitly so the clone reports the same mode as this instance.
		cln.SchemaSerializationMode = Me.SchemaSerializationMode
		Return cln
	End Function
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Protected Overrides Function ShouldSerializeTables() As Boolean
		' Returning False stops designer code from persisting the Tables collection, since
		' InitClass recreates it.
		Return false
	End Function
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Protected Overrides Function ShouldSerializeRelations() As Boolean
		' Relations are likewise recreated by the class and not persisted.
		Return false
	End Function
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
		' Mirrors the deserialization constructor for XML: with an embedded schema the typed table
		' is rebuilt from a temporary DataSet, otherwise the XML is read directly.
		If (Me.DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema) Then
			' Clears existing tables and data so the table rebuilt from the reader does not
			' collide with the one created by InitClass.
			Me.Reset
			Dim ds As DataSet = New DataSet()
			ds.ReadXml(reader)
			If (Not (ds.Tables("SalesProducts")) Is Nothing) Then
				Me.Tables.Add(New clsDbSalesProducts.clsDtSalesProducts(ds.Tables("SalesProducts")))
			End If
			Me.DataSetName = ds.DataSetName
			Me.Prefix = ds.Prefix
			Me.Namespace = ds.Namespace
			Me.Locale = ds.Locale
			Me.CaseSensitive = ds.CaseSensitive
			Me.EnforceConstraints = ds.EnforceConstraints
			Me.Merge(ds, false, System.Data.MissingSchemaAction.Add)
			Me.InitVars
		Else
			Me.ReadXml(reader)
			' ReadXml may add or replace tables, so the field is rebound afterwards.
			Me.InitVars
		End If
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Protected Overrides Function GetSchemaSerializable() As XmlSchema
		' Writes this DataSet's schema to memory and parses it back as an XmlSchema object.
		Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
		Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
		' Rewinds to the start; without it the reader would begin at the end of the written schema
		' and find nothing.
		stream.Position = 0
		Return XmlSchema.Read(New XmlTextReader(stream), Nothing)
	End Function
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Friend Overloads Sub InitVars()
		' Full rebind: also lets the typed table refresh its own column references.
		Me.InitVars(true)
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Friend Overloads Sub InitVars(ByVal initTable As Boolean)
		' Looks the table up by name each time, so the field follows whatever table currently
		' carries that name.
		Me.dtSalesProducts = CType(Me.Tables("SalesProducts"),clsDbSalesProducts.clsDtSalesProducts)
		If (initTable = true) Then
			If (Not (Me.dtSalesProducts) Is Nothing) Then
				Me.dtSalesProducts.InitVars
			End If
		End If
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Private Sub InitClass()
		' Defines the dataset identity written into XML and schema output.
		Me.DataSetName = "SalesProducts"
		Me.Prefix = ""
		Me.Namespace = "http://tempuri.org/SalesProducts.xsd"
		' Constraints defined on the table are enforced from the start.
		Me.EnforceConstraints = true
		Me.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
		Me.dtSalesProducts = New clsDbSalesProducts.clsDtSalesProducts()
		Me.Tables.Add(Me.dtSalesProducts)
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Private Function ShouldSerializeSalesProducts() As Boolean
		' Keeps designer serialization from writing out the SalesProducts property.
		Return false
	End Function
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
		' Only removals rebind; on Add the field is left as is, so a replaced table is picked up
		' by InitVars called from the paths above.
		If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
			Me.InitVars
		End If
	End Sub
	
	<System.Diagnostics.DebuggerStepThrough()>  _
	Public Shared Function GetTypedDataSetSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
		Dim ds As clsDsSalesProducts = New clsDsSalesProducts()
		Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
		Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
		' The returned type is a sequence holding a single xs:any element limited to this
		' DataSet's namespace.
		Dim any As XmlSchemaAny = New XmlSchemaAny()
		any.Namespace = ds.Namespace
		sequence.Items.Add(any)
		type.Particle = sequence
		Dim dsSchema As XmlSchema = ds.GetSchemaSerializable
		' Only when the set already holds schemas for the same target namespace is a duplicate
		' check needed.
		If xs.Contains(dsSchema.TargetNamespace) Then
			Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
			Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
			Try 
				Dim schema As XmlSchema = Nothing
				dsSchema.Write(s1)
				' Each existing schema for that namespace is serialized and compared with this
				' DataSet's schema byte for byte.
				Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
				Do While schemas.MoveNext
					schema = CType(schemas.Current,XmlSchema)
					' Truncates s2 so each candidate is written into an empty buffer.
					s2.SetLength(0)
					schema.Write(s2)
					' Different lengths cannot be equal, so the byte loop runs only for
					' same-length pairs.
					If (s1.Length = s2.Length) Then
						s1.Position = 0
						s2.Position = 0
						
						' Advances both streams together; it stops at the first differing byte or
						' at the end. For two 10-byte schemas differing at the fourth byte,
						' s1.Position stops at 4, not 10.
						Do While ((s1.Position <> s1.Length)  _
									AndAlso (s1.ReadByte = s2.ReadByte))
							
							
						Loop
						' Reaching the end of s1 means every byte matched, so the schema is
						' already present and the type is returned without adding it again.
						If (s1.Position = s1.Length) Then
							Return type
						End If
					End If
					
				Loop
			Finally
				' Both memory streams are closed whether a match was found, none was found, or
				' writing failed.
				If (Not (s1) Is Nothing) Then
					s1.Close
				End If
				If (Not (s2) Is Nothing) Then
					s2.Close
				End If
			End Try
		End If
		' No identical schema was found, so this DataSet's schema is added before the type is
		' returned.
		xs.Add(dsSchema)
		Return type
	End Function
	
	''' <summary>
	''' Handler signature for row-change events that pass the typed row and its DataRowAction
	''' through clsDtSalesProductsRowChangeEventArgs.
	''' </summary>
	Public Delegate Sub SalesProductsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbSalesProducts.clsDtSalesProductsRowChangeEventArgs)
End Class
