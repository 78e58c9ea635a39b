Partial Public Class frmPopupProductOptions
    Private Class ChoiceEntry
        Public Property Chooser As ProductOptionChooser
        Public Property AssociatedLine As Line
        Public Sub New(pocChooser As ProductOptionChooser, lAssociatedLine As Line)
            Chooser = pocChooser
            AssociatedLine = lAssociatedLine
        End Sub
    End Class
End Class
