' Shows the items of one ProductOption as a row of option buttons in a flow panel and tracks which
' item is selected. Assigning ProductOption builds a button for each item, ordered by the item's
' Order, then swaps them into the panel, disposing the buttons that were there before. The
' m_lstOptions list pairs each item with its button, and every routine that changes the selection
' walks it to set the check marks. OperatorChoseItem is raised when a clicked button ends up
' checked, or when SelectDefaultProductOptionItem finds the default code. Setting
' SelectedProductOptionItem from code only updates the check marks.
Imports System.ComponentModel

Public Class ProductOptionChooser
    ''' <summary>
    ''' The event args are always empty, so handlers read SelectedProductOptionItem to learn the
    ''' choice.
    ''' </summary>
    Public Event OperatorChoseItem As EventHandler

    Private m_poProductOption As ProductOption
    Private m_poiSelectedProductOptionItem As ProductOptionItem
    Private m_strTitle As String = String.Empty
    ''' <summary>
    ''' Holds one entry per item of the current ProductOption, in Order sequence. It is replaced
    ''' rather than cleared on each load, and it is empty when ProductOption is Nothing.
    ''' </summary>
    Private m_lstOptions As New List(Of OptionEntry)

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property ProductOption As ProductOption
        Get
            Return m_poProductOption
        End Get
        Set(value As ProductOption)
            ' Assigning the same instance again does nothing, so the buttons are not rebuilt. The
            ' old selection is kept on a change, but because matching is by reference it checks no
            ' button unless that item belongs to the new option.
            If Not Object.ReferenceEquals(m_poProductOption, value) Then
                m_poProductOption = value

                ' The load has to run first, because PopulateControls places the buttons from the
                ' freshly built m_lstOptions.
                LoadProductOptionItems()
                PopulateControls()
                For Each oeEntry As OptionEntry In m_lstOptions
                    If oeEntry.Button IsNot Nothing Then
                        oeEntry.Button.Checked = Object.ReferenceEquals(Me.m_poiSelectedProductOptionItem, oeEntry.Value)
                    End If
                Next
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property SelectedProductOptionItem() As ProductOptionItem
        Get
            Return m_poiSelectedProductOptionItem
        End Get
        Set(value As ProductOptionItem)
            ' This path raises no OperatorChoseItem, so a selection made in code is silent.
            If Not Object.ReferenceEquals(m_poiSelectedProductOptionItem, value) Then
                m_poiSelectedProductOptionItem = value
                For Each oeEntry As OptionEntry In m_lstOptions
                    If oeEntry.Button IsNot Nothing Then
                        oeEntry.Button.Checked = Object.ReferenceEquals(Me.m_poiSelectedProductOptionItem, oeEntry.Value)
                    End If
                Next
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Browsable(True)>
    <Category("Appearance")>
    <Description("The text to display for the option title.")>
    <DefaultValue("")>
    Public Property Title() As String
        Get
            Return m_strTitle
        End Get
        Set(value As String)
            ' Nothing is stored as an empty string, so the getter never returns Nothing, which
            ' matches the DefaultValue of "".
            value = If(value, String.Empty)
            If Not Object.Equals(m_strTitle, value) Then
                m_strTitle = value
                Me.lblTitle.Text = value
            End If
        End Set
    End Property

    Public Sub SelectDefaultProductOptionItem()
        ' The null-conditional makes this a no-op when ProductOption is Nothing or has no default
        ' code.
        If Not String.IsNullOrEmpty(m_poProductOption?.DefaultProductCode) Then

            For Each oeEntry As OptionEntry In m_lstOptions
                ' The first entry in Order sequence whose ProductCode matches wins, and Exit For
                ' ignores any later duplicates. For example, with codes A, B, B and a default of
                ' B, the first B is selected.
                If (Object.Equals(oeEntry.Value.ProductCode, m_poProductOption.DefaultProductCode)) Then
                    Me.m_poiSelectedProductOptionItem = oeEntry.Value
                    For Each ioeEntry2 In m_lstOptions
                        If (ioeEntry2.Button IsNot Nothing) Then
                            ioeEntry2.Button.Checked = Object.ReferenceEquals(oeEntry.Value, ioeEntry2.Value)
                        End If
                    Next
                    ' This is raised even when the default item was already the selection.
                    RaiseEvent OperatorChoseItem(Me, EventArgs.Empty)
                    Exit For
                End If
            Next

        End If
    End Sub

    Private Sub CustomOptionButton_Click(sender As Object, e As EventArgs)
        Dim cobOptionButton As CustomOptionButton = TryCast(sender, CustomOptionButton)
        If cobOptionButton IsNot Nothing Then
            ' Only a button that ends up checked counts as a choice, so a click that leaves it
            ' unchecked raises nothing.
            If cobOptionButton.Checked Then
                ' Tag holds the item set by CreateOptionButton, and CType throws if Tag holds a
                ' different type.
                Dim poiProductOptionItem As ProductOptionItem = CType(cobOptionButton.Tag, ProductOptionItem)
                m_poiSelectedProductOptionItem = poiProductOptionItem
                RaiseEvent OperatorChoseItem(Me, EventArgs.Empty)
            End If
        End If
    End Sub

    Private Sub LoadProductOptionItems()
        m_lstOptions = New List(Of OptionEntry)
        If Me.ProductOption Is Nothing Then Return
        For Each poiProductOptionItem As ProductOptionItem In Me.ProductOption.Items.OrderBy(Function(poi) poi.Order)
            Dim cobButton As CustomOptionButton = CreateOptionButton(poiProductOptionItem)
            m_lstOptions.Add(New OptionEntry(poiProductOptionItem, cobButton))
        Next
    End Sub

    Private Sub PopulateControls()
        'Disposing of these guys like these
        Dim lstButtonsToDispose As New List(Of CustomOptionButton)
        ' The old buttons are gathered before Clear, because Clear only removes them from the
        ' panel. After that they are unhooked and disposed so they do not linger.
        For Each ctlControl As Control In Me.flpOptions.Controls
            If TypeOf ctlControl Is CustomOptionButton Then
                lstButtonsToDispose.Add(DirectCast(ctlControl, CustomOptionButton))
            End If
        Next

        flpOptions.Controls.Clear()

        For Each cobButton As CustomOptionButton In lstButtonsToDispose
            RemoveHandler cobButton.Click, AddressOf CustomOptionButton_Click
            cobButton.Dispose()
        Next


        For Each oeEntry As OptionEntry In m_lstOptions
            Dim cobButton As CustomOptionButton = oeEntry.Button
            ' A button is checked only when its item is the very same instance as the current
            ' selection.
            cobButton.Checked = Object.ReferenceEquals(oeEntry.Value, Me.m_poiSelectedProductOptionItem)
            Me.flpOptions.Controls.Add(cobButton)

        Next

        'Ensure the AddonTitle label matches the FlowLayoutPanel's size so 
        'it will always render on the same line as the Addons
        Me.lblTitle.Height = Me.flpOptions.Height
        ' The whole control takes the panel's height once the new buttons are in place.
        Me.Height = Me.flpOptions.Height
    End Sub

    Private Function CreateOptionButton(poiItem As ProductOptionItem) As CustomOptionButton
        ' Each button has a fixed size and no margin, so the buttons sit edge to edge. Tag links
        ' each button back to its item for the click handler.
        Dim cobItem As New CustomOptionButton With {
            .Text = poiItem.Name,
            .AutoSize = False,
            .Size = New Size(85, 67),
            .Margin = New Padding(0),
            .Tag = poiItem
            }
        ' PopulateControls removes this handler before it disposes the button.
        AddHandler cobItem.Click, AddressOf CustomOptionButton_Click
        Return cobItem
    End Function

    ''' <summary>
    ''' Pairs an item with its button, so the selection code can compare items and set check marks
    ''' without reading Tag.
    ''' </summary>
    Private Class OptionEntry
        Public ReadOnly Value As ProductOptionItem
        Public ReadOnly Button As CustomOptionButton
        Public Sub New(pValue As ProductOptionItem, cobButton As CustomOptionButton)
            Me.Value = pValue
            Me.Button = cobButton
        End Sub
    End Class
End Class
