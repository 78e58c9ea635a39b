''' <summary>
''' Declares an empty public class that defines no fields or methods.
''' </summary>
Public Class frmPopupPerformLoyaltyApp

End Class
