' Models one line of a point-of-sale sale. It holds product, quantity, weight and price inputs,
' and derives per-unit, per-item, line-total and display figures, each split into inc-tax, ex-tax
' and tax parts using Config.TaxRate. Lines are built either from explicit values or from a
' SqlDataReader row, and both constructors end by calling UpdateCalculatedFields so the derived
' figures match the inputs. Afterwards, setting quantity, weight, taxable, weight-based, price or
' break price recomputes every derived figure, and each changed value raises PropertyChanged for
' binding. Input changes mark the line dirty, and AcceptChanges clears IsDirty and IsNew once the
' line has been saved.
Imports System.Data.SqlClient
Imports Valtatia.Logging
Imports System.ComponentModel
Imports System.Xml.Linq


''' <summary>
''' Shows each line in the debugger as its index, product code and description.
''' </summary>
<DebuggerDisplay("{Index}: {ProductCode} - {Description}")>
Public Class SaleLine
	Implements INotifyPropertyChanged

	Public Event SubItemsUpdated(sender As Object, e As EventArgs)

	Private m_intIndex As Integer
	''' <summary>
	''' Only the constructors set this, to the starting index, so later changes to Index leave it
	''' holding the index the line was created or loaded with.
	''' </summary>
	Private m_intCurrentIndex As Integer
	''' <summary>
	''' Index of the owning line when this line is a kit component, and Nothing for top-level lines;
	''' any value makes IsKit true.
	''' </summary>
	Private m_intParentIndex As Integer?
	Private m_strProductCode As String
	Private m_strBarcode As String
	Private m_intQuantity As Integer
	''' <summary>
	''' Every calculation uses the absolute value of the weight, so its sign never changes a price
	''' or total; any sign in the totals comes from quantity.
	''' </summary>
	Private m_decWeight As Decimal
	Private m_strDescription As String
	''' <summary>
	''' Unit price including tax, before any markdown; the constructors set it, and Markdown and
	''' IsMarkedDown compare the current price against it.
	''' </summary>
	Private m_decOrigPricePerUnitIncTax As Decimal
	Private m_blnTaxable As Boolean
	''' <summary>
	''' When true, the unit price is per unit of weight and one item costs the unit price times the
	''' absolute weight; when false, the unit price is the item price.
	''' </summary>
	Private m_blnWeightBased As Boolean
	Private m_blnManualWeight As Boolean
	Private m_blnManualPrice As Boolean
	Private m_decCostPrice As Decimal
	Private m_intGiftCardID As Integer?
	Private m_strScannedBarcode As String
	Private m_blnIsWeightCalculated As Boolean
	Private m_gPosKitID As Guid?
	Private m_gPosKitItemID As Guid?
	Private m_strNotes As String
	Private m_blnIsSpecial As Boolean
	Private m_blnPrinted As Boolean
	Private m_blnIsPriceBreak As Boolean
	Private m_blnIsSurchargeRow As Boolean
	Private m_blnIsDiscountable As Boolean
	''' <summary>
	''' Child lines, created with the line so SubItems never returns Nothing and SerializeToXml can
	''' always write them.
	''' </summary>
	Private WithEvents m_slcSubItems As New SaleLineCollection()

	Private m_blnIsDirty As Boolean
	''' <summary>
	''' Starts true, so a line built by the empty or explicit-value constructor counts as unsaved;
	''' the reader constructor clears it.
	''' </summary>
	Private m_blnIsNew As Boolean = True


	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	Public Property Index As Integer
		Get
			Return m_intIndex
		End Get
		Set(ByVal value As Integer)
			SetValue(m_intIndex, value, "Index")
		End Set
	End Property

	Public ReadOnly Property CurrentIndex As Integer
		Get
			Return m_intCurrentIndex
		End Get
	End Property

	Public Property ParentIndex As Integer?
		Get
			Return m_intParentIndex
		End Get
		Set(value As Integer?)
			SetValue(m_intParentIndex, value, "ParentIndex")
		End Set
	End Property

	Public Property ProductCode As String
		Get
			Return m_strProductCode
		End Get
		Set(ByVal value As String)
			SetValue(m_strProductCode, value, "ProductCode")
		End Set
	End Property

	Public Property Barcode As String
		Get
			Return m_strBarcode
		End Get
		Set(ByVal value As String)
			SetValue(m_strBarcode, value, "Barcode")
		End Set
	End Property

	Public Property Quantity As Integer
		Get
			Return m_intQuantity
		End Get
		Set(ByVal value As Integer)
			' SetValue returns true only on a real change, so recalculation runs only then.
			' Markdown is notified by name because it is computed on read and has no setter that
			' could raise its own event.
			If SetValue(m_intQuantity, value, "Quantity") Then
				NotifyChanged("Markdown")

				UpdateCalculatedFields()
			End If
		End Set
	End Property

	Public Property Weight As Decimal
		Get
			Return m_decWeight
		End Get
		Set(ByVal value As Decimal)
			' A weight change alters every weight-based per-item, line and display figure, so all
			' derived fields are rebuilt.
			If SetValue(m_decWeight, value, "Weight") Then
				NotifyChanged("Markdown")

				UpdateCalculatedFields()
			End If
		End Set
	End Property

	Public Property Description As String
		Get
			Return m_strDescription
		End Get
		Set(ByVal value As String)
			SetValue(m_strDescription, value, "Description")
		End Set
	End Property

	Public Property OrigPricePerUnitIncTax As Decimal
		Get
			Return m_decOrigPricePerUnitIncTax
		End Get
		Set(ByVal value As Decimal)
			' Only figures computed on read depend on the original price, so notifying them is
			' enough; no stored field needs recalculating.
			If SetValue(m_decOrigPricePerUnitIncTax, value, "OrigPricePerUnitIncTax") Then
				NotifyChanged("OrigPricePerItemExTax")
				NotifyChanged("OrigPricePerItemIncTax")

				NotifyChanged("Markdown")
				NotifyChanged("IsMarkedDown")
			End If
		End Set
	End Property

	''' <summary>
	''' Computed on each read. Example with a tax rate of 0.1: a taxable weight-based line at an
	''' original price of 11 per unit and a weight of 2 gives 22 / 1.1 = 20.
	''' </summary>
	Public ReadOnly Property OrigPricePerItemExTax As Decimal
		Get
			If m_blnWeightBased Then
				If m_blnTaxable Then
					Return (m_decOrigPricePerUnitIncTax * Math.Abs(m_decWeight)) / (1 + Config.TaxRate)
				Else
					Return (m_decOrigPricePerUnitIncTax * Math.Abs(m_decWeight))
				End If
			Else
				If m_blnTaxable Then
					Return m_decOrigPricePerUnitIncTax / (1 + Config.TaxRate)
				Else
					Return m_decOrigPricePerUnitIncTax
				End If
			End If
		End Get
	End Property

	Public ReadOnly Property OrigPricePerItemIncTax As Decimal
		Get
			If m_blnWeightBased Then
				Return m_decOrigPricePerUnitIncTax * Math.Abs(m_decWeight)
			Else
				Return m_decOrigPricePerUnitIncTax
			End If
		End Get
	End Property

	''' <summary>
	''' Total reduction from the original price: the original minus the current unit price, times
	''' quantity, and also times the absolute weight when weight-based. Example: original 10,
	''' current 8, quantity 3 gives 6; with a weight of 0.5 it gives 3. A negative result means the
	''' current price is above the original, and the break price plays no part.
	''' </summary>
	Public ReadOnly Property Markdown As Decimal
		Get
			If m_blnWeightBased Then
				Return (m_decOrigPricePerUnitIncTax * Math.Abs(m_decWeight) * m_intQuantity) - (m_decPricePerUnitIncTax * Math.Abs(m_decWeight) * m_intQuantity)
			Else
				Return (m_decOrigPricePerUnitIncTax * m_intQuantity) - (m_decPricePerUnitIncTax * m_intQuantity)
			End If
		End Get
	End Property

	Public ReadOnly Property IsMarkedDown As Boolean
		Get
			' The threshold is half a cent, so sub-cent differences don't count: an original of
			' 2.00 against a current 1.996 differs by 0.004 and is not marked down, while 1.99 is.
			Return Math.Abs(m_decOrigPricePerUnitIncTax - m_decPricePerUnitIncTax) >= 0.005
		End Get
	End Property

	Public ReadOnly Property IsKit As Boolean
		Get
			' True both for a kit header, which carries PosKitID, and for a component, which
			' carries ParentIndex.
			Return m_gPosKitID.HasValue OrElse m_intParentIndex.HasValue
		End Get
	End Property

	Public Property Taxable As Boolean
		Get
			Return m_blnTaxable
		End Get
		Set(ByVal value As Boolean)
			' Taxable decides whether inc-tax prices are split into ex-tax and tax parts, so every
			' derived figure is rebuilt.
			If SetValue(m_blnTaxable, value, "Taxable") Then
				UpdateCalculatedFields()
			End If
		End Set
	End Property

	Public Property WeightBased As Boolean
		Get
			Return m_blnWeightBased
		End Get
		Set(ByVal value As Boolean)
			' Switching between per-item and per-weight pricing changes every per-item figure,
			' including the original-price figures computed on read, so those are notified and the
			' stored figures are rebuilt.
			If SetValue(m_blnWeightBased, value, "WeightBased") Then
				NotifyChanged("OrigPricePerItemExTax")
				NotifyChanged("OrigPricePerItemIncTax")
				NotifyChanged("Markdown")

				UpdateCalculatedFields()
			End If
		End Set
	End Property

	Public Property ManualWeight As Boolean
		Get
			Return m_blnManualWeight
		End Get
		Set(ByVal value As Boolean)
			SetValue(m_blnManualWeight, value, "ManualWeight")
		End Set
	End Property

	Public Property ManualPrice As Boolean
		Get
			Return m_blnManualPrice
		End Get
		Set(ByVal value As Boolean)
			SetValue(m_blnManualPrice, value, "ManualPrice")
		End Set
	End Property

	Public Property CostPrice As Decimal
		Get
			Return m_decCostPrice
		End Get
		Set(ByVal value As Decimal)
			SetValue(m_decCostPrice, value, "CostPrice")
		End Set
	End Property

	Public Property GiftCardID As Integer?
		Get
			Return m_intGiftCardID
		End Get
		Set(ByVal value As Integer?)
			SetValue(m_intGiftCardID, value, "GiftCardID")
		End Set
	End Property

	Public Property ScannedBarcode As String
		Get
			Return m_strScannedBarcode
		End Get
		Set(ByVal value As String)
			SetValue(m_strScannedBarcode, value, "ScannedBarcode")
		End Set
	End Property

	Public Property IsWeightCalculated As Boolean
		Get
			Return m_blnIsWeightCalculated
		End Get
		Set(ByVal value As Boolean)
			SetValue(m_blnIsWeightCalculated, value, "IsWeightCalculated")
		End Set
	End Property

	Public Property PosKitID As Guid?
		Get
			Return m_gPosKitID
		End Get
		Set(ByVal value As Guid?)
			' IsKit reads PosKitID, so it is notified along with it.
			If SetValue(m_gPosKitID, value, "PosKitID") Then
				NotifyChanged("IsKit")
			End If
		End Set
	End Property

	Public Property PosKitItemID As Guid?
		Get
			Return m_gPosKitItemID
		End Get
		Set(ByVal value As Guid?)
			SetValue(m_gPosKitItemID, value, "PosKitItemID")
		End Set
	End Property

	Public Property Notes As String
		Get
			Return m_strNotes
		End Get
		Set(ByVal value As String)
			SetValue(m_strNotes, value, "Notes")
		End Set
	End Property

	Public Property IsSpecial As Boolean
		Get
			Return m_blnIsSpecial
		End Get
		Set(ByVal value As Boolean)
			SetValue(m_blnIsSpecial, value, "IsSpecial")
		End Set
	End Property

	Public Property Printed As Boolean
		Get
			Return m_blnPrinted
		End Get
		Set(ByVal value As Boolean)
			SetValue(m_blnPrinted, value, "Printed")
		End Set
	End Property

	Public Property IsPriceBreak As Boolean
		Get
			Return m_blnIsPriceBreak
		End Get
		Set(ByVal value As Boolean)
			SetValue(m_blnIsPriceBreak, value, "IsPriceBreak")
		End Set
	End Property

	Public Property IsSurchargeRow As Boolean
		Get
			Return m_blnIsSurchargeRow
		End Get
		Set(ByVal value As Boolean)
			SetValue(m_blnIsSurchargeRow, value, "IsSurchargeRow")
		End Set
	End Property

	Public Property IsDiscountable As Boolean
		Get
			Return m_blnIsDiscountable
		End Get
		Set(ByVal value As Boolean)
			SetValue(m_blnIsDiscountable, value, "IsDiscountable")
		End Set
	End Property


	''' <summary>
	''' The private setters in this group hold derived figures written only by the Update methods.
	''' They raise PropertyChanged on a change but, unlike SetValue, don't mark the line dirty, so a
	''' recalculation alone never makes the line dirty.
	''' </summary>
	Public Property PricePerItemIncTax As Decimal
		Get
			Return m_decPricePerItemIncTax
		End Get
		Private Set(ByVal value As Decimal)
			If Not Object.Equals(m_decPricePerItemIncTax, value) Then
				m_decPricePerItemIncTax = value
				NotifyChanged("PricePerItemIncTax")
			End If
		End Set
	End Property

	Public Property PricePerItemExTax As Decimal
		Get
			Return m_decPricePerItemExTax
		End Get
		Private Set(ByVal value As Decimal)
			If Not Object.Equals(m_decPricePerItemExTax, value) Then
				m_decPricePerItemExTax = value
				NotifyChanged("PricePerItemExTax")
			End If
		End Set
	End Property

	Public Property PricePerItemTax As Decimal
		Get
			Return m_decPricePerItemTax
		End Get
		Private Set(ByVal value As Decimal)
			If Not Object.Equals(m_decPricePerItemTax, value) Then
				m_decPricePerItemTax = value
				NotifyChanged("PricePerItemTax")
			End If
		End Set
	End Property


	''' <summary>
	''' The public price input. It bypasses SetValue, so it marks the line dirty itself, then
	''' rebuilds all derived figures.
	''' </summary>
	Public Property PricePerUnitIncTax As Decimal
		Get
			Return m_decPricePerUnitIncTax
		End Get
		Set(ByVal value As Decimal)
			If Not Object.Equals(m_decPricePerUnitIncTax, value) Then
				m_decPricePerUnitIncTax = value
				NotifyChanged("PricePerUnitIncTax")

				NotifyChanged("Markdown")
				NotifyChanged("IsMarkedDown")

				IsDirty = True
				UpdateCalculatedFields()
			End If
		End Set
	End Property

	Public Property PricePerUnitExTax As Decimal
		Get
			Return m_decPricePerUnitExTax
		End Get
		Private Set(ByVal value As Decimal)
			If Not Object.Equals(m_decPricePerUnitExTax, value) Then
				m_decPricePerUnitExTax = value
				NotifyChanged("PricePerUnitExTax")
			End If
		End Set
	End Property

	Public Property PricePerUnitTax As Decimal
		Get
			Return m_decPricePerUnitTax
		End Get
		Private Set(ByVal value As Decimal)
			If Not Object.Equals(m_decPricePerUnitTax, value) Then
				m_decPricePerUnitTax = value
				NotifyChanged("PricePerUnitTax")
			End If
		End Set
	End Property

	''' <summary>
	''' Optional lower unit price including tax, where Nothing means none. It affects only the
	''' display figures, and only while it is below PricePerUnitIncTax.
	''' </summary>
	Public Property BreakPricePerUnitIncTax As Decimal?
		Get
			Return m_decBreakPricePerUnitIncTax
		End Get
		Set(ByVal value As Decimal?)
			If Not Object.Equals(m_decBreakPricePerUnitIncTax, value) Then
				m_decBreakPricePerUnitIncTax = value
				NotifyChanged("BreakPricePerUnitIncTax")

				IsDirty = True
				UpdateCalculatedFields()
			End If
		End Set
	End Property

	''' <summary>
	''' Nothing whenever BreakPricePerUnitIncTax is Nothing, because the lifted Decimal? division in
	''' UpdateBreakPricePerUnit carries Nothing through.
	''' </summary>
	Public Property BreakPricePerUnitExTax As Decimal?
		Get
			Return m_decBreakPricePerUnitExTax
		End Get
		Private Set(ByVal value As Decimal?)
			If Not Object.Equals(m_decBreakPricePerUnitExTax, value) Then
				m_decBreakPricePerUnitExTax = value
				NotifyChanged("BreakPricePerUnitExTax")
			End If
		End Set
	End Property

	Public Property BreakPricePerUnitTax As Decimal?
		Get
			Return m_decBreakPricePerUnitTax
		End Get
		Private Set(ByVal value As Decimal?)
			If Not Object.Equals(m_decBreakPricePerUnitTax, value) Then
				m_decBreakPricePerUnitTax = value
				NotifyChanged("BreakPricePerUnitTax")
			End If
		End Set
	End Property

	''' <summary>
	''' Computed on read, and unlike the stored per-item figures it divides the break price by
	''' quantity. Example with a rate of 0.1, taxable and not weight-based: a break of 11 at
	''' quantity 2 gives 5.5, then 5 ex-tax, then 0.5. The result is Nothing when there is no break
	''' price.
	''' </summary>
	Public ReadOnly Property BreakPricePerItemTax As Decimal?
		Get
			If m_decBreakPricePerUnitIncTax Is Nothing Then Return Nothing
			If m_blnWeightBased Then
				' A zero quantity returns 0 instead of dividing by zero.
				If m_intQuantity = 0 Then Return 0
				If m_blnTaxable Then
					Return ((((m_decBreakPricePerUnitIncTax * Math.Abs(m_decWeight)) / CDec(m_intQuantity)) / (1 + Config.TaxRate)) * Config.TaxRate)
				Else
					Return 0D
				End If
			Else
				If m_intQuantity = 0 Then Return 0
				If m_blnTaxable Then
					Return (((m_decBreakPricePerUnitIncTax / CDec(m_intQuantity)) / (1 + Config.TaxRate)) * Config.TaxRate)
				Else
					Return 0D
				End If
			End If
		End Get
	End Property


	Public Property LineTotalIncTax As Decimal
		Get
			Return m_decLineTotalIncTax
		End Get
		Private Set(ByVal value As Decimal)
			If Not Object.Equals(m_decLineTotalIncTax, value) Then
				m_decLineTotalIncTax = value
				NotifyChanged("LineTotalIncTax")
			End If
		End Set
	End Property

	Public Property LineTotalExTax As Decimal
		Get
			Return m_decLineTotalExTax
		End Get
		Private Set(ByVal value As Decimal)
			If Not Object.Equals(m_decLineTotalExTax, value) Then
				m_decLineTotalExTax = value
				NotifyChanged("LineTotalExTax")
			End If
		End Set
	End Property

	Public Property LineTotalTax As Decimal
		Get
			Return m_decLineTotalTax
		End Get
		Private Set(ByVal value As Decimal)
			If Not Object.Equals(m_decLineTotalTax, value) Then
				m_decLineTotalTax = value
				NotifyChanged("LineTotalTax")
			End If
		End Set
	End Property


	''' <summary>
	''' The display getters pass the full-precision stored value through RoundMoneyToWholeCents, so
	''' the stored figure keeps its precision and readers get the rounded result.
	''' </summary>
	Public Property DisplayPricePerUnitIncTax As Decimal
		Get
			Return RoundMoneyToWholeCents(m_decDisplayPricePerUnitIncTax)
		End Get
		Private Set(ByVal value As Decimal)
			If Not Object.Equals(m_decDisplayPricePerUnitIncTax, value) Then
				m_decDisplayPricePerUnitIncTax = value
				NotifyChanged("DisplayPricePerUnitIncTax")
			End If
		End Set
	End Property

	Public Property DisplayPricePerUnitExTax As Decimal
		Get
			Return RoundMoneyToWholeCents(m_decDisplayPricePerUnitExTax)
		End Get
		Private Set(ByVal value As Decimal)
			If Not Object.Equals(m_decDisplayPricePerUnitExTax, value) Then
				m_decDisplayPricePerUnitExTax = value
				NotifyChanged("DisplayPricePerUnitExTax")
			End If
		End Set
	End Property

	Public Property DisplayPricePerUnitTax As Decimal
		Get
			Return RoundMoneyToWholeCents(m_decDisplayPricePerUnitTax)
		End Get
		Private Set(ByVal value As Decimal)
			If Not Object.Equals(m_decDisplayPricePerUnitTax, value) Then
				m_decDisplayPricePerUnitTax = value
				NotifyChanged("DisplayPricePerUnitTax")
			End If
		End Set
	End Property


	Public Property DisplayLineTotalIncTax As Decimal
		Get
			Return RoundMoneyToWholeCents(m_decDisplayLineTotalIncTax)
		End Get
		Private Set(ByVal value As Decimal)
			If Not Object.Equals(m_decDisplayLineTotalIncTax, value) Then
				m_decDisplayLineTotalIncTax = value
				NotifyChanged("DisplayLineTotalIncTax")
			End If
		End Set
	End Property

	Public Property DisplayLineTotalExTax As Decimal
		Get
			Return RoundMoneyToWholeCents(m_decDisplayLineTotalExTax)
		End Get
		Private Set(ByVal value As Decimal)
			If Not Object.Equals(m_decDisplayLineTotalExTax, value) Then
				m_decDisplayLineTotalExTax = value
				NotifyChanged("DisplayLineTotalExTax")
			End If
		End Set
	End Property

	Public Property DisplayLineTotalTax As Decimal
		Get
			Return RoundMoneyToWholeCents(m_decDisplayLineTotalTax)
		End Get
		Private Set(ByVal value As Decimal)
			If Not Object.Equals(m_decDisplayLineTotalTax, value) Then
				m_decDisplayLineTotalTax = value
				NotifyChanged("DisplayLineTotalTax")
			End If
		End Set
	End Property


	''' <summary>
	''' True only when a break price exists and is strictly below the current unit price. With a
	''' current price of 5.00, a break of 4.50 is used and a break of 5.00 is not. The display
	''' figures choose their source from this.
	''' </summary>
	Public ReadOnly Property UsingBreakPrice As Boolean
		Get
			Return m_decBreakPricePerUnitIncTax IsNot Nothing AndAlso m_decBreakPricePerUnitIncTax < m_decPricePerUnitIncTax
		End Get
	End Property

	Public ReadOnly Property SubItems As SaleLineCollection
		Get
			Return m_slcSubItems
		End Get
	End Property

	''' <summary>
	''' Raises its own notification only on a real transition, so repeated edits to a dirty line
	''' don't notify again.
	''' </summary>
	Public Property IsDirty() As Boolean
		Get
			Return m_blnIsDirty
		End Get
		Set(ByVal value As Boolean)
			If m_blnIsDirty <> value Then
				m_blnIsDirty = value

				NotifyChanged("IsDirty")
			End If
		End Set
	End Property

	''' <summary>
	''' Browsable(False) hides this flag from property grids and designers.
	''' </summary>
	<Browsable(False)>
	Public Property IsNew() As Boolean
		Get
			Return m_blnIsNew
		End Get
		Set(ByVal value As Boolean)
			If m_blnIsNew <> value Then
				m_blnIsNew = value

				NotifyChanged("IsNew")
			End If
		End Set
	End Property

	''' <summary>
	''' Leaves every field at its default and skips UpdateCalculatedFields, so all derived figures
	''' are zero and the line counts as new until properties are set.
	''' </summary>
	Sub New()

	End Sub

#Region "Constructors"


	''' <summary>
	''' Writes the backing fields directly, so no PropertyChanged events fire and nothing is marked
	''' dirty during setup. The given unit price becomes both the current and the original price, so
	''' a new line starts with no markdown, and it starts with no break price.
	''' </summary>
	Public Sub New(ByVal intIndex As Integer,
				   ByVal strProductCode As String,
				   ByVal strBarcode As String,
				   ByVal decWeight As Decimal,
				   ByVal intQuantity As Integer,
				   ByVal strDescription As String,
				   ByVal blnWeightBased As Boolean,
				   ByVal decCostPrice As Decimal,
				   ByVal decPricePerUnitIncTax As Decimal,
				   ByVal blnTaxable As Boolean,
				   ByVal blnIsPriceBreak As Boolean)
		m_blnIsDirty = False
		m_intIndex = intIndex
		m_intCurrentIndex = intIndex
		m_strBarcode = strBarcode
		m_decWeight = decWeight
		m_intQuantity = intQuantity
		m_strDescription = strDescription
		m_blnManualWeight = False
		m_blnManualPrice = False
		m_blnWeightBased = blnWeightBased
		m_decCostPrice = decCostPrice
		m_intGiftCardID = Nothing
		m_strScannedBarcode = String.Empty
		m_blnIsWeightCalculated = False
		m_intParentIndex = Nothing
		m_gPosKitItemID = Nothing
		m_gPosKitID = Nothing
		m_strNotes = String.Empty
		m_blnIsSpecial = False
		m_blnPrinted = False
		m_blnIsPriceBreak = blnIsPriceBreak
		m_blnTaxable = blnTaxable
		m_strProductCode = strProductCode
		m_decPricePerUnitIncTax = decPricePerUnitIncTax
		m_decOrigPricePerUnitIncTax = decPricePerUnitIncTax
		m_decBreakPricePerUnitIncTax = Nothing
		' Derived figures are computed once every input is in place; the line stays new and clean.
		UpdateCalculatedFields()
	End Sub

	''' <summary>
	''' Writes one child element per property, including computed figures such as Markdown and the
	''' line totals, then the sub-items. No element is written for the gift card, parent index, kit
	''' IDs, Printed, or the break and display prices.
	''' </summary>
	Public Function SerializeToXml(ByVal strElementName As String) As XElement
		Dim xeSale As New XElement(strElementName)
		xeSale.Add(New XElement("Index", Index))
		xeSale.Add(New XElement("ProductCode", ProductCode))
		xeSale.Add(New XElement("Barcode", Barcode))
		xeSale.Add(New XElement("Quantity", Quantity))
		xeSale.Add(New XElement("Weight", Weight))
		xeSale.Add(New XElement("Description", Description))
		xeSale.Add(New XElement("OrigPricePerUnitIncTax", OrigPricePerUnitIncTax))
		xeSale.Add(New XElement("OrigPricePerItemExTax", OrigPricePerItemExTax))
		xeSale.Add(New XElement("OrigPricePerItemIncTax", OrigPricePerItemIncTax))
		xeSale.Add(New XElement("Markdown", Markdown))
		xeSale.Add(New XElement("IsMarkedDown", IsMarkedDown))
		xeSale.Add(New XElement("IsKit", IsKit))
		xeSale.Add(New XElement("Taxable", Taxable))
		xeSale.Add(New XElement("WeightBased", WeightBased))
		xeSale.Add(New XElement("ManualWeight", ManualWeight))
		xeSale.Add(New XElement("ManualPrice", ManualPrice))
		xeSale.Add(New XElement("CostPrice", CostPrice))
		xeSale.Add(New XElement("ScannedBarcode", ScannedBarcode))
		xeSale.Add(New XElement("IsWeightCalculated", IsWeightCalculated))
		xeSale.Add(New XElement("Notes", Notes))
		xeSale.Add(New XElement("IsSpecial", IsSpecial))
		xeSale.Add(New XElement("IsPriceBreak", IsPriceBreak))
		xeSale.Add(New XElement("IsSurchargeRow", IsSurchargeRow))
		xeSale.Add(New XElement("IsDiscountable", IsDiscountable))
		xeSale.Add(New XElement("PricePerItemIncTax", PricePerItemIncTax))
		xeSale.Add(New XElement("PricePerItemExTax", PricePerItemExTax))
		xeSale.Add(New XElement("PricePerItemTax", PricePerItemTax))
		xeSale.Add(New XElement("PricePerUnitIncTax", PricePerUnitIncTax))
		xeSale.Add(New XElement("PricePerUnitExTax", PricePerUnitExTax))
		xeSale.Add(New XElement("PricePerUnitTax", PricePerUnitTax))
		xeSale.Add(New XElement("LineTotalIncTax", LineTotalIncTax))
		xeSale.Add(New XElement("LineTotalExTax", LineTotalExTax))
		xeSale.Add(New XElement("LineTotalTax", LineTotalTax))
		xeSale.Add(SubItems.SerializeToXml("SubItems", "SubItem"))
		Return xeSale
	End Function

	''' <summary>
	''' Returns the column value, or the default when the value is DBNull. GetOrdinal throws
	''' IndexOutOfRangeException for an absent column, so every named column must be in the result
	''' set even when its value is null.
	''' </summary>
	Private Function GetDrVal(ByVal drReader As SqlDataReader, ByVal strField As String, ByVal objDefault As Object) As Object
		If Not drReader.IsDBNull(drReader.GetOrdinal(strField)) Then
			Return drReader(strField)
		Else
			Return objDefault
		End If
	End Function

	''' <summary>
	''' Loads a saved line from the reader's current row. Typed fields take Object values through
	''' late-bound conversion, so a value that can't convert throws at runtime. A missing quantity
	''' counts as 1, and missing manual-weight, manual-price, weight-calculated and discountable
	''' flags count as true.
	''' </summary>
	Public Sub New(ByVal drReader As SqlDataReader)
		m_intIndex = GetDrVal(drReader, "fldSaleProductID", 0)
		m_intCurrentIndex = GetDrVal(drReader, "fldSaleProductID", 0)
		' The barcode comes from the product-code column and is also the key for the cache lookup
		' below.
		m_strBarcode = GetDrVal(drReader, "fldSaleProductCode", String.Empty)
		m_decWeight = GetDrVal(drReader, "fldSaleProductWeight", 0D)
		m_intQuantity = GetDrVal(drReader, "fldSaleProductQuantity", 1)
		m_strDescription = GetDrVal(drReader, "fldSaleProductDescription", String.Empty)
		m_blnManualWeight = GetDrVal(drReader, "fldSaleProductManualWeight", True)
		m_blnManualPrice = GetDrVal(drReader, "fldSaleProductManualPrice", True)
		m_blnWeightBased = GetDrVal(drReader, "fldSaleProductWeightBased", False)
		m_decCostPrice = GetDrVal(drReader, "fldSaleProductCostPrice", 0D)
		m_intGiftCardID = GetDrVal(drReader, "GiftCardID", Nothing)
		m_strScannedBarcode = GetDrVal(drReader, "ScannedBarcode", String.Empty)
		m_blnIsWeightCalculated = GetDrVal(drReader, "IsWeightCalculated", True)
		' A stored parent ID makes the loaded line a kit component, so IsKit is true for it.
		m_intParentIndex = GetDrVal(drReader, "ParentSaleProductID", Nothing)
		m_gPosKitItemID = GetDrVal(drReader, "PosKitItemID", Nothing)
		m_gPosKitID = GetDrVal(drReader, "PosKitID", Nothing)
		m_strNotes = GetDrVal(drReader, "Notes", String.Empty)
		m_blnIsSpecial = GetDrVal(drReader, "IsSpecial", False)
		m_blnPrinted = GetDrVal(drReader, "Printed", False)
		m_blnIsPriceBreak = GetDrVal(drReader, "IsPriceBreak", False)
		m_blnIsSurchargeRow = GetDrVal(drReader, "IsSurchargeRow", False)
		m_blnIsDiscountable = GetDrVal(drReader, "IsDiscountable", True)
		' Rows lacking Taxable or ProductPLU get both values from the caches: barcode to product
		' code, then code to product. If either lookup fails, the line loads as non-taxable with
		' an empty product code, and a warning is logged.
		If drReader.IsDBNull(drReader.GetOrdinal("Taxable")) OrElse drReader.IsDBNull(drReader.GetOrdinal("ProductPLU")) Then
			If Cache.BarcodeToProductCode IsNot Nothing AndAlso Cache.BarcodeToProductCode.ContainsKey(m_strBarcode) Then
				Dim strProductCode As String = Cache.BarcodeToProductCode(m_strBarcode), pdtProduct As Product
				If Cache.ProductsByCode IsNot Nothing AndAlso Cache.ProductsByCode.ContainsKey(strProductCode) Then
					pdtProduct = Cache.ProductsByCode(strProductCode)
					m_blnTaxable = pdtProduct.Taxable
					m_strProductCode = pdtProduct.ProductCode
				Else
					m_blnTaxable = False
					m_strProductCode = String.Empty
					Log.LogWarning("Old-format product in SaleLine..ctor(), and product code not found.")
				End If
			Else
				m_blnTaxable = False
				m_strProductCode = String.Empty
				Log.LogWarning("Old-format product in SaleLine..ctor(), and product barcode not found.")
			End If
		Else
			m_blnTaxable = GetDrVal(drReader, "Taxable", False)
			m_strProductCode = GetDrVal(drReader, "ProductPLU", String.Empty)
		End If
		m_decBreakPricePerUnitIncTax = GetDrVal(drReader, "PriceBreakPricePerUnitIncTax", Nothing)
		' With no stored per-unit price, the price is derived from the line price: divided by
		' quantity, also by the absolute weight when weight-based, then raised by the tax rate
		' when taxable. Example with a rate of 0.1: taxable, 12 at quantity 3 gives 4, then 4.4;
		' weight-based, 12 at quantity 2 and weight 1.5 gives 4 before tax.
		If drReader.IsDBNull(drReader.GetOrdinal("fldSaleProductPricePerUnit")) Then
			If m_intQuantity <> 0 Then
				If m_blnWeightBased Then
					' Weights below 0.0001 give a zero price instead of dividing by a near-zero
					' weight.
					If m_intQuantity = 0 OrElse Math.Abs(m_decWeight) < 0.0001 Then
						m_decPricePerUnitIncTax = 0D
					Else
						m_decPricePerUnitIncTax = ((CDec(drReader("fldSaleProductPrice")) / CDec(m_intQuantity)) / Math.Abs(m_decWeight))
					End If
					If m_blnTaxable Then m_decPricePerUnitIncTax += (m_decPricePerUnitIncTax * Config.TaxRate)
				Else
					If m_intQuantity = 0 Then
						m_decPricePerUnitIncTax = 0D
					Else
						m_decPricePerUnitIncTax = (CDec(drReader("fldSaleProductPrice")) / CDec(m_intQuantity))
					End If
					If m_blnTaxable Then m_decPricePerUnitIncTax += (m_decPricePerUnitIncTax * Config.TaxRate)
				End If
			Else
				m_decPricePerUnitIncTax = 0D
			End If
		Else
			' A stored per-unit price is used as is, with no tax adjustment.
			m_decPricePerUnitIncTax = drReader("fldSaleProductPricePerUnit")
		End If
		' The original unit price always comes from the original-price column, with no division by
		' quantity. It is divided by the absolute weight when weight-based and raised by the tax
		' rate when taxable. Example with a rate of 0.1: 9 at a weight of 1.5 gives 6, then 6.6.
		If m_blnWeightBased Then
			If m_blnTaxable Then
				If Math.Abs(m_decWeight) < 0.0001 Then
					m_decOrigPricePerUnitIncTax = 0D
				Else
					m_decOrigPricePerUnitIncTax = (CDec(drReader("fldSaleProductPriceOrg")) / Math.Abs(m_decWeight))
				End If
				m_decOrigPricePerUnitIncTax += (m_decOrigPricePerUnitIncTax * Config.TaxRate)
			Else
				If Math.Abs(m_decWeight) < 0.0001 Then
					m_decOrigPricePerUnitIncTax = 0D
				Else
					m_decOrigPricePerUnitIncTax = (CDec(drReader("fldSaleProductPriceOrg")) / Math.Abs(m_decWeight))
				End If
			End If
		Else
			If m_blnTaxable Then
				m_decOrigPricePerUnitIncTax = CDec(drReader("fldSaleProductPriceOrg"))
				m_decOrigPricePerUnitIncTax += (m_decOrigPricePerUnitIncTax * Config.TaxRate)
			Else
				m_decOrigPricePerUnitIncTax = CDec(drReader("fldSaleProductPriceOrg"))
			End If
		End If

		' Derived figures are computed before the flags are reset, so the loaded line ends up
		' existing and clean.
		UpdateCalculatedFields()

		m_blnIsNew = False
		m_blnIsDirty = False
	End Sub

#End Region

#Region "Calculated Fields"


	''' <summary>
	''' Each step reads only backing inputs, never the results of an earlier step, so the order sets
	''' only the order of PropertyChanged notifications.
	''' </summary>
	Private Sub UpdateCalculatedFields()
		UpdatePricePerItem()
		UpdatePricePerUnit()
		UpdateBreakPricePerUnit()
		UpdateLineTotal()
		UpdateDisplayPerUnit()
		UpdateDisplayLineTotal()
	End Sub

	Private m_decPricePerItemIncTax As Decimal
	Private m_decPricePerItemExTax As Decimal
	Private m_decPricePerItemTax As Decimal

	''' <summary>
	''' Inc-tax is the unit price, times the absolute weight when weight-based. Ex-tax divides that
	''' by one plus the rate, and tax is the ex-tax amount times the rate. Example with a rate of
	''' 0.1, taxable, unit 11, weight 2: 22 inc-tax, 20 ex-tax, 2 tax. Non-taxable lines get zero
	''' tax and ex-tax equal to inc-tax.
	''' </summary>
	Private Sub UpdatePricePerItem()
		If m_blnWeightBased Then
			PricePerItemIncTax = m_decPricePerUnitIncTax * Math.Abs(m_decWeight)
		Else
			PricePerItemIncTax = m_decPricePerUnitIncTax
		End If
		If m_blnWeightBased Then
			If m_blnTaxable Then
				PricePerItemExTax = (m_decPricePerUnitIncTax * Math.Abs(m_decWeight)) / (1 + Config.TaxRate)
			Else
				PricePerItemExTax = (m_decPricePerUnitIncTax * Math.Abs(m_decWeight))
			End If
		Else
			If m_blnTaxable Then
				PricePerItemExTax = m_decPricePerUnitIncTax / (1 + Config.TaxRate)
			Else
				PricePerItemExTax = m_decPricePerUnitIncTax
			End If
		End If
		If m_blnWeightBased Then
			If m_blnTaxable Then
				PricePerItemTax = ((m_decPricePerUnitIncTax / (1 + Config.TaxRate)) * Math.Abs(m_decWeight)) * Config.TaxRate
			Else
				PricePerItemTax = 0D
			End If
		Else
			If m_blnTaxable Then
				PricePerItemTax = ((m_decPricePerUnitIncTax / (1 + Config.TaxRate)) * Config.TaxRate)
			Else
				PricePerItemTax = 0D
			End If
		End If
	End Sub

	Private m_decPricePerUnitIncTax As Decimal
	Private m_decPricePerUnitExTax As Decimal
	Private m_decPricePerUnitTax As Decimal

	''' <summary>
	''' Same split without weight or quantity: a taxable unit price of 11 at a rate of 0.1 gives 10
	''' ex-tax and 1 tax.
	''' </summary>
	Private Sub UpdatePricePerUnit()
		If m_blnTaxable Then
			PricePerUnitExTax = m_decPricePerUnitIncTax / (1 + Config.TaxRate)
		Else
			PricePerUnitExTax = m_decPricePerUnitIncTax
		End If
		If m_blnTaxable Then
			PricePerUnitTax = ((m_decPricePerUnitIncTax) / (1 + Config.TaxRate)) * Config.TaxRate
		Else
			PricePerUnitTax = 0D
		End If
	End Sub

	Private m_decBreakPricePerUnitIncTax As Decimal?
	Private m_decBreakPricePerUnitExTax As Decimal?
	Private m_decBreakPricePerUnitTax As Decimal?

	''' <summary>
	''' Lifted Decimal? arithmetic keeps both results Nothing when there is no break price; the
	''' non-taxable branch sets the tax to 0 only when a break price exists.
	''' </summary>
	Private Sub UpdateBreakPricePerUnit()
		If m_blnTaxable Then
			BreakPricePerUnitExTax = m_decBreakPricePerUnitIncTax / (1 + Config.TaxRate)
		Else
			BreakPricePerUnitExTax = m_decBreakPricePerUnitIncTax
		End If
		If m_blnTaxable Then
			BreakPricePerUnitTax = ((m_decBreakPricePerUnitIncTax) / (1 + Config.TaxRate)) * Config.TaxRate
		Else
			If m_decBreakPricePerUnitIncTax.HasValue Then
				BreakPricePerUnitTax = 0D
			Else
				BreakPricePerUnitTax = Nothing
			End If
		End If
	End Sub

	Private m_decLineTotalIncTax As Decimal
	Private m_decLineTotalExTax As Decimal
	Private m_decLineTotalTax As Decimal

	''' <summary>
	''' Uses only the current unit price, never the break price, times quantity and, when
	''' weight-based, the absolute weight. Example with a rate of 0.1, taxable, unit 11, weight 2,
	''' quantity 3: 66 inc-tax, 60 ex-tax, 6 tax. A zero quantity gives zero for all three.
	''' </summary>
	Private Sub UpdateLineTotal()
		If m_blnWeightBased Then
			LineTotalIncTax = (m_decPricePerUnitIncTax * Math.Abs(m_decWeight)) * m_intQuantity
		Else
			LineTotalIncTax = (m_decPricePerUnitIncTax * m_intQuantity)
		End If
		If m_blnWeightBased Then
			If m_blnTaxable Then
				LineTotalExTax = ((m_decPricePerUnitIncTax * Math.Abs(m_decWeight)) * m_intQuantity) / (1 + Config.TaxRate)
			Else
				LineTotalExTax = ((m_decPricePerUnitIncTax * Math.Abs(m_decWeight)) * m_intQuantity)
			End If
		Else
			If m_blnTaxable Then
				LineTotalExTax = (m_decPricePerUnitIncTax * m_intQuantity) / (1 + Config.TaxRate)
			Else
				LineTotalExTax = (m_decPricePerUnitIncTax * m_intQuantity)
			End If
		End If
		If m_blnWeightBased Then
			If m_blnTaxable Then
				LineTotalTax = ((((m_decPricePerUnitIncTax / (1 + Config.TaxRate)) * Math.Abs(m_decWeight)) * m_intQuantity) * Config.TaxRate)
			Else
				LineTotalTax = 0D
			End If
		Else
			If m_blnTaxable Then
				LineTotalTax = ((((m_decPricePerUnitIncTax / (1 + Config.TaxRate)) * m_intQuantity) * Config.TaxRate))
			Else
				LineTotalTax = 0D
			End If
		End If
	End Sub


	Private m_decDisplayPricePerUnitIncTax As Decimal

	Private m_decDisplayPricePerUnitExTax As Decimal

	Private m_decDisplayPricePerUnitTax As Decimal

	''' <summary>
	''' Uses the break price while UsingBreakPrice is true and the current price otherwise.
	''' Assigning the Decimal? break price to a Decimal property is reached only after
	''' UsingBreakPrice has confirmed it has a value.
	''' </summary>
	Private Sub UpdateDisplayPerUnit()
		If UsingBreakPrice Then
			DisplayPricePerUnitIncTax = m_decBreakPricePerUnitIncTax
		Else
			DisplayPricePerUnitIncTax = m_decPricePerUnitIncTax
		End If
		If UsingBreakPrice Then
			If m_blnTaxable Then
				DisplayPricePerUnitExTax = m_decBreakPricePerUnitIncTax / (1 + Config.TaxRate)
			Else
				DisplayPricePerUnitExTax = m_decBreakPricePerUnitIncTax
			End If
		Else
			If m_blnTaxable Then
				DisplayPricePerUnitExTax = m_decPricePerUnitIncTax / (1 + Config.TaxRate)
			Else
				DisplayPricePerUnitExTax = m_decPricePerUnitIncTax
			End If
		End If
		If UsingBreakPrice Then
			If m_blnTaxable Then
				DisplayPricePerUnitTax = ((m_decBreakPricePerUnitIncTax) / (1 + Config.TaxRate)) * Config.TaxRate
			Else
				DisplayPricePerUnitTax = 0D
			End If
		Else
			If m_blnTaxable Then
				DisplayPricePerUnitTax = ((m_decPricePerUnitIncTax) / (1 + Config.TaxRate)) * Config.TaxRate
			Else
				DisplayPricePerUnitTax = 0D
			End If
		End If
	End Sub

	Private m_decDisplayLineTotalIncTax As Decimal

	Private m_decDisplayLineTotalExTax As Decimal

	Private m_decDisplayLineTotalTax As Decimal

	''' <summary>
	''' Mirrors UpdateLineTotal but uses the break price when UsingBreakPrice is true. Example with
	''' a rate of 0.1, taxable, not weight-based, current 11, break 5.5, quantity 2: display totals
	''' are 11, 10 and 1, while LineTotalIncTax stays 22.
	''' </summary>
	Private Sub UpdateDisplayLineTotal()
		If UsingBreakPrice Then
			If m_blnWeightBased Then
				DisplayLineTotalIncTax = ((m_decBreakPricePerUnitIncTax * Math.Abs(m_decWeight)) * m_intQuantity)
			Else
				DisplayLineTotalIncTax = (m_decBreakPricePerUnitIncTax * m_intQuantity)
			End If
		Else
			If m_blnWeightBased Then
				DisplayLineTotalIncTax = (m_decPricePerUnitIncTax * Math.Abs(m_decWeight)) * m_intQuantity
			Else
				DisplayLineTotalIncTax = (m_decPricePerUnitIncTax * m_intQuantity)
			End If
		End If
		If UsingBreakPrice Then
			If m_blnWeightBased Then
				If m_blnTaxable Then
					DisplayLineTotalExTax = (((m_decBreakPricePerUnitIncTax * Math.Abs(m_decWeight)) * m_intQuantity) / (1 + Config.TaxRate))
				Else
					DisplayLineTotalExTax = ((m_decBreakPricePerUnitIncTax * Math.Abs(m_decWeight)) * m_intQuantity)
				End If
			Else
				If m_blnTaxable Then
					DisplayLineTotalExTax = (((m_decBreakPricePerUnitIncTax * m_intQuantity) / (1 + Config.TaxRate)))
				Else
					DisplayLineTotalExTax = ((m_decBreakPricePerUnitIncTax * m_intQuantity))
				End If
			End If
		Else
			If m_blnWeightBased Then
				If m_blnTaxable Then
					DisplayLineTotalExTax = ((m_decPricePerUnitIncTax * Math.Abs(m_decWeight)) * m_intQuantity) / (1 + Config.TaxRate)
				Else
					DisplayLineTotalExTax = ((m_decPricePerUnitIncTax * Math.Abs(m_decWeight)) * m_intQuantity)
				End If
			Else
				If m_blnTaxable Then
					DisplayLineTotalExTax = ((m_decPricePerUnitIncTax * m_intQuantity) / (1 + Config.TaxRate))
				Else
					DisplayLineTotalExTax = ((m_decPricePerUnitIncTax * m_intQuantity))
				End If
			End If
		End If
		If UsingBreakPrice Then
			If m_blnWeightBased Then
				If m_blnTaxable Then
					DisplayLineTotalTax = ((((m_decBreakPricePerUnitIncTax / (1 + Config.TaxRate)) * Math.Abs(m_decWeight)) * m_intQuantity) * Config.TaxRate)
				Else
					DisplayLineTotalTax = 0D
				End If
			Else
				If m_blnTaxable Then
					DisplayLineTotalTax = ((((m_decBreakPricePerUnitIncTax / (1 + Config.TaxRate)) * m_intQuantity) * Config.TaxRate))
				Else
					DisplayLineTotalTax = 0D
				End If
			End If
		Else
			If m_blnWeightBased Then
				If m_blnTaxable Then
					DisplayLineTotalTax = (((((m_decPricePerUnitIncTax / (1 + Config.TaxRate)) * Math.Abs(m_decWeight)) * m_intQuantity) * Config.TaxRate))
				Else
					DisplayLineTotalTax = 0D
				End If
			Else
				If m_blnTaxable Then
					DisplayLineTotalTax = (((((m_decPricePerUnitIncTax / (1 + Config.TaxRate)) * m_intQuantity) * Config.TaxRate)))
				Else
					DisplayLineTotalTax = 0D
				End If
			End If
		End If
	End Sub

#End Region

#Region "Event Handlers"
	''' <summary>
	''' Used for computed properties without setters and by the private setters; unlike SetValue it
	''' never marks the line dirty.
	''' </summary>
	Protected Sub NotifyChanged(ByVal strProperty As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strProperty))
	End Sub

	''' <summary>
	''' Object.Equals treats Nothing as equal to Nothing, so nullable and string inputs don't raise
	''' spurious changes. The boolean result lets callers run recalculation and extra notifications
	''' only on a real change.
	''' </summary>
	Private Function SetValue(Of T)(ByRef tStore As T, ByVal tValue As T, ByVal strPropertyName As String) As Boolean
		If Not Object.Equals(tStore, tValue) Then
			tStore = tValue

			' Dirty is set before the change event is raised, so handlers already see IsDirty as
			' true.
			IsDirty = True

			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))

			Return True
		Else
			Return False
		End If
	End Function

#End Region

#Region "Accept Changes"
	''' <summary>
	''' Goes through the properties, so each flag that actually changes raises its own notification.
	''' </summary>
	Public Overridable Sub AcceptChanges()
		IsNew = False
		IsDirty = False
	End Sub

#End Region

End Class
