Option Explicit On
Option Strict On
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System

''' <summary>
''' Displays figure buttons for all options on a given Kit Item
''' </summary>
<DefaultEvent("ProductClicked")> _
Public Class KitItemSelector
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' An option was clicked
    ''' </summary>
    Public Event ProductClicked(ByVal sender As Object, ByVal e As ProductClickedEventArgs)
    ''' <summary>
    ''' Custom EventArgs class for Kit Selector events
    ''' </summary>
    Public Class ProductClickedEventArgs
        Inherits EventArgs

        ''' <summary>The SaleLine to which the kit item belongs</summary>
        Private _SaleLine As dsSaleEntry.dtSaleLinesRow
        ''' <summary>The SaleLine to which the kit item belongs</summary>
        Public ReadOnly Property SaleLine() As dsSaleEntry.dtSaleLinesRow
            Get
                Return Me._SaleLine
            End Get
        End Property

        ''' <summary>The Kit Item being modified</summary>
        Private _KitItem As DbPcsPosKitItem
        ''' <summary>The Kit Item being modified</summary>
        Public ReadOnly Property KitItem() As DbPcsPosKitItem
            Get
                Return Me._KitItem
            End Get
        End Property

        ''' <summary>The product to assign</summary>
        Private _Product As DbPcsProduct
        ''' <summary>The product to assign</summary>
        Public ReadOnly Property Product() As DbPcsProduct
            Get
                Return Me._Product
            End Get
        End Property

        ''' <summary>
        ''' Initialises a new ProductClickedEventArgs class
        ''' </summary>
        ''' <param name="drSaleLine">The SaleLine to which the kit item belongs</param>
        ''' <param name="pkiKitItem">The Kit Item that was clicked</param>
        ''' <param name="pProduct">The product that was clicked</param>
        Public Sub New(ByVal drSaleLine As dsSaleEntry.dtSaleLinesRow, ByVal pkiKitItem As DbPcsPosKitItem, ByVal pProduct As DbPcsProduct)
            MyBase.New()
            Me._SaleLine = drSaleLine
            Me._KitItem = pkiKitItem
            Me._Product = pProduct
        End Sub
    End Class

    Private m_drSaleLine As dsSaleEntry.dtSaleLinesRow
    ''' <summary>The dtSaleLinesRow object to display options for.</summary>
    <Category("Data")> _
    <Description("The dtSaleLinesRow object to display options for.")> _
    <DefaultValue(GetType(dsSaleEntry.dtSaleLinesRow), Nothing)> _
    Public Property SaleLine() As dsSaleEntry.dtSaleLinesRow
        Get
            Return Me.m_drSaleLine
        End Get
        Set(ByVal Value As dsSaleEntry.dtSaleLinesRow)
            ' LoadData must run before LoadControls, which builds the buttons from the kit item,
            ' product list and selection that LoadData sets. Every assignment, even of the same
            ' row, queries the database and rebuilds all buttons.
            Me.m_drSaleLine = Value
            Me.LoadData()
            Me.LoadControls()
        End Set
    End Property

    Private m_pkiPosKitItem As DbPcsPosKitItem
    ''' <summary>The current Kit Item object</summary>
    Public ReadOnly Property KitItem() As DbPcsPosKitItem
        Get
            Return Me.m_pkiPosKitItem
        End Get
    End Property

    Private m_lstProductList As List(Of DbPcsProduct)
    Private m_pSelectedProduct As DbPcsProduct
    ''' <summary>The selected product (if any)</summary>
    Public ReadOnly Property SelectedProduct() As DbPcsProduct
        Get
            Return Me.m_pSelectedProduct
        End Get
    End Property

    Private m_intButtonHeight As Integer = 50
    ''' <summary>The height of each button</summary>
    <Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <DefaultValue(50)> _
    Public Property ButtonHeight() As Integer
        Get
            Return Me.m_intButtonHeight
        End Get
        Set(ByVal Value As Integer)
            ' Existing buttons are resized and re-flowed at once, and new buttons are created at
            ' this size.
            Me.m_intButtonHeight = Value
            Me.ResizeControls()
        End Set
    End Property


    Private m_intButtonWidth As Integer = 50
    ''' <summary>The width of each button</summary>
    <Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <DefaultValue(50)> _
    Public Property ButtonWidth() As Integer
        Get
            Return Me.m_intButtonWidth
        End Get
        Set(ByVal Value As Integer)
            Me.m_intButtonWidth = Value
            Me.ResizeControls()
        End Set
    End Property

    ''' <summary>
    ''' Maps each product to its button. ClearControls relies on it to detach handlers and dispose
    ''' the buttons.
    ''' </summary>
    Private m_dicButtons As New Dictionary(Of DbPcsProduct, PosProductSelectableButton)
    ''' <summary>A button's checked state has changed</summary>
    Private Sub PosProductButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim oBtn As PosProductSelectableButton
        Dim pProduct As DbPcsProduct

        oBtn = CType(sender, PosProductSelectableButton)
        pProduct = Nothing

        ' Only a button becoming selected raises ProductClicked; deselection raises nothing.
        ' SelectedProduct is not changed here, so listeners take the product from the event args.
        If oBtn.Selected Then
            ' This is a reverse lookup by reference. A button that is no longer in the dictionary
            ' finds no product and raises nothing.
            For Each kvp As KeyValuePair(Of DbPcsProduct, PosProductSelectableButton) In Me.m_dicButtons
                If kvp.Value Is sender Then
                    pProduct = kvp.Key
                    Exit For
                End If
            Next

            If pProduct IsNot Nothing Then
                RaiseEvent ProductClicked(Me, New ProductClickedEventArgs(Me.m_drSaleLine, Me.KitItem, pProduct))
            End If
        End If
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' Setting Height in ResizeControls raises Resize again. The second pass computes the same
        ' height, so it stops there.
        Me.ResizeControls()
    End Sub

    ''' <summary>
    ''' Gets the list of items allowed for a given Kit Item
    ''' </summary>
    ''' <param name="pkiPosKitItem">The Kit Item to query for allowed items</param>
    ''' <param name="scConnection">The open connection to use to query the db</param>
    ''' <returns>A List(Of DbPcsProduct) containing the allowed items</returns>
    Private Function GetKitItemProducts(ByVal pkiPosKitItem As DbPcsPosKitItem, ByVal scConnection As SqlClient.SqlConnection) As List(Of DbPcsProduct)
        Dim lstParams As New List(Of SqlClient.SqlParameter)
        Dim lstAllowedProductIDs As New List(Of String)
        Dim lstRetVal As New List(Of DbPcsProduct)

        For Each pcikAllowedProduct As DbPcsPosKitItemExclude In DbPcsPosKitItemExclude.LoadByPosKitItemIDActive(pkiPosKitItem.PosKitItemID, scConnection, Nothing)
            lstAllowedProductIDs.Add(pcikAllowedProduct.ProductCode)
        Next

        ' Only a kit item with a category, location, type or grade offers a choice; one with none set
        ' would list every product.
        If pkiPosKitItem.ProductCategoryID.HasValue OrElse pkiPosKitItem.ProductLocationID.HasValue OrElse pkiPosKitItem.ProductTypeID.HasValue OrElse Not String.IsNullOrEmpty(pkiPosKitItem.ProductGrade) Then
            For Each pProduct As DbPcsProduct In DbPcsProduct.LoadAllActiveFiltered(pkiPosKitItem.ProductCategoryID, pkiPosKitItem.ProductLocationID, pkiPosKitItem.ProductTypeID, pkiPosKitItem.ProductGrade, scConnection, Nothing)
                If Not lstAllowedProductIDs.Contains(pProduct.fldProductCode) Then
                    lstRetVal.Add(pProduct)
                End If
            Next
        End If

        Return lstRetVal
    End Function

    ''' <summary>
    ''' Loads data and choices for current kit item.
    ''' </summary>
    Private Sub LoadData()
        ' A missing row, or a row with no kit item, clears the kit item, list and selection.
        ' LoadControls then has nothing to show.
        If Me.m_drSaleLine IsNot Nothing AndAlso Not Me.m_drSaleLine.IsPosKitItemIDNull Then

            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Me.m_pkiPosKitItem = DbPcsPosKitItem.LoadByID(Me.m_drSaleLine.PosKitItemID, scConnection, Nothing)

                If Me.m_pkiPosKitItem IsNot Nothing Then
                    Me.m_lstProductList = GetKitItemProducts(Me.m_pkiPosKitItem, scConnection)
                    Me.m_pSelectedProduct = Nothing
                    For Each pProduct As DbPcsProduct In Me.m_lstProductList
                        ' The first product whose EAN barcode equals the line's barcode becomes
                        ' the selection. CDbl throws InvalidCastException if Barcode is not
                        ' numeric text.
                        If pProduct.fldProductEANBarcode = CDbl(Me.m_drSaleLine.Barcode) Then
                            Me.m_pSelectedProduct = pProduct
                            Exit For
                        End If
                    Next
                Else
                    Me.m_lstProductList = Nothing
                    Me.m_pSelectedProduct = Nothing
                End If

                scConnection.Close()
            End Using
        Else
            Me.m_pkiPosKitItem = Nothing
            Me.m_lstProductList = Nothing
            Me.m_pSelectedProduct = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reloads all controls on this control.
    ''' </summary>
    Private Sub LoadControls()
        ' Old buttons are removed even when the new row has no kit item, so a cleared row shows no
        ' old options.
        Me.ClearControls()

        If Me.KitItem IsNot Nothing AndAlso Me.m_lstProductList IsNot Nothing Then
            For Each pProduct As DbPcsProduct In Me.m_lstProductList
                ' The identity test works because m_pSelectedProduct is taken from this same list
                ' in LoadData.
                Me.AddControl(pProduct, Nothing, pProduct Is Me.m_pSelectedProduct)
            Next

            Me.ResizeControls()
        End If
    End Sub

    ''' <summary>
    ''' Enforces the defined size of controls on this control, and the container's size to fit them
    ''' </summary>
    Private Sub ResizeControls()
        Dim sztButtonSize As New Size(Me.m_intButtonWidth, Me.m_intButtonHeight)
        Dim intCol As Integer = 0
        Dim intRow As Integer = 0

        ' Buttons are laid out left to right in Controls order, wrapping when the next one would
        ' pass the client width. The first button of a row is always placed, even if it is wider
        ' than the control. With width 535 and 50-pixel buttons a row holds 10, because the
        ' eleventh would end at 550.
        For Each ctlControl As Control In Me.Controls
            If TypeOf ctlControl Is PosProductSelectableButton Then
                If intCol > 0 Then
                    If ((intCol * Me.m_intButtonWidth) + Me.m_intButtonWidth) > Me.ClientSize.Width Then
                        intRow += 1
                        intCol = 0
                    End If
                End If

                ctlControl.Size = sztButtonSize
                ctlControl.Location = New Point(intCol * Me.m_intButtonWidth, intRow * Me.m_intButtonHeight)
                intCol += 1
            End If
        Next

        ' Height fits the rows used. For example, 23 buttons of 50 pixels at width 535 fill rows 0
        ' to 2, giving 150. With no buttons the control is still one button high.
        Me.Height = intRow * Me.m_intButtonHeight + Me.m_intButtonHeight
    End Sub

    ''' <summary>
    ''' Adds a PosProductButton control to this container and sets its data
    ''' </summary>
    ''' <param name="pProduct">The product to display on the button</param>
    ''' <param name="pcCategory">The category to display on the button (auto-set if null)</param>
    ''' <param name="blnSelected">True if the option should be pre-selected, otherwise False</param>
    Private Sub AddControl(ByVal pProduct As DbPcsProduct, ByVal pcCategory As DbPcsProductCategory, ByVal blnSelected As Boolean)
        Dim oBtn As New PosProductSelectableButton

        oBtn.Size = New Size(Me.m_intButtonWidth, Me.m_intButtonHeight)
        oBtn.Product = pProduct
        oBtn.Category = pcCategory
        oBtn.Margin = New Padding(0)
        ' Selected is set before the handler is attached, so the pre-selection cannot raise
        ' ProductClicked.
        oBtn.Selected = blnSelected

        AddHandler oBtn.CheckedChanged, AddressOf PosProductButton_CheckedChanged

        Me.Controls.Add(oBtn)
        ' Dictionary.Add throws ArgumentException if an equal product key is already present.
        Me.m_dicButtons.Add(pProduct, oBtn)
    End Sub

    ''' <summary>
    ''' Clears controls attached to this container
    ''' </summary>
    Private Sub ClearControls()
        ' Controls.Clear does not dispose the removed buttons. The loop below detaches the handler
        ' and disposes each button tracked in the dictionary.
        Me.Controls.Clear()
        For Each kvpButton As KeyValuePair(Of DbPcsProduct, PosProductSelectableButton) In Me.m_dicButtons
            RemoveHandler kvpButton.Value.CheckedChanged, AddressOf PosProductButton_CheckedChanged
            kvpButton.Value.Dispose()
        Next
        Me.m_dicButtons.Clear()
    End Sub

End Class
