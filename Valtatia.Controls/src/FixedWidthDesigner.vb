' Designer that lets a control be moved and resized only by its top and bottom edges, so its width
' can't be changed by dragging in the designer.
Imports System.Windows.Forms.Design
Imports System.ComponentModel
Imports System.Design

Public Class FixedWidthDesigner
    Inherits ControlDesigner

    Public Sub New()
        Me.AutoResizeHandles = True
    End Sub

    Public Overrides ReadOnly Property SelectionRules() As System.Windows.Forms.Design.SelectionRules
        Get
            Return SelectionRules.Moveable Or _
            SelectionRules.Visible Or _
            SelectionRules.TopSizeable Or _
            SelectionRules.BottomSizeable
        End Get
    End Property

End Class
