''' <summary>
''' Empty form class that declares no members, handlers or state.
''' </summary>
Public Class frmSaleTemplate

End Class
