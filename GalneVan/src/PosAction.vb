' Holds the display state (text, visibility, enabled, highlight and colours) of each point-of-sale
' button action and reports every change through INotifyPropertyChanged. GetDefaultsDictionary
' builds one fresh PosAction per PosButtonAction with built-in text and colours, some taken from
' Config through GetButtonColor. Load starts from those defaults and applies matching rows from
' DbPcsPosButtonActions, turning hex colour strings into opaque colours with LoadColor.
' LoadDefaultOnly returns the defaults without touching the database. Each property setter goes
' through SetValue, so PropertyChanged is raised only when a value really changes.
Option Explicit On
Imports System.ComponentModel
Imports System.Globalization
Imports System.Runtime.CompilerServices

Public Class PosAction
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Backing fields for the notifying properties; they are written directly only by the
    ''' constructor, which raises no events.
    ''' </summary>
    Private m_strText As String
    Private m_blnVisible As Boolean = True
    Private m_blnEnabled As Boolean
    Private m_blnHighlight As Boolean
    Private m_cBackColor As Color
    Private m_cBackColorHighlight As Color
    Private m_cForeColor As Color
    Private m_cForeColorHighlight As Color
    ''' <summary>
    ''' Set once in the constructor and equal to the dictionary key the instance is stored under.
    ''' </summary>
    Public ReadOnly Property Action As PosButtonAction
    Public Property Text As String
        Get
            Return m_strText
        End Get
        Set
            SetValue(Value, m_strText)
        End Set
    End Property
    Public Property Visible As Boolean
        Get
            Return m_blnVisible
        End Get
        Set
            SetValue(Value, m_blnVisible)
        End Set
    End Property
    Public Property Enabled As Boolean
        Get
            Return m_blnEnabled
        End Get
        Set
            SetValue(Value, m_blnEnabled)
        End Set
    End Property
    Public Property Highlight As Boolean
        Get
            Return m_blnHighlight
        End Get
        Set
            SetValue(Value, m_blnHighlight)
        End Set
    End Property
    Public Property BackColor As Color
        Get
            Return m_cBackColor
        End Get
        Set
            SetValue(Value, m_cBackColor)
        End Set
    End Property
    Public Property BackColorHighlight As Color
        Get
            Return m_cBackColorHighlight
        End Get
        Set
            SetValue(Value, m_cBackColorHighlight)
        End Set
    End Property
    Public Property ForeColor As Color
        Get
            Return m_cForeColor
        End Get
        Set
            SetValue(Value, m_cForeColor)
        End Set
    End Property
    Public Property ForeColorHighlight As Color
        Get
            Return m_cForeColorHighlight
        End Get
        Set
            SetValue(Value, m_cForeColorHighlight)
        End Set
    End Property
    ''' <summary>
    ''' Private, so instances come only from GetDefaultsDictionary. Highlight is not a parameter and
    ''' starts False. Note the order enabled then visible, which the default table relies on.
    ''' </summary>
    Private Sub New(pbaAction As PosButtonAction, strText As String, blnEnabled As Boolean, blnVisible As Boolean, cBackColor As Color, cBackColorHighlight As Color, cForeColor As Color, cForeColorHighlight As Color)
        Action = pbaAction
        m_strText = strText
        m_blnEnabled = blnEnabled
        m_blnVisible = blnVisible
        m_cBackColor = cBackColor
        m_cBackColorHighlight = cBackColorHighlight
        m_cForeColor = cForeColor
        m_cForeColorHighlight = cForeColorHighlight
    End Sub
    ''' <summary>
    ''' Compares with Object.Equals, so reference values are compared by value where they override
    ''' Equals. Only on a real change does it store, raise PropertyChanged with the caller's
    ''' property name (for example "Text" from the Text setter) and return True.
    ''' </summary>
    Private Function SetValue(Of T)(tValue As T, ByRef tStore As T, <CallerMemberName> Optional strPropertyName As String = Nothing) As Boolean
        If Not Object.Equals(tStore, tValue) Then
            tStore = tValue
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' The dictionary always holds every default action. Database rows can change existing entries
    ''' but never add or remove keys. If two rows name the same action, the later one wins.
    ''' </summary>
    Public Shared Function Load(connection As SqlClient.SqlConnection, Optional transaction As SqlClient.SqlTransaction = Nothing) As Dictionary(Of PosButtonAction, PosAction)
        ' Reused as the out targets of TryParse and TryGetValue on each row.
        Dim posResult As PosAction = Nothing, posButtonActionOverride As PosButtonAction
        ' Start with Defaults
        Dim actions As Dictionary(Of PosButtonAction, PosAction) = GetDefaultsDictionary()
        ' Get results from database
        For Each poOverride In DbPcsPosButtonActions.LoadAll(connection, transaction)
            ' Valid Button
            If String.IsNullOrEmpty(poOverride.PosButtonAction) = False AndAlso _
                    System.Enum.TryParse(poOverride.PosButtonAction, posButtonActionOverride) AndAlso _
                    actions.TryGetValue(posButtonActionOverride, posResult) Then
                ' Update Values
                posResult.Text = If(poOverride.PosButtonActionText, posResult.Text)
                ' Unlike Text, the colours are always assigned, so a null or non-hex column
                ' replaces the default with Color.Empty, including the built-in highlight back
                ' colour.
                posResult.ForeColor = LoadColor(poOverride.PosButtonActionForeColor)
                posResult.BackColor = LoadColor(poOverride.PosButtonActionBackColor)
                posResult.ForeColorHighlight = LoadColor(poOverride.PosButtonActionHighlightForeColor)
                posResult.BackColorHighlight = LoadColor(poOverride.PosButtonActionHighlightBackColor)
            End If
        Next

        ' The setters above raise PropertyChanged, but these objects are newly built here, so no
        ' handler added outside this method can have seen them yet.
        Return actions
    End Function
    ''' <summary>
    ''' Needs no connection, so it can be used when database overrides are not wanted or not
    ''' available.
    ''' </summary>
    Public Shared Function LoadDefaultOnly() As Dictionary(Of PosButtonAction, PosAction)
        Return GetDefaultsDictionary()
    End Function
    ''' <summary>
    ''' Parses the column as hexadecimal without a "0x" prefix. More than eight digits or any
    ''' non-hex character fails the parse and gives Color.Empty.
    ''' </summary>
    Private Shared Function LoadColor(colorStr As String) As Color
        Dim iColor As Integer
        If Not colorStr Is Nothing AndAlso Integer.TryParse(colorStr, NumberStyles.HexNumber, Nothing, iColor) Then
            ' OR with Color.Black's ARGB forces the alpha byte to FF. For example, "FF0000" parses
            ' to &H00FF0000 and becomes &HFFFF0000, opaque red, while "80FF0000" also ends up
            ' fully opaque.
            Return Color.FromArgb(iColor Or Color.Black.ToArgb())
        End If
        Return Color.Empty    'Aka same as no color change
    End Function
    ''' <summary>
    ''' Builds new instances on every call, so callers each get their own objects and changing one
    ''' dictionary never affects another. Entries that take a back colour from Config change with
    ''' configuration; the others start with Color.Empty. AddAmount is the only entry built disabled
    ''' and hidden.
    ''' </summary>
    Private Shared Function GetDefaultsDictionary() As Dictionary(Of PosButtonAction, PosAction)
        Return New Dictionary(Of PosButtonAction, PosAction) From {
            {PosButtonAction.CancelEntry, New PosAction(PosButtonAction.CancelEntry, "Cancel Entry", False, True, GetButtonColor(Config.ButtonHighlightCancelEntry), Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.DeleteRow, New PosAction(PosButtonAction.DeleteRow, "Delete Row", True, True, GetButtonColor(Config.ButtonHighlightDeleteRow), Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.ChangeQuantity, New PosAction(PosButtonAction.ChangeQuantity, "Change Wt/Qty", False, True, GetButtonColor(Config.ButtonHighlightChangeQty), Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.SaleDiscount, New PosAction(PosButtonAction.SaleDiscount, "Sale Discount", True, True, Color.Empty, Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.SaleNotes, New PosAction(PosButtonAction.SaleNotes, "Sale Notes", True, True, Color.Empty, Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.LineNotes, New PosAction(PosButtonAction.LineNotes, "Line Notes", True, True, Color.Empty, Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.PrintLabel, New PosAction(PosButtonAction.PrintLabel, "Print Label", False, True, GetButtonColor(Config.ButtonHighlightPrintLabel), Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.ProductMenu, New PosAction(PosButtonAction.ProductMenu, "Prod. Menu", True, True, GetButtonColor(Config.ButtonHighlightProductMenu), Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.CancelSale, New PosAction(PosButtonAction.CancelSale, "Clear Sale", True, True, GetButtonColor(Config.ButtonHighlightClearSale), Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.RefundLine, New PosAction(PosButtonAction.RefundLine, "Refund Row", False, True, GetButtonColor(Config.ButtonHighlightRefundRow), Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.ProductSearch, New PosAction(PosButtonAction.ProductSearch, "Search", True, True, GetButtonColor(Config.ButtonHighlightSearch), Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.Loyalty, New PosAction(PosButtonAction.Loyalty, "Loyalty", True, True, Color.Empty, Color.LightGreen, Color.Empty, Color.Empty)},
            {PosButtonAction.ProductOptions, New PosAction(PosButtonAction.ProductOptions, "Product Options", True, True, Color.Empty, Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.ReprintReceipt, New PosAction(PosButtonAction.ReprintReceipt, "Reprint Receipt", True, True, GetButtonColor(Config.ButtonHighlightReprintReceipt), Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.SuspendResume, New PosAction(PosButtonAction.SuspendResume, "Held Sales", True, True, GetButtonColor(Config.ButtonHighlightHeldSales), Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.ChangePrice, New PosAction(PosButtonAction.ChangePrice, "Price Change", False, True, GetButtonColor(Config.ButtonHighlightPriceChange), Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.HotCashier, New PosAction(PosButtonAction.HotCashier, "Cashier", True, True, GetButtonColor(Config.ButtonHighlightCashier), Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.Tender, New PosAction(PosButtonAction.Tender, "Tender", True, True, GetButtonColor(Config.ButtonHighlightTender), Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.SafeDrop, New PosAction(PosButtonAction.SafeDrop, "Safe Drop", True, True, Color.Empty, Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.CashDrawer, New PosAction(PosButtonAction.CashDrawer, "...", True, True, GetButtonColor(Config.ButtonHighlightNoSale), Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.ProcessInvoice, New PosAction(PosButtonAction.ProcessInvoice, "Invoice", False, True, GetButtonColor(Config.ButtonHighlightInvoice), Color.Red, Color.Empty, Color.Empty)},
            {PosButtonAction.AddAmount, New PosAction(PosButtonAction.AddAmount, "Pick", False, False, GetButtonColor(Config.ButtonHighlightAddAmount), Color.Green, Color.Empty, Color.Empty)},
            {PosButtonAction.UnloadAndPrintBarcode, New PosAction(PosButtonAction.UnloadAndPrintBarcode, "Transfer Sale", True, True, Color.Empty, Color.Red, Color.Empty, Color.Empty)}
        }
    End Function
    ''' <summary>
    ''' Maps a configured highlight type to a fixed ARGB value for the normal back colour.
    ''' </summary>
    Private Shared Function GetButtonColor(bhtHighlight As ButtonHighlightType) As Color
        Select Case bhtHighlight
            Case ButtonHighlightType.Red
                Return Color.FromArgb(-32640)
            Case ButtonHighlightType.Yellow
                Return Color.FromArgb(-128)
            Case ButtonHighlightType.Green
                Return Color.FromArgb(-8323200)
            Case ButtonHighlightType.Aqua
                Return Color.FromArgb(-8323073)
            Case ButtonHighlightType.Blue
                Return Color.FromArgb(-8355585)
            Case ButtonHighlightType.Purple
                Return Color.FromArgb(-32513)
        End Select
    End Function

    ''' <summary>
    ''' Raised only from SetValue, once per actual property change.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
End Class
