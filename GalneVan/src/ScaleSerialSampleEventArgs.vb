''' <summary>
''' Event data holding four raw byte segments (pre, header, body and footer) plus a decimal value.
''' The arrays are kept exactly as passed in, not copied.
''' </summary>
Public Class ScaleSerialSampleEventArgs
    Inherits EventArgs

    Public ReadOnly Property Pre As Byte()
    Public ReadOnly Property Header As Byte()
    Public ReadOnly Property Body As Byte()
    Public ReadOnly Property Footer As Byte()
    Public ReadOnly Property Value As Decimal

    Public Sub New(ByVal abytPre() As Byte, ByVal abytHeader() As Byte, ByVal abytBody() As Byte, ByVal abytFooter() As Byte, ByVal decValue As Decimal)
        Pre = abytPre
        Header = abytHeader
        Body = abytBody
        Footer = abytFooter
        Value = decValue
    End Sub
End Class
