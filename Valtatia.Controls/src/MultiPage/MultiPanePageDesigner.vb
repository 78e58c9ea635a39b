Imports System.Windows.Forms.Design

Namespace MultiPageContainer.MultiPage
''' <summary>
''' Design-time support for a MultiPanePage: a scrollable container that other controls can be
''' dropped onto.
''' </summary>
Friend Class MultiPanePageDesigner
    Inherits ScrollableControlDesigner
End Class
End Namespace
