''' <summary>
''' Base for barcode scanners: subclasses call OnBarcodeScanned to raise BarcodeScanned, and
''' implement DeviceEnabled and OnWatchdog.
''' </summary>
Public MustInherit Class clsScanner
    Public Event BarcodeScanned(ByVal strBarcode As String)

    Protected Sub OnBarcodeScanned(ByVal strBarcode As String)
        RaiseEvent BarcodeScanned(strBarcode)
    End Sub

    Public MustOverride Property DeviceEnabled As Boolean

    Public MustOverride Sub OnWatchdog(ByVal blnEnabled As Boolean)

End Class
