' Represents one sale as an observable record that can be created, loaded from and saved to the
' Sales table, with its SaleLineCollection held alongside. Every public setter goes through
' SetValue, which marks the sale dirty and raises PropertyChanged, while the database loaders and
' the Create factory write fields directly so no events fire. Totals, markdown and discount are
' not read from the database but recomputed by UpdateTotals from the lines and the cached discount
' type, whenever the lines ask for it, the discount changes, or a load or save runs. Save chooses
' insert or update from IsNew and IsDirty, then saves the lines under the sale ID and calls
' AcceptChanges. Load and LoadShift close their reader before loading each sale's lines on the
' same connection.
Imports System.ComponentModel
Imports System.Xml.Linq

<Bindable(True, BindingDirection.TwoWay)>
Public Class Sale

    Implements INotifyPropertyChanged
    Implements IComponent

    ''' <summary>
    ''' These line events are re-raised by the handlers below with the collection's own sender and
    ''' arguments, so subscribers see the collection, not this sale, as sender.
    ''' </summary>
    Public Event ItemAdded(sender As Object, e As SaleLineAddedEventArgs)
    Public Event ItemUpdated(sender As Object, e As SaleLineUpdatedEventArgs)
    Public Event ItemDeleting(sender As Object, e As SaleLineDeleteEventArgs)
    Public Event ItemDeleted(sender As Object, e As SaleLineDeleteEventArgs)
    Public Event ListCleared(sender As Object, e As EventArgs)

#Region "Variables"

    Private m_lngSaleID As Long
    Private m_dSaleDateTime As Date
    Private m_intOperatorCode As Integer
    Private m_lngCustomerID As Long
    Private m_decMoneyReceived As Decimal
    Private m_intDiscountReasonID As Integer
    Private m_intDiscountTypeID As Integer
    ''' <summary>
    ''' Resolved from Cache.DiscountTypesByID by UpdateDiscount; ApplyDiscount reads its percentage,
    ''' and Nothing here means no discount is applied.
    ''' </summary>
    Private m_dtDiscountType As DbPcsDiscountType
    ''' <summary>
    ''' Not an independent input in practice: UpdateTotals overwrites it with TotalIncTax minus
    ''' GrandTotalIncTax.
    ''' </summary>
    Private m_decDiscount As Decimal
    Private m_strInvoiceNumber As String
    Private m_decMarkDown As Decimal
    Private m_strComputerName As String
    Private m_lngShiftID As Long
    Private m_strHoldComment As String
    Private m_blnHold As Boolean
    Private m_strPostcode As String
    Private m_blnComplete As Boolean
    Private m_strInTender As String
    Private m_strNotes As String

    ''' <summary>
    ''' Nullable fields hold no value until set; Save writes them as SQL NULL in that case.
    ''' </summary>
    Private m_dInTenderTimestamp As Date?
    Private m_gTableID As Guid?
    Private m_gLoyaltyCardID As Guid?

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive the collection's events, including
    ''' RecalculateNeeded, which drives UpdateTotals.
    ''' </summary>
    Private WithEvents m_slcLines As New SaleLineCollection

    ''' <summary>
    ''' Total* fields are the plain sums of the lines' display totals, before any sale discount.
    ''' </summary>
    Private m_decTotalIncTax As Decimal
    Private m_decTotalExTax As Decimal
    Private m_decTotalTax As Decimal
    ''' <summary>
    ''' GrandTotal* fields are the sums after the sale discount has been applied line by line,
    ''' skipping lines that are exempt from discount.
    ''' </summary>
    Private m_decGrandTotalIncTax As Decimal
    Private m_decGrandTotalExTax As Decimal
    Private m_decGrandTotalTax As Decimal

    ''' <summary>
    ''' Set by SetValue on any real change and cleared by AcceptChanges; Save only runs the UPDATE
    ''' when this is set and the sale is not new.
    ''' </summary>
    Private m_blnIsDirty As Boolean
    ''' <summary>
    ''' True for sales built with the public constructor or reset by Clear; stays False for sales
    ''' built from a data reader, so Save picks INSERT or UPDATE from it.
    ''' </summary>
    Private m_blnIsNew As Boolean

#End Region

#Region "Properties"

#Region "Basic Fields"

    Public Property SaleID As Long
        Get
            Return m_lngSaleID
        End Get

        Set(ByVal value As Long)
            SetValue(m_lngSaleID, value, "SaleID")
        End Set
    End Property

    Public Property SaleDateTime As Date
        Get
            Return m_dSaleDateTime
        End Get
        Set(value As Date)
            SetValue(m_dSaleDateTime, value, "SaleDateTime")
        End Set
    End Property

    Public Property OperatorCode As Integer
        Get
            Return m_intOperatorCode
        End Get

        Set(ByVal value As Integer)
            SetValue(m_intOperatorCode, value, "OperatorCode")
        End Set
    End Property

    Public Property CustomerID As Long
        Get
            Return m_lngCustomerID
        End Get

        Set(ByVal value As Long)
            SetValue(m_lngCustomerID, value, "CustomerID")
        End Set
    End Property
    Public Property MoneyReceived As Decimal
        Get
            Return m_decMoneyReceived
        End Get

        Set(ByVal value As Decimal)
            SetValue(m_decMoneyReceived, value, "MoneyReceived")
        End Set
    End Property

    Public Property DiscountReasonID As Integer
        Get
            Return m_intDiscountReasonID
        End Get

        Set(ByVal value As Integer)
            SetValue(m_intDiscountReasonID, value, "DiscountReasonID")
        End Set
    End Property

    Public Property DiscountTypeID As Integer
        Get
            Return m_intDiscountTypeID
        End Get

        Set(ByVal value As Integer)
            ' The discount type must be resolved before totals are recalculated, because
            ' ApplyDiscount reads m_dtDiscountType during UpdateTotals.
            If SetValue(m_intDiscountTypeID, value, "DiscountTypeID") Then
                UpdateDiscount()
                UpdateTotals()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The private setter compares by reference and calls NotifyChanged directly, so changing the
    ''' type raises PropertyChanged without marking the sale dirty.
    ''' </summary>
    Public Property DiscountType As DbPcsDiscountType
        Get
            Return m_dtDiscountType
        End Get
        Private Set(value As DbPcsDiscountType)
            If m_dtDiscountType IsNot value Then
                m_dtDiscountType = value
                Me.NotifyChanged("DiscountType")
            End If
        End Set
    End Property

    Public Property Discount As Decimal
        Get
            Return m_decDiscount
        End Get

        Set(ByVal value As Decimal)
            ' UpdateTotals ends by assigning Discount again; if that value differs, this setter
            ' runs UpdateTotals a second time, which yields the same value, so SetValue returns
            ' False and the loop stops.
            If SetValue(m_decDiscount, value, "Discount") Then UpdateTotals()
        End Set
    End Property

    Public Property InvoiceNumber As String
        Get
            Return m_strInvoiceNumber
        End Get

        Set(ByVal value As String)
            SetValue(m_strInvoiceNumber, value, "InvoiceNumber")
        End Set
    End Property

    ''' <summary>
    ''' Only UpdateTotals, Clear and the loaders change this; it is the sum of per-line price
    ''' reductions.
    ''' </summary>
    Public Property Markdown As Decimal
        Get
            Return m_decMarkDown
        End Get
        Private Set(value As Decimal)
            SetValue(m_decMarkDown, value, "Markdown")
        End Set
    End Property

    Public Property ComputerName As String
        Get
            Return m_strComputerName
        End Get

        Set(ByVal value As String)
            SetValue(m_strComputerName, value, "ComputerName")
        End Set
    End Property

    Public Property ShiftID As Long
        Get
            Return m_lngShiftID
        End Get

        Set(ByVal value As Long)
            SetValue(m_lngShiftID, value, "ShiftID")
        End Set
    End Property

    Public Property HoldComment As String
        Get
            Return m_strHoldComment
        End Get

        Set(ByVal value As String)
            SetValue(m_strHoldComment, value, "HoldComment")
        End Set
    End Property

    Public Property Hold As Boolean
        Get
            Return m_blnHold
        End Get

        Set(ByVal value As Boolean)
            SetValue(m_blnHold, value, "Hold")
        End Set
    End Property

    Public Property Postcode As String
        Get
            Return m_strPostcode
        End Get

        Set(ByVal value As String)
            SetValue(m_strPostcode, value, "Postcode")
        End Set
    End Property

    Public Property Complete As Boolean
        Get
            Return m_blnComplete
        End Get

        Set(ByVal value As Boolean)
            SetValue(m_blnComplete, value, "Complete")
        End Set
    End Property

    Public Property InTender As String
        Get
            Return m_strInTender
        End Get

        Set(ByVal value As String)
            SetValue(m_strInTender, value, "InTender")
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

    Public Property InTenderTimestamp As Date?
        Get
            Return m_dInTenderTimestamp
        End Get

        Set(ByVal value As Date?)
            SetValue(m_dInTenderTimestamp, value, "InTenderTimestamp")
        End Set
    End Property

    Public Property TableID As Guid?
        Get
            Return m_gTableID
        End Get
        Set(ByVal value As Guid?)
            SetValue(m_gTableID, value, "TableID")
        End Set
    End Property

    Public Property LoyaltyCardID As Guid?
        Get
            Return m_gLoyaltyCardID
        End Get
        Set(ByVal value As Guid?)
            SetValue(m_gLoyaltyCardID, value, "LoyaltyCardID")
        End Set
    End Property

#End Region

#Region "Total Fields"

    ''' <summary>
    ''' These totals have private setters, so they change only through UpdateTotals and Clear-free
    ''' paths; each assignment still raises PropertyChanged.
    ''' </summary>
    Public Property TotalIncTax As Decimal
        Get
            Return m_decTotalIncTax
        End Get
        Private Set(ByVal value As Decimal)
            SetValue(m_decTotalIncTax, value, "TotalIncTax")
        End Set
    End Property

    Public Property TotalExTax As Decimal
        Get
            Return m_decTotalExTax
        End Get
        Private Set(ByVal value As Decimal)
            SetValue(m_decTotalExTax, value, "TotalExTax")
        End Set
    End Property

    Public Property TotalTax As Decimal
        Get
            Return m_decTotalTax
        End Get
        Private Set(ByVal value As Decimal)
            SetValue(m_decTotalTax, value, "TotalTax")
        End Set
    End Property

    ''' <summary>
    ''' GrandTotalIncTax is what ToString shows and what Save sends for the fldSaleGrandTotalEx
    ''' parameter.
    ''' </summary>
    Public Property GrandTotalIncTax As Decimal
        Get
            Return m_decGrandTotalIncTax
        End Get
        Private Set(ByVal value As Decimal)
            SetValue(m_decGrandTotalIncTax, value, "GrandTotalIncTax")
        End Set
    End Property

    Public Property GrandTotalExTax As Decimal
        Get
            Return m_decGrandTotalExTax
        End Get
        Private Set(ByVal value As Decimal)
            SetValue(m_decGrandTotalExTax, value, "GrandTotalExTax")
        End Set
    End Property

    Public Property GrandTotalTax As Decimal
        Get
            Return m_decGrandTotalTax
        End Get
        Private Set(ByVal value As Decimal)
            SetValue(m_decGrandTotalTax, value, "GrandTotalTax")
        End Set
    End Property

#End Region

#Region "Collections"

    ''' <summary>
    ''' Read-only reference to the same collection the sale listens to, so lines added through it
    ''' trigger the forwarded events and recalculation.
    ''' </summary>
    Public ReadOnly Property SaleLines As SaleLineCollection
        Get
            Return m_slcLines
        End Get
    End Property

#End Region

#End Region

#Region "General"

    ''' <summary>
    ''' Private, with its own change check, so it raises PropertyChanged for IsDirty only when the
    ''' flag actually flips.
    ''' </summary>
    Private Property IsDirty As Boolean
        Get
            Return m_blnIsDirty
        End Get

        Set(ByVal value As Boolean)
            If (m_blnIsDirty <> value) Then
                m_blnIsDirty = value
                NotifyChanged("IsDirty")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from property browsers; it can only be set inside the class, by the public
    ''' constructor, AcceptChanges and Clear.
    ''' </summary>
    <Browsable(False)>
    Private Property IsNew As Boolean
        Get
            Return m_blnIsNew
        End Get

        Set(ByVal value As Boolean)
            If (m_blnIsNew <> value) Then
                m_blnIsNew = value
                NotifyChanged("IsNew")
            End If
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Builds an XML snapshot with one child element per listed value, then the discount type and
    ''' the lines; Hold, HoldComment, InTender, InTenderTimestamp, TableID and LoyaltyCardID are not
    ''' written.
    ''' </summary>
    Public Function SerializeToXml(ByVal strElementName As String) As XElement
        Dim xeReturn As XElement
        xeReturn = New XElement(strElementName)

        xeReturn.Add(New XElement("SaleID", SaleID))
        xeReturn.Add(New XElement("SaleDateTime", SaleDateTime))
        xeReturn.Add(New XElement("OperatorCode", OperatorCode))
        xeReturn.Add(New XElement("CustomerID", CustomerID))
        xeReturn.Add(New XElement("MoneyReceived", MoneyReceived))
        xeReturn.Add(New XElement("DiscountReasonID", DiscountReasonID))
        xeReturn.Add(New XElement("DiscountTypeID", DiscountTypeID))
        xeReturn.Add(New XElement("Discount", Discount))
        ' A Nothing invoice number gives an empty InvoiceNumber element, since XElement adds no
        ' content for a null value.
        xeReturn.Add(New XElement("InvoiceNumber", InvoiceNumber))
        xeReturn.Add(New XElement("Markdown", Markdown))
        xeReturn.Add(New XElement("ComputerName", ComputerName))
        xeReturn.Add(New XElement("ShiftID", ShiftID))
        xeReturn.Add(New XElement("Postcode", Postcode))
        xeReturn.Add(New XElement("Complete", Complete))
        xeReturn.Add(New XElement("Notes", Notes))

        xeReturn.Add(New XElement("TotalIncTax", TotalIncTax))
        xeReturn.Add(New XElement("TotalExTax", TotalExTax))
        xeReturn.Add(New XElement("TotalTax", TotalTax))
        xeReturn.Add(New XElement("GrandTotalIncTax", GrandTotalIncTax))
        xeReturn.Add(New XElement("GrandTotalExTax", GrandTotalExTax))
        xeReturn.Add(New XElement("GrandTotalTax", GrandTotalTax))

        ' ToXElement is given the resolved DiscountType object, which may be Nothing when the ID
        ' was not in the cache.
        xeReturn.Add(ToXElement(DiscountType, "DiscountType"))

        ' The lines write themselves under a SaleLines element, with SaleLine passed as the second
        ' name.
        xeReturn.Add(SaleLines.SerializeToXml("SaleLines", "SaleLine"))

        Return xeReturn
    End Function

    ''' <summary>
    ''' A sale made here starts as new, so its first Save inserts a row.
    ''' </summary>
    Public Sub New()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Used only by the loaders; IsNew keeps its default of False because the row already exists.
    ''' </summary>
    Private Sub New(ByVal drReader As SqlClient.SqlDataReader)
        LoadSale(drReader)
    End Sub

#End Region

#Region "Line Collection Handlers"

    ''' <summary>
    ''' Pure pass-through handlers: each re-raises the matching event of this class with the
    ''' original sender and arguments.
    ''' </summary>
    Private Sub m_slcLines_ItemAdded(sender As Object, e As SaleLineAddedEventArgs) Handles m_slcLines.ItemAdded
        RaiseEvent ItemAdded(sender, e)
    End Sub

    Private Sub m_slcLines_ItemDeleted(sender As Object, e As SaleLineDeleteEventArgs) Handles m_slcLines.ItemDeleted
        RaiseEvent ItemDeleted(sender, e)
    End Sub

    Private Sub m_slcLines_ItemDeleting(sender As Object, e As SaleLineDeleteEventArgs) Handles m_slcLines.ItemDeleting
        RaiseEvent ItemDeleting(sender, e)
    End Sub

    Private Sub m_slcLines_ItemUpdated(sender As Object, e As SaleLineUpdatedEventArgs) Handles m_slcLines.ItemUpdated
        RaiseEvent ItemUpdated(sender, e)
    End Sub

    Private Sub m_slcLines_ListCleared(sender As Object, e As EventArgs) Handles m_slcLines.ListCleared
        RaiseEvent ListCleared(sender, e)
    End Sub

#End Region

#Region "Sale Handlers"

    ''' <summary>
    ''' The lines raise this when their amounts change, keeping the sale's totals, markdown and
    ''' discount in step with them.
    ''' </summary>
    Private Sub m_slcLines_RecalculateNeeded(sender As Object, e As EventArgs) Handles m_slcLines.RecalculateNeeded
        UpdateTotals()
    End Sub

    ''' <summary>
    ''' Clears both flags; Save and the loaders call it last, so values set during those steps do
    ''' not leave the sale marked as changed.
    ''' </summary>
    Public Overridable Sub AcceptChanges()
        IsNew = False
        IsDirty = False
    End Sub

#Region "Value Setters"

    ''' <summary>
    ''' Returns True only when the value changed, so callers can chain recalculation on a real
    ''' change. Example: setting Discount from 1.00 to 1.00 returns False and triggers nothing.
    ''' </summary>
    Private Function SetValue(Of T)(ByRef tStore As T, ByVal tValue As T, ByVal strPropertyName As String) As Boolean
        ' Object.Equals treats two Nothing values as equal but Nothing and String.Empty as
        ' different, so swapping those counts as a change.
        If Not Object.Equals(tStore, tValue) Then
            tStore = tValue
            ' IsDirty is set before PropertyChanged fires, so handlers already see the sale as
            ' dirty.
            IsDirty = True
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(strPropertyName))
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Raises PropertyChanged without touching IsDirty; used for values that are not stored columns
    ''' or for the flags themselves.
    ''' </summary>
    Protected Sub NotifyChanged(ByVal strProperty As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(strProperty))
    End Sub

#End Region

#End Region

#Region "Database Loaders"

    ''' <summary>
    ''' Fills fields straight from the current reader row, bypassing SetValue so no events fire and
    ''' the sale is not marked dirty.
    ''' </summary>
    Private Sub LoadSale(ByVal drReader As SqlClient.SqlDataReader)
        ' Columns read without an IsDBNull check are converted directly, so a NULL in any of them
        ' makes the conversion throw.
        m_lngSaleID = drReader.Item("fldSaleID")
        m_dSaleDateTime = drReader.Item("fldSaleDateTime")
        m_intOperatorCode = drReader.Item("fldOperatorCode")
        m_lngCustomerID = drReader.Item("fldCustomerID")
        m_decMoneyReceived = drReader.Item("fldSaleMoneyReceived")
        m_intDiscountReasonID = drReader.Item("fldDiscountResonID")
        m_intDiscountTypeID = drReader.Item("fldDiscountTypeID")
        m_decDiscount = drReader.Item("fldSaleDiscount")
        ' Nullable columns map NULL to Nothing, String.Empty or False as each field expects; Save
        ' reverses the Nothing cases into DBNull.
        m_strInvoiceNumber = If(drReader.IsDBNull(drReader.GetOrdinal("fldSaleInvoiceNumber")), Nothing, drReader.Item("fldSaleInvoiceNumber"))
        m_strComputerName = drReader.Item("fldSaleComputerName")
        m_lngShiftID = drReader.Item("fldSalesShiftID")
        m_strHoldComment = If(drReader.IsDBNull(drReader.GetOrdinal("fldSaleHoldComment")), String.Empty, drReader.Item("fldSaleHoldComment"))
        m_blnHold = If(drReader.IsDBNull(drReader.GetOrdinal("fldSaledHold")), False, drReader.Item("fldSaledHold"))
        m_strPostcode = If(drReader.IsDBNull(drReader.GetOrdinal("fldSalePostcode")), String.Empty, drReader.Item("fldSalePostcode"))
        m_blnComplete = drReader.Item("fldSaleComplete")
        m_strInTender = If(drReader.IsDBNull(drReader.GetOrdinal("fldSaleInTender")), Nothing, drReader.Item("fldSaleInTender"))
        m_strNotes = If(drReader.IsDBNull(drReader.GetOrdinal("SaleNotes")), String.Empty, drReader.Item("SaleNotes"))

        ' The nullable value is built only when the column has data; New Date? gives an empty
        ' value rather than a default date.
        m_dInTenderTimestamp = If(drReader.IsDBNull(drReader.GetOrdinal("SaleInTenderTimestampUtc")), New Date?, CDate(drReader.Item("SaleInTenderTimestampUtc")))

        m_gTableID = If(drReader.IsDBNull(drReader.GetOrdinal("TableID")), New Guid?, CType(drReader.Item("TableID"), Guid))
        m_gLoyaltyCardID = modHelpers.ItemNull(Of Guid)(drReader, "LoyaltyCardID")

        ' Update the taxes, discount, and totals, since the SQL may be out of date
        UpdateDiscount()
        ' In the reader constructor the line collection is still empty at this point, so the
        ' totals come out as zero; Load and LoadShift recalculate after loading the lines.
        UpdateTotals()
    End Sub

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Looks the current DiscountTypeID up in the shared cache; an ID missing from it, including
    ''' zero after Clear, leaves DiscountType as Nothing and so no discount applies.
    ''' </summary>
    Private Sub UpdateDiscount()
        If Cache.DiscountTypesByID.ContainsKey(m_intDiscountTypeID) Then
            DiscountType = Cache.DiscountTypesByID(m_intDiscountTypeID)
        Else
            DiscountType = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds all totals from scratch: every total and Markdown is zeroed, each line's display
    ''' totals are added in, and Discount is derived at the end. Each assignment goes through a
    ''' private setter, so intermediate sums raise PropertyChanged too.
    ''' </summary>
    Private Sub UpdateTotals()
        TotalIncTax = 0
        TotalExTax = 0
        TotalTax = 0
        GrandTotalIncTax = 0
        GrandTotalExTax = 0
        GrandTotalTax = 0
        Markdown = 0

        TotalIncTax = 0
        ' With no lines every total stays at zero and Discount becomes 0.
        For Each slLine As SaleLine In m_slcLines

            Dim decLineTotalIncTax = slLine.DisplayLineTotalIncTax
            Dim decLineTotalExTax = slLine.DisplayLineTotalExTax
            Dim decLineTotalTax = slLine.DisplayLineTotalTax

            'global config from live stream to not discount markdow products
            Dim decDisplayLineGrandTotalIncTax As Decimal
            Dim decDisplayLineGrandTotalExTax As Decimal
            Dim decDisplayLineGrandTotalTax As Decimal
            ' A line keeps its full price in the grand totals when it is marked down, a price
            ' break or a kit and the matching Config switch is on, when its barcode is the default
            ' sale account product, or when it is a surcharge row.
            If (Config.NoDiscountOnMarkdowns AndAlso slLine.IsMarkedDown) OrElse
                (Config.NoDiscountOnPriceBreak AndAlso slLine.IsPriceBreak) OrElse
                (Config.NoDiscountOnKits AndAlso slLine.IsKit) OrElse
                (slLine.Barcode = Config.DefaultSaleAccountProduct) OrElse
                (slLine.IsSurchargeRow = True) Then
                decDisplayLineGrandTotalIncTax = slLine.DisplayLineTotalIncTax
                decDisplayLineGrandTotalExTax = slLine.DisplayLineTotalExTax
                decDisplayLineGrandTotalTax = slLine.DisplayLineTotalTax
            Else
                ' Each of the three amounts is discounted and rounded separately. Example: with a
                ' percentage of 0.10, a line of 10.00 inc tax, 8.00 ex tax and 2.00 tax
                ' contributes 9.00, 7.20 and 1.80.
                decDisplayLineGrandTotalIncTax = RoundMoneyToWholeCents(ApplyDiscount(slLine.DisplayLineTotalIncTax))
                decDisplayLineGrandTotalExTax = RoundMoneyToWholeCents(ApplyDiscount(slLine.DisplayLineTotalExTax))
                decDisplayLineGrandTotalTax = RoundMoneyToWholeCents(ApplyDiscount(slLine.DisplayLineTotalTax))
            End If
            'calculates markdown line
            Dim decLineReduction As Decimal = RoundMoneyToWholeCents((slLine.OrigPricePerItemIncTax - slLine.PricePerItemIncTax) * slLine.Quantity)

            ' Add the sale line totals to the overall sale totals
            TotalIncTax += decLineTotalIncTax
            TotalExTax += decLineTotalExTax
            TotalTax += decLineTotalTax

            ' Grand totals accumulate the discounted or exempt amounts chosen above.
            GrandTotalIncTax += decDisplayLineGrandTotalIncTax
            GrandTotalExTax += decDisplayLineGrandTotalExTax
            GrandTotalTax += decDisplayLineGrandTotalTax
            ' The reduction is taken per line from (OrigPricePerItemIncTax - PricePerItemIncTax) *
            ' Quantity, rounded to cents. Example: 5.00 was cut to 4.00 with 3 items, which adds
            ' 3.00.
            Markdown += decLineReduction

        Next

        ' The discount is whatever the grand total lost against the plain total. Example: a 10.00
        ' line discounted to 9.00 gives Discount 1.00, and exempt lines add nothing to it.
        Discount = TotalIncTax - GrandTotalIncTax
    End Sub

    ''' <summary>
    ''' Subtracts total times the percentage, so a stored value of 0.10 removes a tenth; a missing
    ''' percentage counts as zero and a missing discount type leaves the total unchanged.
    ''' </summary>
    Public Function ApplyDiscount(decTotal As Decimal) As Decimal
        If m_dtDiscountType IsNot Nothing Then
            Return decTotal - (decTotal * m_dtDiscountType.fldDiscountTypePercentage.GetValueOrDefault)
        Else
            Return decTotal
        End If
    End Function

#End Region

#Region "INotifyPropertyChanged"

    ''' <summary>
    ''' Raised by SetValue and NotifyChanged with the property name, which binding clients use to
    ''' refresh a single value.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

#End Region

#Region "IDisposable"

    ''' <summary>
    ''' Site and Disposed satisfy IComponent so the sale can take part in component containers; Site
    ''' is only stored here.
    ''' </summary>
    Public Event Disposed As EventHandler Implements IComponent.Disposed

    Public Property Site As ISite Implements IComponent.Site

    Private m_blnDisposed As Boolean

    ''' <summary>
    ''' The flag makes Disposed fire at most once, however many times Dispose is called.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(blnDisposing As Boolean)
        If Not m_blnDisposed Then
            m_blnDisposed = True
            RaiseEvent Disposed(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' The public Dispose delegates to the overridable overload, so subclasses can extend disposal.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "SQL"

    ''' <summary>
    ''' Each SQL builder returns a command with typed parameters but no values; the caller fills
    ''' every parameter by name before executing.
    ''' </summary>
    Private Shared Function CreateSaleSelect(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim scReturn As SqlClient.SqlCommand

        Dim sQuery As String
        sQuery = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], " &
                 "[fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], " &
                 "[fldSaleTaxTotal], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID] " &
                 "FROM [Sales] " &
                 "WHERE [fldSaleID] = @fldSaleID"

        ' When the connection has a pending local transaction, SqlClient requires each command to
        ' carry it, so the transaction is attached whenever one is given.
        If stTransaction IsNot Nothing Then
            scReturn = New SqlClient.SqlCommand(sQuery, scConnection, stTransaction)
        Else
            scReturn = New SqlClient.SqlCommand(sQuery, scConnection)
        End If
        With scReturn.Parameters
            ' The select matches one row by its ID; Load reads at most that row.
            .Add("@fldSaleID", SqlDbType.BigInt)
        End With

        Return scReturn
    End Function

    Private Shared Function CreateSaleShiftSelect(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim scReturn As SqlClient.SqlCommand

        Dim sQuery As String
        sQuery = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], " &
                 "[fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], " &
                 "[fldSaleTaxTotal], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID] " &
                 "FROM [Sales] " &
                 "WHERE [fldSalesShiftID] = @fldSalesShiftID"

        If stTransaction IsNot Nothing Then
            scReturn = New SqlClient.SqlCommand(sQuery, scConnection, stTransaction)
        Else
            scReturn = New SqlClient.SqlCommand(sQuery, scConnection)
        End If

        With scReturn.Parameters
            .Add("@fldSalesShiftID", SqlDbType.BigInt)
        End With

        Return scReturn
    End Function

    Private Shared Function CreateSaleInsert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim scReturn As SqlClient.SqlCommand

        Dim sQuery As String
        ' The trailing SELECT SCOPE_IDENTITY() returns the identity generated by this insert,
        ' which Save reads back with ExecuteScalar as the new SaleID.
        sQuery = "INSERT INTO [Sales] ([fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], " &
                 "[fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], " &
                 "[fldSaleTaxTotal], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID]) " &
                 "VALUES (@fldSaleDateTime, @fldOperatorCode, @fldCustomerID, @fldSaleMoneyReceived, @fldDiscountResonID, @fldDiscountTypeID, @fldSaleDiscount, @fldSaleInvoiceNumber, " &
                 "@fldSaleMarkDown, @fldSaleComputerName, @fldSalesShiftID, @fldSaleGrandTotalEx, @fldSaleHoldComment, @fldSaledHold, @fldSalePostcode, @fldSaleComplete, @fldSaleInTender, " &
                 "@fldSaleTaxTotal, @SaleNotes, @SaleInTenderTimestampUtc, @TableID, @LoyaltyCardID); " &
                 "SELECT SCOPE_IDENTITY();"

        If stTransaction IsNot Nothing Then
            scReturn = New SqlClient.SqlCommand(sQuery, scConnection, stTransaction)
        Else
            scReturn = New SqlClient.SqlCommand(sQuery, scConnection)
        End If
        ' The insert omits fldSaleID, since the database generates it; the update builder below
        ' adds it for its WHERE clause.
        With scReturn.Parameters
            .Add("@fldSaleDateTime", SqlDbType.DateTime)
            .Add("@fldOperatorCode", SqlDbType.SmallInt)
            .Add("@fldCustomerID", SqlDbType.BigInt)
            .Add("@fldSaleMoneyReceived", SqlDbType.Money)
            .Add("@fldDiscountResonID", SqlDbType.BigInt)
            .Add("@fldDiscountTypeID", SqlDbType.BigInt)
            .Add("@fldSaleDiscount", SqlDbType.Money)
            .Add("@fldSaleInvoiceNumber", SqlDbType.VarChar)
            .Add("@fldSaleMarkDown", SqlDbType.Money)
            .Add("@fldSaleComputerName", SqlDbType.VarChar)
            .Add("@fldSalesShiftID", SqlDbType.BigInt)
            .Add("@fldSaleGrandTotalEx", SqlDbType.Money)
            .Add("@fldSaleHoldComment", SqlDbType.VarChar)
            .Add("@fldSaledHold", SqlDbType.Bit)
            .Add("@fldSalePostcode", SqlDbType.VarChar)
            .Add("@fldSaleComplete", SqlDbType.Bit)
            .Add("@fldSaleInTender", SqlDbType.VarChar)
            .Add("@fldSaleTaxTotal", SqlDbType.Money)
            .Add("@SaleNotes", SqlDbType.VarChar)
            .Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2)
            .Add("@TableID", SqlDbType.UniqueIdentifier)
            .Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier)
        End With

        Return scReturn
    End Function

    Private Shared Function CreateSaleUpdate(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim scReturn As SqlClient.SqlCommand

        Dim sQuery As String
        sQuery = "UPDATE [Sales] " &
                 "SET [fldSaleDateTime] = @fldSaleDateTime, [fldOperatorCode] = @fldOperatorCode, [fldCustomerID] = @fldCustomerID, [fldSaleMoneyReceived] = @fldSaleMoneyReceived, [fldDiscountResonID] = @fldDiscountResonID, [fldDiscountTypeID] = @fldDiscountTypeID, [fldSaleDiscount] = @fldSaleDiscount, [fldSaleInvoiceNumber] = @fldSaleInvoiceNumber, " &
                 "[fldSaleMarkDown] = @fldSaleMarkDown, [fldSaleComputerName] = @fldSaleComputerName, [fldSalesShiftID] = @fldSalesShiftID, [fldSaleGrandTotalEx] = @fldSaleGrandTotalEx, [fldSaleHoldComment] = @fldSaleHoldComment, [fldSaledHold] = @fldSaledHold, [fldSalePostcode] = @fldSalePostcode, [fldSaleComplete] = @fldSaleComplete, [fldSaleInTender] = @fldSaleInTender, " &
                 "[fldSaleTaxTotal] = @fldSaleTaxTotal, [SaleNotes] = @SaleNotes, [SaleInTenderTimestampUtc] = @SaleInTenderTimestampUtc, [TableID] = @TableID, [LoyaltyCardID] = @LoyaltyCardID " &
                 "WHERE [fldSaleID] = @fldSaleID;"

        If stTransaction IsNot Nothing Then
            scReturn = New SqlClient.SqlCommand(sQuery, scConnection, stTransaction)
        Else
            scReturn = New SqlClient.SqlCommand(sQuery, scConnection)
        End If
        With scReturn.Parameters
            .Add("@fldSaleID", SqlDbType.BigInt)
            .Add("@fldSaleDateTime", SqlDbType.DateTime)
            .Add("@fldOperatorCode", SqlDbType.SmallInt)
            .Add("@fldCustomerID", SqlDbType.BigInt)
            .Add("@fldSaleMoneyReceived", SqlDbType.Money)
            .Add("@fldDiscountResonID", SqlDbType.BigInt)
            .Add("@fldDiscountTypeID", SqlDbType.BigInt)
            .Add("@fldSaleDiscount", SqlDbType.Money)
            .Add("@fldSaleInvoiceNumber", SqlDbType.VarChar)
            .Add("@fldSaleMarkDown", SqlDbType.Money)
            .Add("@fldSaleComputerName", SqlDbType.VarChar)
            .Add("@fldSalesShiftID", SqlDbType.BigInt)
            .Add("@fldSaleGrandTotalEx", SqlDbType.Money)
            .Add("@fldSaleHoldComment", SqlDbType.VarChar)
            .Add("@fldSaledHold", SqlDbType.Bit)
            .Add("@fldSalePostcode", SqlDbType.VarChar)
            .Add("@fldSaleComplete", SqlDbType.Bit)
            .Add("@fldSaleInTender", SqlDbType.VarChar)
            .Add("@fldSaleTaxTotal", SqlDbType.Money)
            .Add("@SaleNotes", SqlDbType.VarChar)
            .Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2)
            .Add("@TableID", SqlDbType.UniqueIdentifier)
            .Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier)
        End With

        Return scReturn
    End Function

    ''' <summary>
    ''' Removes only the sale row; Delete removes its lines first.
    ''' </summary>
    Private Shared Function CreateSaleDelete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand

        Dim sQuery As String
        sQuery = "DELETE FROM [Sales] " &
                 "WHERE [fldSaleID] = @fldSaleID;"

        Dim scReturn As SqlClient.SqlCommand
        If stTransaction IsNot Nothing Then
            scReturn = New SqlClient.SqlCommand(sQuery, scConnection, stTransaction)
        Else
            scReturn = New SqlClient.SqlCommand(sQuery, scConnection)
        End If
        With scReturn.Parameters
            .Add("@fldSaleID", SqlDbType.BigInt)
        End With

        Return scReturn
    End Function

    ''' <summary>
    ''' Builds a new, unsaved sale with fields set directly, so no PropertyChanged is raised and
    ''' IsDirty stays False, while IsNew is True from the constructor.
    ''' </summary>
    Public Shared Function Create(ByVal lngCustomerID As Long, ByVal lngDiscountTypeID As Long, ByVal lngDiscountReasonID As Long, ByVal strPostcode As String) As Sale
        Dim newSale As New Sale With {
            .m_lngSaleID = 0,
            .m_dSaleDateTime = DateTime.Now,
            .m_intOperatorCode = g_intOperatorCode,
            .m_lngCustomerID = lngCustomerID}

        With newSale
            .m_decMoneyReceived = Nothing
            .m_intDiscountReasonID = lngDiscountReasonID
            .m_intDiscountTypeID = lngDiscountTypeID
            .m_decDiscount = Nothing
            .m_strInvoiceNumber = Nothing
            .m_decMarkDown = Nothing
            ' The machine name, operator code and shift come from the environment and globals at
            ' creation time, not from the caller.
            .m_strComputerName = My.Computer.Name
            .m_lngShiftID = g_lngShiftID
            .m_strHoldComment = String.Empty
            .m_blnHold = False
            .m_strPostcode = strPostcode
            .m_blnComplete = False
            .m_strInTender = Nothing
            .m_strNotes = String.Empty
            .m_dInTenderTimestamp = New Date?
            .m_gTableID = New Guid?
            .m_gLoyaltyCardID = New Guid?
        End With
        Return newSale
    End Function

    ''' <summary>
    ''' Opens its own connection for a single load and closes it afterwards; the overload below does
    ''' the work.
    ''' </summary>
    Public Shared Function Load(ByVal lngSaleID As Long) As Sale
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            scConnection.Open()
            Load = Load(lngSaleID, scConnection)
            scConnection.Close()
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing when no row has the ID. The reader is closed before the lines are loaded,
    ''' because SqlClient allows only one open reader per connection unless multiple active result
    ''' sets are enabled.
    ''' </summary>
    Public Shared Function Load(ByVal lngSaleID As Long, ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Sale
        Load = Nothing

        Using scSaleSelect As SqlClient.SqlCommand = CreateSaleSelect(scConnection, stTransaction)

            ' Parameters are filled by name, matching the names set up in CreateSaleSelect.
            scSaleSelect.Parameters("@fldSaleID").Value = lngSaleID

            Using drSale As SqlClient.SqlDataReader = scSaleSelect.ExecuteReader

                Try
                    If drSale.Read Then
                        Load = New Sale(drSale)
                    End If

                Finally
                    drSale.Close()
                End Try

            End Using
        End Using

        ' Lines load with the same connection and transaction, then both the lines and the sale
        ' accept changes so the freshly loaded state counts as saved.
        If Load IsNot Nothing Then
            Load.m_slcLines.Load(lngSaleID, scConnection, stTransaction)
            Load.m_slcLines.AcceptChanges()
            Load.AcceptChanges()

            ' Update the taxes, discount, and totals, since the SQL may be out of date
            Load.UpdateDiscount()
            ' This runs after AcceptChanges, so totals that differ from their zeroed values go
            ' through SetValue and leave IsDirty set again.
            Load.UpdateTotals()
        End If
    End Function

    ''' <summary>
    ''' Loads every sale of a shift; an unknown shift yields an empty list rather than Nothing.
    ''' </summary>
    Public Shared Function LoadShift(ByVal lngShiftID As Long, ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of Sale)
        LoadShift = New List(Of Sale)

        Using scSaleShiftSelect As SqlClient.SqlCommand = CreateSaleShiftSelect(scConnection, stTransaction)

            scSaleShiftSelect.Parameters("@fldSalesShiftID").Value = lngShiftID

            Using drSale As SqlClient.SqlDataReader = scSaleShiftSelect.ExecuteReader

                Try
                    ' All sales are read first and their lines only afterwards, since the reader
                    ' must be closed before other commands use the connection.
                    Do While drSale.Read
                        LoadShift.Add(New Sale(drSale))
                    Loop

                Finally
                    drSale.Close()
                End Try

            End Using
        End Using

        ' Each sale then gets its lines, accepted state and recalculated totals in the same order
        ' as Load.
        For Each slSale In LoadShift
            slSale.m_slcLines.Load(slSale.SaleID, scConnection, stTransaction)
            slSale.m_slcLines.AcceptChanges()
            slSale.AcceptChanges()


            ' Update the taxes, discount, and totals, since the SQL may be out of date
            slSale.UpdateDiscount()
            slSale.UpdateTotals()

        Next

    End Function

    ''' <summary>
    ''' Opens a connection, saves inside a new transaction through the overloads below, and closes
    ''' the connection.
    ''' </summary>
    Public Sub Save()
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            scConnection.Open()
            Save(scConnection)
            scConnection.Close()
        End Using
    End Sub

    Public Sub Save(ByVal scConnection As SqlClient.SqlConnection)
        ' If the inner Save throws, Commit is skipped and disposing the transaction rolls it back,
        ' so the sale row and its lines are written together or not at all.
        Using stTransaction As SqlClient.SqlTransaction = scConnection.BeginTransaction
            Save(scConnection, stTransaction)
            stTransaction.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The caller owns the connection and transaction; this overload never commits.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        ' Totals are recalculated first so the stored markdown, discount and totals match the
        ' lines being saved.
        UpdateTotals()

        ' A new sale is inserted; an existing one is updated only when dirty; otherwise no sale
        ' row is written, but the lines are still saved.
        If IsNew Then
            Using scInsert As SqlClient.SqlCommand = CreateSaleInsert(scConnection, stTransaction)

                scInsert.Parameters("@fldSaleDateTime").Value = m_dSaleDateTime
                scInsert.Parameters("@fldOperatorCode").Value = m_intOperatorCode
                scInsert.Parameters("@fldCustomerID").Value = m_lngCustomerID
                scInsert.Parameters("@fldSaleMoneyReceived").Value = m_decMoneyReceived
                scInsert.Parameters("@fldDiscountResonID").Value = m_intDiscountReasonID
                scInsert.Parameters("@fldDiscountTypeID").Value = m_intDiscountTypeID
                scInsert.Parameters("@fldSaleDiscount").Value = m_decDiscount
                ' Nothing becomes DBNull.Value because SqlClient treats a parameter whose value is
                ' Nothing as not supplied; CObj gives both branches of If the common type Object.
                scInsert.Parameters("@fldSaleInvoiceNumber").Value = If(m_strInvoiceNumber Is Nothing, DBNull.Value, CObj(m_strInvoiceNumber))
                scInsert.Parameters("@fldSaleMarkDown").Value = m_decMarkDown
                scInsert.Parameters("@fldSaleComputerName").Value = m_strComputerName
                scInsert.Parameters("@fldSalesShiftID").Value = m_lngShiftID
                scInsert.Parameters("@fldSaleGrandTotalEx").Value = m_decGrandTotalIncTax
                scInsert.Parameters("@fldSaleHoldComment").Value = m_strHoldComment
                scInsert.Parameters("@fldSaledHold").Value = m_blnHold
                scInsert.Parameters("@fldSalePostcode").Value = If(m_strPostcode Is Nothing, DBNull.Value, CObj(m_strPostcode))
                scInsert.Parameters("@fldSaleComplete").Value = m_blnComplete
                scInsert.Parameters("@fldSaleInTender").Value = If(m_strInTender Is Nothing, DBNull.Value, CObj(m_strInTender))
                scInsert.Parameters("@fldSaleTaxTotal").Value = m_decGrandTotalTax
                scInsert.Parameters("@SaleNotes").Value = m_strNotes
                scInsert.Parameters("@SaleInTenderTimestampUtc").Value = If(m_dInTenderTimestamp.HasValue, m_dInTenderTimestamp.Value, CObj(DBNull.Value))
                scInsert.Parameters("@TableID").Value = If(m_gTableID.HasValue, m_gTableID.Value, CObj(DBNull.Value))
                scInsert.Parameters("@LoyaltyCardID").Value = If(m_gLoyaltyCardID.HasValue, m_gLoyaltyCardID.Value, CObj(DBNull.Value))

                ' Setting SaleID through the property before the lines are saved means they are
                ' saved under the newly generated ID.
                Me.SaleID = scInsert.ExecuteScalar
            End Using

        ElseIf IsDirty Then
            ' The update carries every field, not just changed ones, keyed by the existing SaleID.
            Using scUpdate As SqlClient.SqlCommand = CreateSaleUpdate(scConnection, stTransaction)

                scUpdate.Parameters("@fldSaleID").Value = m_lngSaleID
                scUpdate.Parameters("@fldSaleDateTime").Value = m_dSaleDateTime
                scUpdate.Parameters("@fldOperatorCode").Value = m_intOperatorCode
                scUpdate.Parameters("@fldCustomerID").Value = m_lngCustomerID
                scUpdate.Parameters("@fldSaleMoneyReceived").Value = m_decMoneyReceived
                scUpdate.Parameters("@fldDiscountResonID").Value = m_intDiscountReasonID
                scUpdate.Parameters("@fldDiscountTypeID").Value = m_intDiscountTypeID
                scUpdate.Parameters("@fldSaleDiscount").Value = m_decDiscount
                scUpdate.Parameters("@fldSaleInvoiceNumber").Value = If(m_strInvoiceNumber Is Nothing, DBNull.Value, CObj(m_strInvoiceNumber))
                scUpdate.Parameters("@fldSaleMarkDown").Value = m_decMarkDown
                scUpdate.Parameters("@fldSaleComputerName").Value = m_strComputerName
                scUpdate.Parameters("@fldSalesShiftID").Value = m_lngShiftID
                scUpdate.Parameters("@fldSaleGrandTotalEx").Value = m_decGrandTotalIncTax
                scUpdate.Parameters("@fldSaleHoldComment").Value = m_strHoldComment
                scUpdate.Parameters("@fldSaledHold").Value = m_blnHold
                scUpdate.Parameters("@fldSalePostcode").Value = If(m_strPostcode Is Nothing, DBNull.Value, CObj(m_strPostcode))
                scUpdate.Parameters("@fldSaleComplete").Value = m_blnComplete
                scUpdate.Parameters("@fldSaleInTender").Value = If(m_strInTender Is Nothing, DBNull.Value, CObj(m_strInTender))
                scUpdate.Parameters("@fldSaleTaxTotal").Value = m_decGrandTotalTax
                scUpdate.Parameters("@SaleNotes").Value = m_strNotes
                scUpdate.Parameters("@SaleInTenderTimestampUtc").Value = If(m_dInTenderTimestamp.HasValue, m_dInTenderTimestamp.Value, CObj(DBNull.Value))
                scUpdate.Parameters("@TableID").Value = If(m_gTableID.HasValue, m_gTableID.Value, CObj(DBNull.Value))
                scUpdate.Parameters("@LoyaltyCardID").Value = If(m_gLoyaltyCardID.HasValue, m_gLoyaltyCardID.Value, CObj(DBNull.Value))

                scUpdate.ExecuteNonQuery()
            End Using
        End If

        ' Lines are saved after the sale row so a newly inserted sale already has its ID.
        m_slcLines.Save(m_lngSaleID, scConnection, stTransaction)

        ' Clears IsNew and IsDirty, including the dirty mark left by setting SaleID after the
        ' insert.
        AcceptChanges()
    End Sub

    ''' <summary>
    ''' Removes the lines and then the sale row, so no line rows remain pointing at the deleted ID;
    ''' an unsaved sale touches no table. Either way the object is reset by Clear.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)

        If Not IsNew Then

            ' The caller's transaction, if any, covers both deletes; without one each runs on its
            ' own.
            m_slcLines.DeleteAll(m_lngSaleID, scConnection, stTransaction)

            Using scDelete As SqlClient.SqlCommand = CreateSaleDelete(scConnection, stTransaction)
                scDelete.Parameters("@fldSaleID").Value = m_lngSaleID

                scDelete.ExecuteNonQuery()

            End Using
        End If

        ' After Clear the same object can be reused as a new sale.
        Me.Clear()
    End Sub

    ''' <summary>
    ''' Resets the sale to an empty new sale through the public setters, so each changed value
    ''' raises PropertyChanged.
    ''' </summary>
    Public Sub Clear()
        ' Clearing the lines first raises the forwarded ListCleared event before the field
        ' changes.
        m_slcLines.Clear()

        ' Setting DiscountTypeID to zero re-resolves the discount type through the cache, and
        ' setting Discount may trigger UpdateTotals over the already empty lines.
        Me.SaleID = Nothing
        Me.SaleDateTime = Now
        Me.OperatorCode = Nothing
        Me.CustomerID = Nothing
        Me.MoneyReceived = Nothing
        Me.DiscountReasonID = Nothing
        Me.DiscountTypeID = Nothing
        Me.Discount = Nothing
        Me.InvoiceNumber = Nothing
        Me.Markdown = Nothing
        Me.ComputerName = My.Computer.Name
        Me.ShiftID = Nothing
        Me.HoldComment = String.Empty
        Me.Hold = False
        Me.Postcode = String.Empty
        Me.Complete = False
        Me.InTender = Nothing
        Me.Notes = String.Empty
        Me.InTenderTimestamp = New Date?
        ' These two are assigned to their fields directly, so no PropertyChanged is raised for
        ' them.
        Me.m_gTableID = New Guid?
        Me.m_gLoyaltyCardID = New Guid?

        ' The sale ends new and clean, so the reset itself does not count as an unsaved change
        ' and the next Save inserts it.
        Me.IsNew = True
        Me.IsDirty = False
    End Sub

#End Region

    ''' <summary>
    ''' Shows the ID and the discounted total in the current culture's currency format, e.g.
    ''' "SaleID:42 Total:$9.00" under an en-US culture.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "SaleID:" & m_lngSaleID & " Total:" & GrandTotalIncTax.ToString("C")
    End Function
End Class
