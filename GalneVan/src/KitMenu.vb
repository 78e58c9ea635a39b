Imports System.ComponentModel

''' <summary>
''' Boutique mode's kit buttons: one button per kit of KitTable, in order; a click raises
''' KitClicked with that kit.
''' </summary>
<DefaultEvent("KitClicked")>
Public Class KitMenu
    Inherits FlowLayoutPanel

    ''' <summary>
    ''' Carries the kit taken from the clicked button's Tag, so handlers get the kit without looking
    ''' up the button.
    ''' </summary>
    Public Class KitClickedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Kit As DbPcsPosKit

        Public Sub New(pkKit As DbPcsPosKit)
            Kit = pkKit
        End Sub
    End Class

    Public Event KitClicked(sender As Object, e As KitClickedEventArgs)

    Private m_lstKits As List(Of DbPcsPosKit)
    ''' <summary>
    ''' Applied to each button when it is created and again by ResizeControls; 96 matches the
    ''' DefaultValue attributes, so the designer writes no value while these stay at 96.
    ''' </summary>
    Private m_intButtonWidth As Integer = 96
    Private m_intButtonHeight As Integer = 96

    ''' <summary>
    ''' Hidden from the property grid and from designer serialization, so the kits are assigned only
    ''' from code at run time.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property KitTable As List(Of DbPcsPosKit)
        Get
            Return m_lstKits
        End Get
        Set(value As List(Of DbPcsPosKit))
            m_lstKits = value
            ' Every assignment rebuilds all buttons; editing the list in place without assigning
            ' it again leaves the old buttons showing.
            LoadControls()
        End Set
    End Property

    <DefaultValue(96)>
    Public Property ButtonWidth As Integer
        Get
            Return m_intButtonWidth
        End Get
        Set(value As Integer)
            m_intButtonWidth = value
            ResizeControls()
        End Set
    End Property

    <DefaultValue(96)>
    Public Property ButtonHeight As Integer
        Get
            Return m_intButtonHeight
        End Get
        Set(value As Integer)
            m_intButtonHeight = value
            ResizeControls()
        End Set
    End Property

    Private Sub LoadControls()
        ' Copied to a list first, since disposing a child removes it from Controls while that
        ' collection is being enumerated.
        For Each ctlOld As Control In Controls.Cast(Of Control).ToList
            RemoveHandler ctlOld.Click, AddressOf Button_Click
            ctlOld.Dispose()
        Next
        Controls.Clear()

        If m_lstKits Is Nothing Then Exit Sub
        For Each pkKit In m_lstKits
            ' Caption is the description, a line break, then the cost as two-decimal currency in
            ' the current culture, e.g. 12.5 as "$12.50" under en-US.
            Dim butKit As New Button With {.Text = pkKit.PosKitDescription & vbCrLf & pkKit.PosKitCost.ToString("C2"), .Tag = pkKit, .Margin = New Padding(0), .Size = New Size(m_intButtonWidth, m_intButtonHeight), .UseVisualStyleBackColor = True}
            AddHandler butKit.Click, AddressOf Button_Click
            Controls.Add(butKit)
        Next
    End Sub

    Private Sub ResizeControls()
        ' Resizes every child control, whether or not LoadControls created it.
        For Each ctlButton As Control In Controls
            ctlButton.Size = New Size(m_intButtonWidth, m_intButtonHeight)
        Next
    End Sub

    Private Sub Button_Click(sender As Object, e As EventArgs)
        ' The sender is always one of the buttons from LoadControls, whose Tag holds its kit.
        RaiseEvent KitClicked(Me, New KitClickedEventArgs(CType(CType(sender, Control).Tag, DbPcsPosKit)))
    End Sub
End Class
