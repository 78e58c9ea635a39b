''' <summary>
''' Keeps the prices of one sale line consistent at three levels (per item, per unit and per line),
''' each held excluding tax, including tax and as the tax between them. Setting one of the six
''' writable price properties stores it and runs the matching UpdateFrom method. That method derives
''' the other eight values using TaxRate, Taxable, WeightBased, quantity and weight, and records a
''' source code in m_intPricingSource. Changing Quantity or Weight later recomputes from the unit
''' price on the same tax side, while changing WeightBased or Taxable recomputes from the recorded
''' source.
''' </summary>
Public Class Pricing

    ''' <summary>
    ''' A fraction applied as 1 + TaxRate, so 0.15 multiplies by 1.15. Assigning it recomputes
    ''' nothing, so stored prices keep the old rate until the next recalculation.
    ''' </summary>
    Public Property TaxRate As Decimal
    ''' <summary>
    ''' Assigns the total to the ex- or inc-tax line property, whose setter derives every other
    ''' price and makes the line total the source (4 or 5), so later WeightBased or Taxable changes
    ''' keep that total fixed.
    ''' </summary>
    Public Shared Function FromLineTotal(
     intQuantity As Integer, decWeight As Decimal, blnWeightBased As Boolean, blnTaxable As Boolean, decLineTotal As Decimal, blnLineTotalIncludesTax As Boolean) As Pricing
        Dim PriceObj As New Pricing(intQuantity, decWeight, blnWeightBased, blnTaxable)
        If blnLineTotalIncludesTax Then
            PriceObj.PricePerLineIncTax = decLineTotal
        Else
            PriceObj.PricePerLineExTax = decLineTotal
        End If
        Return PriceObj
    End Function
    ''' <summary>
    ''' The setter derives the rest from the item price, but the source it records is the unit price
    ''' on the same tax side (2 or 3), so later detail changes recompute from the unit price, not
    ''' the item price.
    ''' </summary>
    Public Shared Function FromItemPrice(
    intQuantity As Integer, decWeight As Decimal, blnWeightBased As Boolean, blnTaxable As Boolean, decItemPrice As Decimal, blnItemPriceIncludesTax As Boolean) As Pricing
        Dim PriceObj As New Pricing(intQuantity, decWeight, blnWeightBased, blnTaxable)
        If blnItemPriceIncludesTax Then
            PriceObj.PricePerItemIncTax = decItemPrice
        Else
            PriceObj.PricePerItemExTax = decItemPrice
        End If
        Return PriceObj
    End Function
    Public Shared Function FromUnitPrice(
    intQuantity As Integer, decWeight As Decimal, blnWeightBased As Boolean, blnTaxable As Boolean, decUnitPrice As Decimal, blnUnitPriceIncludesTax As Boolean) As Pricing
        Dim PriceObj As New Pricing(intQuantity, decWeight, blnWeightBased, blnTaxable)
        If blnUnitPriceIncludesTax Then
            PriceObj.PricePerUnitIncTax = decUnitPrice
        Else
            PriceObj.PricePerUnitExTax = decUnitPrice
        End If
        Return PriceObj
    End Function

    ''' <summary>
    ''' Only the rate is set: quantity, weight, flags and all prices stay zero or False, and the
    ''' source is 0 until a price property is assigned.
    ''' </summary>
    Public Sub New(decTaxRate As Decimal)
        TaxRate = decTaxRate
    End Sub
    ''' <summary>
    ''' Copies the details and reads Config.TaxRate but computes no price, so every price is 0 until
    ''' one is assigned; the factories rely on this and then assign one price.
    ''' </summary>
    Public Sub New(intQuantity As Integer, decWeight As Decimal, blnWeightBased As Boolean, blnTaxable As Boolean)
        m_intQuantity = intQuantity
        m_intQuantityAbs = Math.Abs(intQuantity)
        m_decWeight = decWeight
        m_decWeightAbs = Math.Abs(decWeight)
        m_blnWeightBased = blnWeightBased
        m_blnTaxable = blnTaxable
        TaxRate = Config.TaxRate

    End Sub
    Public Sub New(intQuantity As Integer, decWeight As Decimal, blnWeightBased As Boolean, blnTaxable As Boolean, decPricePerUnitExTax As Decimal)
        m_intQuantity = intQuantity
        m_intQuantityAbs = Math.Abs(intQuantity)
        m_decWeight = decWeight
        m_decWeightAbs = Math.Abs(decWeight)
        m_blnWeightBased = blnWeightBased
        m_blnTaxable = blnTaxable
        TaxRate = Config.TaxRate

        ' Written to the field and recalculated once; the details and TaxRate above must be set
        ' first because UpdateFromPricePerUnitExTax reads them.
        m_decPricePerUnitExTax = decPricePerUnitExTax
        UpdateFromPricePerUnitExTax()
    End Sub
    ''' <summary>
    ''' Takes WeightBased, Taxable and PricePerUnitExTax from pProduct, which must not be Nothing,
    ''' together with the given quantity and weight.
    ''' </summary>
    Public Sub New(intQuantity As Integer, decWeight As Decimal, pProduct As Product)
        m_intQuantity = intQuantity
        m_intQuantityAbs = Math.Abs(intQuantity)
        m_decWeight = decWeight
        m_decWeightAbs = Math.Abs(decWeight)
        m_blnWeightBased = pProduct.WeightBased
        m_blnTaxable = pProduct.Taxable
        TaxRate = Config.TaxRate

        m_decPricePerUnitExTax = pProduct.PricePerUnitExTax
        UpdateFromPricePerUnitExTax()
    End Sub
    Public Sub New(intQuantity As Integer, decWeight As Decimal, blnWeightBased As Boolean, blnTaxable As Boolean, decPricePerUnitExTax As Decimal, decTaxRate As Decimal)
        m_intQuantity = intQuantity
        m_intQuantityAbs = Math.Abs(intQuantity)
        m_decWeight = decWeight
        m_decWeightAbs = Math.Abs(decWeight)
        m_blnWeightBased = blnWeightBased
        m_blnTaxable = blnTaxable
        ' Uses the supplied rate instead of Config.TaxRate, set before the calculation below reads
        ' it.
        TaxRate = decTaxRate

        m_decPricePerUnitExTax = decPricePerUnitExTax
        UpdateFromPricePerUnitExTax()
    End Sub
    ''' <summary>
    ''' Replaces the details without recalculating or changing the source, unlike the property
    ''' setters, so derived prices stay as they were until a price property is next assigned.
    ''' </summary>
    Public Sub UpdateProductDetails(intQuantity As Integer, decWeight As Decimal, blnWeightBased As Boolean, blnTaxable As Boolean)
        m_intQuantity = intQuantity
        m_intQuantityAbs = Math.Abs(intQuantity)
        m_decWeight = decWeight
        m_decWeightAbs = Math.Abs(decWeight)
        m_blnWeightBased = blnWeightBased
        m_blnTaxable = blnTaxable
    End Sub

#Region " Product Details "

    ''' <summary>
    ''' The signed values give the line its sign, while the absolute copies scale item and unit
    ''' prices; each pair is updated together wherever it changes.
    ''' </summary>
    Private m_intQuantity, m_intQuantityAbs As Integer
    Property Quantity As Integer
        Get
            Return m_intQuantity
        End Get
        Set(value As Integer)
            ' Only a real change recomputes. The source first moves to the unit price on the
            ' current tax side, so the unit price is kept and the line follows: a line set to
            ' 34.50 inc tax for 3 (source 5), changed to 4, keeps unit inc 11.50 and makes line
            ' inc 46.00 before RoundMoneyToWholeCents.
            If m_intQuantity <> value Then
                m_intQuantity = value
                m_intQuantityAbs = Math.Abs(value)
                SwitchSourceToUnitPrice()
                UpdatePrice()
            End If
        End Set
    End Property
    Private m_decWeight, m_decWeightAbs As Decimal
    Property Weight As Decimal
        Get
            Return m_decWeight
        End Get
        Set(value As Decimal)
            ' Same switch as Quantity: on weight-based lines the price per weight is kept, while
            ' item and line prices scale with the new weight.
            If m_decWeight <> value Then
                m_decWeight = value
                m_decWeightAbs = Math.Abs(value)
                SwitchSourceToUnitPrice()
                UpdatePrice()
            End If
        End Set
    End Property
    Private m_blnWeightBased As Boolean
    Property WeightBased As Boolean
        Get
            Return m_blnWeightBased
        End Get
        Set(value As Boolean)
            ' No source switch, so the value behind the current source, even a line total, stays
            ' fixed and the other prices are re-derived under the new rule.
            If m_blnWeightBased <> value Then
                m_blnWeightBased = value
                UpdatePrice()
            End If
        End Set
    End Property
    Private m_blnTaxable As Boolean
    Property Taxable As Boolean
        Get
            Return m_blnTaxable
        End Get
        Set(value As Boolean)
            ' Recomputes from the current source: a source on the ex-tax side keeps its value and
            ' gains or loses tax, while one on the inc-tax side keeps its value and its ex-tax
            ' part changes.
            If m_blnTaxable <> value Then
                m_blnTaxable = value
                UpdatePrice()
            End If
        End Set
    End Property

#End Region
#Region " Price Components "

    Private m_decPricePerItemExTax As Decimal
    ''' <summary>
    ''' Price setters store the value and recalculate even when it is unchanged; the tax amounts are
    ''' read-only because only the UpdateFrom methods assign them.
    ''' </summary>
    Property PricePerItemExTax As Decimal
        Get
            Return m_decPricePerItemExTax
        End Get
        Set(value As Decimal)
            m_decPricePerItemExTax = value
            UpdateFromPricePerItemExTax()
        End Set
    End Property
    Private m_decPricePerItemIncTax As Decimal
    Property PricePerItemIncTax As Decimal
        Get
            Return m_decPricePerItemIncTax
        End Get
        Set(value As Decimal)
            m_decPricePerItemIncTax = value
            UpdateFromPricePerItemIncTax()
        End Set
    End Property
    Private m_decTaxPerItem As Decimal
    ReadOnly Property TaxPerItem As Decimal
        Get
            Return m_decTaxPerItem
        End Get
    End Property
    Private m_decPricePerUnitExTax As Decimal
    Property PricePerUnitExTax As Decimal
        Get
            Return m_decPricePerUnitExTax
        End Get
        Set(value As Decimal)
            m_decPricePerUnitExTax = value
            UpdateFromPricePerUnitExTax()
        End Set
    End Property
    Private m_decPricePerUnitIncTax As Decimal
    Property PricePerUnitIncTax As Decimal
        Get
            Return m_decPricePerUnitIncTax
        End Get
        Set(value As Decimal)
            m_decPricePerUnitIncTax = value
            UpdateFromPricePerUnitIncTax()
        End Set
    End Property
    Private m_decTaxPerUnit As Decimal
    ReadOnly Property TaxPerUnit As Decimal
        Get
            Return m_decTaxPerUnit
        End Get
    End Property
    Private m_decPricePerLineExTax As Decimal
    Property PricePerLineExTax As Decimal
        Get
            Return m_decPricePerLineExTax
        End Get
        Set(value As Decimal)
            m_decPricePerLineExTax = value
            UpdateFromPricePerLineExTax()
        End Set
    End Property
    Private m_decPricePerLineIncTax As Decimal
    Property PricePerLineIncTax As Decimal
        Get
            Return m_decPricePerLineIncTax
        End Get
        Set(value As Decimal)
            ' Only this setter passes its input through RoundMoneyToWholeCents before using it;
            ' the other price setters store the value as given.
            m_decPricePerLineIncTax = RoundMoneyToWholeCents(value)
            UpdateFromPricePerLineIncTax()
        End Set
    End Property
    Private m_decTaxPerLine As Decimal
    ReadOnly Property TaxPerLine As Decimal
        Get
            Return m_decTaxPerLine
        End Get
    End Property

#End Region
#Region " Pricing Logic "

    ''' <summary>
    ''' Names the stored value that the next UpdatePrice recalculates from: 0 item ex tax, 1 item
    ''' inc tax, 2 unit ex tax, 3 unit inc tax, 4 line ex tax, 5 line inc tax. The item paths record
    ''' 2 or 3, and 0 is the default before any price is set.
    ''' </summary>
    Private m_intPricingSource As Integer
    ''' <summary>
    ''' Keeps the tax side of the current source but moves it to the unit level: 0, 2 and 4 become
    ''' 2, and 1, 3 and 5 become 3.
    ''' </summary>
    Private Sub SwitchSourceToUnitPrice() ' Must be called before updating item parameters
        Select Case m_intPricingSource
            Case 0, 2, 4
                m_intPricingSource = 2
            Case 1, 3, 5
                m_intPricingSource = 3
        End Select
    End Sub
    ''' <summary>
    ''' Reruns the path for the recorded source, reading the value stored for it, so that price is
    ''' kept and the other eight are rebuilt from the current details.
    ''' </summary>
    Private Sub UpdatePrice()
        Select Case m_intPricingSource
            Case 0
                UpdateFromPricePerItemExTax()
            Case 1
                UpdateFromPricePerItemIncTax()
            Case 2
                UpdateFromPricePerUnitExTax()
            Case 3
                UpdateFromPricePerUnitIncTax()
            Case 4
                UpdateFromPricePerLineExTax()
            Case 5
                UpdateFromPricePerLineIncTax()
        End Select
    End Sub
    ''' <summary>
    ''' For weight-based lines the item price covers the whole weight, so unit prices are item
    ''' prices divided by the absolute weight; item ex 25.00 at weight 2.5 gives unit ex 10.00.
    ''' Below 0.001 the divisor becomes 1, so a zero weight cannot cause a division by zero.
    ''' </summary>
    Private Sub UpdateFromPricePerItemExTax()

        ' Must be called before updating item parameters
        m_intPricingSource = 2 ' Implicitly allow PricePerItemExTax for accuracy

        ' Calculate item parameters
        m_decPricePerItemIncTax = m_decPricePerItemExTax * If(m_blnTaxable, 1 + TaxRate, 1D)
        m_decTaxPerItem = m_decPricePerItemIncTax - m_decPricePerItemExTax

        ' Calculate unit parameters
        If m_blnWeightBased Then
            m_decPricePerUnitExTax = m_decPricePerItemExTax / If(m_decWeightAbs >= 0.001D, m_decWeightAbs, 1D)
            m_decPricePerUnitIncTax = m_decPricePerItemIncTax / If(m_decWeightAbs >= 0.001D, m_decWeightAbs, 1D)
            m_decTaxPerUnit = m_decPricePerUnitIncTax - m_decPricePerUnitExTax
        Else
            m_decPricePerUnitExTax = m_decPricePerItemExTax
            m_decPricePerUnitIncTax = m_decPricePerItemIncTax
            m_decTaxPerUnit = m_decPricePerUnitIncTax - m_decPricePerUnitExTax
        End If

        ' Calculate line parameters
        If m_blnWeightBased Then
            ' Only the weight's sign reaches the line, so quantity is ignored on weight-based
            ' lines and a zero weight gives a zero line.
            m_decPricePerLineExTax = m_decPricePerItemExTax * Math.Sign(m_decWeight)
            m_decPricePerLineIncTax = RoundMoneyToWholeCents(m_decPricePerItemIncTax * Math.Sign(m_decWeight))
            m_decTaxPerLine = RoundMoneyToWholeCents(m_decPricePerLineIncTax - m_decPricePerLineExTax)
        Else
            ' Line ex tax keeps full precision while line inc tax goes through
            ' RoundMoneyToWholeCents, and TaxPerLine is taken from that rounded total.
            m_decPricePerLineExTax = m_decPricePerItemExTax * m_intQuantity
            m_decPricePerLineIncTax = RoundMoneyToWholeCents(m_decPricePerItemIncTax * m_intQuantity)
            m_decTaxPerLine = RoundMoneyToWholeCents(m_decPricePerLineIncTax - m_decPricePerLineExTax)
        End If

    End Sub
    ''' <summary>
    ''' Mirrors the ex-tax path after backing tax out: item inc 28.75 at rate 0.15 gives item ex
    ''' 25.00 and tax 3.75. Non-taxable lines divide by 1, so ex and inc match.
    ''' </summary>
    Private Sub UpdateFromPricePerItemIncTax()

        ' Must be called before updating item parameters
        m_intPricingSource = 3 ' Implicitly allow PricePerItemIncTax for accuracy

        ' Calculate item parameters
        m_decPricePerItemExTax = m_decPricePerItemIncTax / If(m_blnTaxable, 1 + TaxRate, 1D)
        m_decTaxPerItem = m_decPricePerItemIncTax - m_decPricePerItemExTax

        ' Calculate unit parameters
        If m_blnWeightBased Then
            m_decPricePerUnitExTax = m_decPricePerItemExTax / If(m_decWeightAbs >= 0.001D, m_decWeightAbs, 1D)
            m_decPricePerUnitIncTax = m_decPricePerItemIncTax / If(m_decWeightAbs >= 0.001D, m_decWeightAbs, 1D)
            m_decTaxPerUnit = m_decPricePerUnitIncTax - m_decPricePerUnitExTax
        Else
            m_decPricePerUnitExTax = m_decPricePerItemExTax
            m_decPricePerUnitIncTax = m_decPricePerItemIncTax
            m_decTaxPerUnit = m_decPricePerUnitIncTax - m_decPricePerUnitExTax
        End If

        ' Calculate line parameters
        If m_blnWeightBased Then
            m_decPricePerLineExTax = m_decPricePerItemExTax * Math.Sign(m_decWeight)
            m_decPricePerLineIncTax = RoundMoneyToWholeCents(m_decPricePerItemIncTax * Math.Sign(m_decWeight))
            m_decTaxPerLine = RoundMoneyToWholeCents(m_decPricePerLineIncTax - m_decPricePerLineExTax)
        Else
            m_decPricePerLineExTax = m_decPricePerItemExTax * m_intQuantity
            m_decPricePerLineIncTax = RoundMoneyToWholeCents(m_decPricePerItemIncTax * m_intQuantity)
            m_decTaxPerLine = RoundMoneyToWholeCents(m_decPricePerLineIncTax - m_decPricePerLineExTax)
        End If

    End Sub
    ''' <summary>
    ''' Taxable at rate 0.15, unit ex 10.00 gives unit inc 11.50 and tax per unit 1.50; at weight
    ''' 2.5 the item is 25.00 ex and 28.75 inc.
    ''' </summary>
    Private Sub UpdateFromPricePerUnitExTax()

        ' Must be called before updating item parameters
        m_intPricingSource = 2 ' Implicitly allow PricePerItemExTax for accuracy

        ' Calculate unit parameters
        m_decPricePerUnitIncTax = m_decPricePerUnitExTax * If(m_blnTaxable, 1 + TaxRate, 1D)
        m_decTaxPerUnit = m_decPricePerUnitIncTax - m_decPricePerUnitExTax

        ' Calculate item parameters
        If m_blnWeightBased Then
            m_decPricePerItemExTax = m_decPricePerUnitExTax * m_decWeightAbs
            m_decPricePerItemIncTax = m_decPricePerUnitIncTax * m_decWeightAbs
            m_decTaxPerItem = m_decPricePerItemIncTax - m_decPricePerItemExTax
        Else
            m_decPricePerItemExTax = m_decPricePerUnitExTax
            m_decPricePerItemIncTax = m_decPricePerUnitIncTax
            m_decTaxPerItem = m_decPricePerItemIncTax - m_decPricePerItemExTax
        End If

        ' Calculate line parameters
        If m_blnWeightBased Then
            ' Line prices use the signed weight and item prices the absolute weight, so weight
            ' -2.5 at unit ex 10.00 gives item ex 25.00 but line ex -25.00.
            m_decPricePerLineExTax = m_decPricePerUnitExTax * m_decWeight
            m_decPricePerLineIncTax = RoundMoneyToWholeCents(m_decPricePerUnitIncTax * m_decWeight)
            m_decTaxPerLine = RoundMoneyToWholeCents(m_decPricePerLineIncTax - m_decPricePerLineExTax)
        Else
            ' Quantity 3 at unit ex 10.00 and rate 0.15 gives line ex 30.00, line inc 34.50 before
            ' RoundMoneyToWholeCents, and tax 4.50.
            m_decPricePerLineExTax = m_decPricePerUnitExTax * m_intQuantity
            m_decPricePerLineIncTax = RoundMoneyToWholeCents(m_decPricePerUnitIncTax * m_intQuantity)
            m_decTaxPerLine = RoundMoneyToWholeCents(m_decPricePerLineIncTax - m_decPricePerLineExTax)
        End If

    End Sub
    ''' <summary>
    ''' Unit inc 11.50 at rate 0.15 backs out to unit ex 10.00; the item and line steps then match
    ''' the ex-tax unit path.
    ''' </summary>
    Private Sub UpdateFromPricePerUnitIncTax()

        ' Must be called before updating item parameters
        m_intPricingSource = 3 ' Implicitly allow PricePerItemIncTax for accuracy

        ' Calculate unit parameters
        m_decPricePerUnitExTax = m_decPricePerUnitIncTax / If(m_blnTaxable, 1 + TaxRate, 1D)
        m_decTaxPerUnit = m_decPricePerUnitIncTax - m_decPricePerUnitExTax

        ' Calculate item parameters
        If m_blnWeightBased Then
            m_decPricePerItemExTax = m_decPricePerUnitExTax * m_decWeightAbs
            m_decPricePerItemIncTax = m_decPricePerUnitIncTax * m_decWeightAbs
            m_decTaxPerItem = m_decPricePerItemIncTax - m_decPricePerItemExTax
        Else
            m_decPricePerItemExTax = m_decPricePerUnitExTax
            m_decPricePerItemIncTax = m_decPricePerUnitIncTax
            m_decTaxPerItem = m_decPricePerItemIncTax - m_decPricePerItemExTax
        End If

        ' Calculate line parameters
        If m_blnWeightBased Then
            m_decPricePerLineExTax = m_decPricePerUnitExTax * m_decWeight
            m_decPricePerLineIncTax = RoundMoneyToWholeCents(m_decPricePerUnitIncTax * m_decWeight)
            m_decTaxPerLine = RoundMoneyToWholeCents(m_decPricePerLineIncTax - m_decPricePerLineExTax)
        Else
            m_decPricePerLineExTax = m_decPricePerUnitExTax * m_intQuantity
            m_decPricePerLineIncTax = RoundMoneyToWholeCents(m_decPricePerUnitIncTax * m_intQuantity)
            m_decTaxPerLine = RoundMoneyToWholeCents(m_decPricePerLineIncTax - m_decPricePerLineExTax)
        End If

    End Sub
    ''' <summary>
    ''' Works from the line down: tax is applied at line level first, then unit and item prices come
    ''' from dividing the line totals.
    ''' </summary>
    Private Sub UpdateFromPricePerLineExTax()

        ' Must be called before updating item parameters
        m_intPricingSource = 4

        ' Calculate line parameters
        m_decPricePerLineIncTax = RoundMoneyToWholeCents(m_decPricePerLineExTax * If(m_blnTaxable, 1 + TaxRate, 1D))
        m_decTaxPerLine = RoundMoneyToWholeCents(m_decPricePerLineIncTax - m_decPricePerLineExTax)

        ' Calculate unit parameters
        If m_blnWeightBased Then
            ' Divides by the signed weight, so line ex -25.00 at weight -2.5 gives unit ex 10.00.
            ' When the absolute weight is under 0.001 the divisor is 1 and the unit price equals
            ' the line total.
            m_decPricePerUnitExTax = m_decPricePerLineExTax / If(m_decWeightAbs >= 0.001D, m_decWeight, 1D)
            m_decPricePerUnitIncTax = m_decPricePerLineIncTax / If(m_decWeightAbs >= 0.001D, m_decWeight, 1D)
        Else
            ' Quantity must be non-zero here, since Decimal division by zero throws; a line of
            ' 34.50 inc tax over quantity 3 gives unit inc 11.50.
            m_decPricePerUnitExTax = m_decPricePerLineExTax / m_intQuantity
            m_decPricePerUnitIncTax = m_decPricePerLineIncTax / m_intQuantity
        End If
        m_decTaxPerUnit = m_decPricePerUnitIncTax - m_decPricePerUnitExTax

        ' Calculate item parameters
        If m_blnWeightBased Then
            ' Removes the weight's sign, so -25.00 at weight -2.5 gives item ex 25.00, and a zero
            ' weight makes the item prices 0.
            m_decPricePerItemExTax = m_decPricePerLineExTax * Math.Sign(m_decWeight)
            m_decPricePerItemIncTax = m_decPricePerLineIncTax * Math.Sign(m_decWeight)
            m_decTaxPerItem = m_decPricePerItemIncTax - m_decPricePerItemExTax
        Else
            m_decPricePerItemExTax = m_decPricePerLineExTax / m_intQuantity
            m_decPricePerItemIncTax = m_decPricePerLineIncTax / m_intQuantity
            m_decTaxPerItem = m_decPricePerItemIncTax - m_decPricePerItemExTax
        End If

    End Sub
    ''' <summary>
    ''' The setter has already passed the entered total through RoundMoneyToWholeCents. Line ex tax
    ''' is backed out unrounded, so 34.50 at rate 0.15 gives 30.00 but 10.00 gives 8.6956..., and
    ''' only TaxPerLine is rounded here.
    ''' </summary>
    Private Sub UpdateFromPricePerLineIncTax()

        ' Must be called before updating item parameters
        m_intPricingSource = 5

        ' Calculate line parameters
        m_decPricePerLineExTax = m_decPricePerLineIncTax / If(m_blnTaxable, 1 + TaxRate, 1D)
        m_decTaxPerLine = RoundMoneyToWholeCents(m_decPricePerLineIncTax - m_decPricePerLineExTax)

        ' Calculate unit parameters
        If m_blnWeightBased Then
            m_decPricePerUnitExTax = m_decPricePerLineExTax / If(m_decWeightAbs >= 0.001D, m_decWeight, 1D)
            m_decPricePerUnitIncTax = m_decPricePerLineIncTax / If(m_decWeightAbs >= 0.001D, m_decWeight, 1D)
        Else
            m_decPricePerUnitExTax = m_decPricePerLineExTax / m_intQuantity
            m_decPricePerUnitIncTax = m_decPricePerLineIncTax / m_intQuantity
        End If
        m_decTaxPerUnit = m_decPricePerUnitIncTax - m_decPricePerUnitExTax

        ' Calculate item parameters
        If m_blnWeightBased Then
            m_decPricePerItemExTax = m_decPricePerLineExTax * Math.Sign(m_decWeight)
            m_decPricePerItemIncTax = m_decPricePerLineIncTax * Math.Sign(m_decWeight)
            m_decTaxPerItem = m_decPricePerItemIncTax - m_decPricePerItemExTax
        Else
            m_decPricePerItemExTax = m_decPricePerLineExTax / m_intQuantity
            m_decPricePerItemIncTax = m_decPricePerLineIncTax / m_intQuantity
            m_decTaxPerItem = m_decPricePerItemIncTax - m_decPricePerItemExTax
        End If

    End Sub

#End Region

End Class
