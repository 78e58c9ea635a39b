' Shows one fixed-size button per product from an observable collection and raises ProductClicked
' with the product behind whichever button is pressed. Assigning ProductTable rebuilds all
' buttons. After that, the collection's change notifications add, remove, replace or reorder
' single buttons, so the children of flpContainer stay in the collection's order. m_dicButtons
' maps each product to its button and is the shared state that every add, remove, move and click
' lookup goes through. ButtonWidth and ButtonHeight set the size of new buttons and also resize
' existing children when changed.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel

<DefaultEvent("ProductClicked")> _
Public Class ProductMenu

    ''' <summary>
    ''' Event data for ProductClicked; holds the product whose button was clicked, fixed once in the
    ''' constructor.
    ''' </summary>
    Public Class ProductClickedEventArgs
        Inherits EventArgs
        Private _Product As DbPcsProduct

        Public ReadOnly Property Product As DbPcsProduct
            Get
                Return _Product
            End Get
        End Property

        Public Sub New(pProduct As DbPcsProduct)
            Me._Product = pProduct
        End Sub
    End Class

    Public Event ProductClicked(ByVal sender As Object, ByVal e As ProductClickedEventArgs)

#Region "Variables"
    ''' <summary>
    ''' WithEvents makes each assignment unhook CollectionChanged from the previous collection and
    ''' hook it to the new one, so only the current collection drives the buttons.
    ''' </summary>
    Private WithEvents m_ocProducts As ObservableCollection(Of DbPcsProduct)
    Private m_intButtonHeight As Integer = 50
    Private m_intButtonWidth As Integer = 50
    ''' <summary>
    ''' Product-to-button map. Dictionary.Add throws on a repeated key, so a product instance can
    ''' have only one button and may appear in the collection only once.
    ''' </summary>
    Private m_dicButtons As New Dictionary(Of DbPcsProduct, PosProductButton)
#End Region

#Region "Properties"

    ''' <summary>
    ''' Hidden keeps the designer from writing the collection into generated code, so it is assigned
    ''' at run time.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ProductTable() As ObservableCollection(Of DbPcsProduct)
        Get
            Return m_ocProducts
        End Get
        Set(ByVal value As ObservableCollection(Of DbPcsProduct))
            m_ocProducts = value
            ' Setting Nothing leaves the menu empty, because LoadControls clears first and only
            ' adds buttons when a collection is present.
            LoadControls()
        End Set
    End Property

    ''' <summary>
    ''' Matches the field initializer, so the designer does not serialize the default size.
    ''' </summary>
    <DefaultValue(50)>
    Public Property ButtonHeight() As Integer
        Get
            Return m_intButtonHeight
        End Get
        Set(ByVal value As Integer)
            m_intButtonHeight = value
            ResizeControls()
        End Set
    End Property

    <DefaultValue(50)>
    Public Property ButtonWidth() As Integer
        Get
            Return m_intButtonWidth
        End Get
        Set(ByVal value As Integer)
            m_intButtonWidth = value
            ResizeControls()
        End Set
    End Property

#End Region

#Region "Subs and Functions"

    ''' <summary>
    ''' Each handled action brings the buttons in line with the collection after the change.
    ''' Positions come from IndexOf rather than the event's own indices, so they reflect where the
    ''' product now sits.
    ''' </summary>
    Private Sub m_ocProducts_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles m_ocProducts.CollectionChanged

        Select Case e.Action

            Case NotifyCollectionChangedAction.Add
                For Each pProduct As DbPcsProduct In e.NewItems
                    InsertControl(pProduct, m_ocProducts.IndexOf(pProduct))
                Next

            Case NotifyCollectionChangedAction.Remove
                For Each pProduct As DbPcsProduct In e.OldItems
                    RemoveControl(pProduct)
                Next

            ' Reset carries no item lists (Clear raises it), so the only option is a full rebuild
            ' from the current contents.
            Case NotifyCollectionChangedAction.Reset
                LoadControls()

            Case NotifyCollectionChangedAction.Replace
                For Each pProduct As DbPcsProduct In e.OldItems
                    RemoveControl(pProduct)
                Next
                For Each pProduct As DbPcsProduct In e.NewItems
                    InsertControl(pProduct, m_ocProducts.IndexOf(pProduct))
                Next

            ' Example: moving A from index 0 to 2 in [A,B,C] gives [B,C,A]; IndexOf(A) is 2, so
            ' A's button becomes the third child.
            Case NotifyCollectionChangedAction.Move
                For Each pProduct As DbPcsProduct In e.NewItems
                    MoveControl(pProduct, m_ocProducts.IndexOf(pProduct))
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Recovers the product by scanning the map for the button that raised Click; a sender not
    ''' found in the map raises no event.
    ''' </summary>
    Private Sub PosProductButton_Clicked(sender As Object, e As EventArgs)

        Dim pProduct As DbPcsProduct = Nothing
        For Each kvPair As KeyValuePair(Of DbPcsProduct, PosProductButton) In m_dicButtons
            If kvPair.Value Is sender Then
                pProduct = kvPair.Key
                Exit For
            End If
        Next

        If pProduct IsNot Nothing Then
            RaiseEvent ProductClicked(Me, New ProductClickedEventArgs(pProduct))
        End If
    End Sub

    Private Sub LoadControls()
        ClearControls()

        If m_ocProducts IsNot Nothing Then
            For Each sdcObject As DbPcsProduct In m_ocProducts
                AddControl(sdcObject)
            Next
        End If
    End Sub

    Private Sub ResizeControls()
        Dim szNewSize As New Size(m_intButtonWidth, m_intButtonHeight)
        ' Resizes every child of the container, not only the buttons held in the map.
        For Each ctlControl As Control In flpContainer.Controls
            ctlControl.Size = szNewSize
        Next
    End Sub

    ''' <summary>
    ''' Appends a button at the end. Only LoadControls uses it, and there adding in enumeration
    ''' order already matches the collection's order.
    ''' </summary>
    Private Sub AddControl(pProduct As DbPcsProduct)
        Dim retbSingleButton As New PosProductButton()
        retbSingleButton.Size = New Size(m_intButtonWidth, m_intButtonHeight)
        retbSingleButton.Product = pProduct
        ' Zero margin keeps the buttons packed edge to edge.
        retbSingleButton.Margin = New Padding(0)
        AddHandler retbSingleButton.Click, AddressOf PosProductButton_Clicked
        flpContainer.Controls.Add(retbSingleButton)
        m_dicButtons.Add(pProduct, retbSingleButton)
    End Sub

    Private Sub InsertControl(pProduct As DbPcsProduct, intIndex As Integer)
        Dim retbSingleButton As New PosProductButton()
        retbSingleButton.Size = New Size(m_intButtonWidth, m_intButtonHeight)
        retbSingleButton.Product = pProduct
        retbSingleButton.Margin = New Padding(0)
        AddHandler retbSingleButton.Click, AddressOf PosProductButton_Clicked
        flpContainer.Controls.Add(retbSingleButton)
        ' Add always appends, so the button is then moved to the product's index. Example: [A,B]
        ' with C inserted at 1 gives children A,B,C, then SetChildIndex moves C to 1, giving
        ' A,C,B.
        flpContainer.Controls.SetChildIndex(retbSingleButton, intIndex)
        m_dicButtons.Add(pProduct, retbSingleButton)
    End Sub

    ''' <summary>
    ''' A product with no button is ignored.
    ''' </summary>
    Private Sub MoveControl(pProduct As DbPcsProduct, intIndex As Integer)
        If m_dicButtons.ContainsKey(pProduct) Then
            Dim retbToMove As PosProductButton = m_dicButtons(pProduct)
            flpContainer.Controls.SetChildIndex(retbToMove, intIndex)
        End If
    End Sub

    ''' <summary>
    ''' Undoes AddControl and InsertControl in full: detaches the button from the container, unhooks
    ''' Click, drops the map entry and disposes it. Unknown products are ignored.
    ''' </summary>
    Private Sub RemoveControl(pProduct As DbPcsProduct)
        If m_dicButtons.ContainsKey(pProduct) Then
            Dim retbToRemove As PosProductButton = m_dicButtons(pProduct)
            flpContainer.Controls.Remove(retbToRemove)
            RemoveHandler retbToRemove.Click, AddressOf PosProductButton_Clicked
            m_dicButtons.Remove(pProduct)
            retbToRemove.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Controls.Clear only detaches the children, so each mapped button is unhooked and disposed
    ''' here before the map is emptied.
    ''' </summary>
    Private Sub ClearControls()
        flpContainer.Controls.Clear()
        For Each kvPair As KeyValuePair(Of DbPcsProduct, PosProductButton) In m_dicButtons
            RemoveHandler kvPair.Value.Click, AddressOf PosProductButton_Clicked
            kvPair.Value.Dispose()
        Next
        m_dicButtons.Clear()
    End Sub
#End Region

End Class
