''' <summary>
''' Base for scanner sources: subclasses pass raw reads to OnBarcodeScanned, which strips every NUL,
''' CR and LF before raising BarcodeScanned, and implement DeviceEnabled and OnWatchdog to control
''' and restore the device.
''' </summary>
Public MustInherit Class Scanner

#Region "Events"

    Public Event BarcodeScanned(ByVal strBarcode As String)

#End Region

#Region "Construction/Deconstruction"

    Protected Sub New()

    End Sub

#End Region

#Region "Public Methods"

    Public MustOverride Sub OnWatchdog(ByVal blnEnabled As Boolean)

#End Region

#Region "Public Properties"

    Public MustOverride Property DeviceEnabled() As Boolean

#End Region

#Region "Protected Methods"

    Protected Sub OnBarcodeScanned(ByVal strBarcode As String)

        RaiseEvent BarcodeScanned(strBarcode.Replace(Chr(0), "").Replace(Chr(13), "").Replace(Chr(10), ""))

    End Sub

#End Region

End Class
