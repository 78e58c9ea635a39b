''' <summary>
''' Declares the form class with no members or handlers of its own.
''' </summary>
Public Class frmSecondaryTemplate

End Class
