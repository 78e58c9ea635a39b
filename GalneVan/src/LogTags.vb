''' <summary>
''' Groups four constant tag strings; the private constructor keeps the class from being
''' instantiated.
''' </summary>
Public NotInheritable Class LogTags
    Public Const SCREENS As String = "Screens"
    Public Const POS_SYNC As String = "PosSync"
    Public Const SHIFT As String = "Shift"
    Public Const RECEIPT As String = "Receipt"

    Private Sub New()

    End Sub
End Class
