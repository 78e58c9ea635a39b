' Designer that lets a control be moved and resized only by its left and right edges, so its
' height can't be changed by dragging in the designer.
Imports System.Windows.Forms.Design
Imports System.ComponentModel
Imports System.Design

Public Class FixedHeightDesigner
    Inherits ControlDesigner

    Public Sub New()
        Me.AutoResizeHandles = True
    End Sub

    Public Overrides ReadOnly Property SelectionRules() As System.Windows.Forms.Design.SelectionRules
        Get
            Return SelectionRules.Moveable Or _
            SelectionRules.Visible Or _
            SelectionRules.LeftSizeable Or _
            SelectionRules.RightSizeable
        End Get
    End Property

End Class
