' Collects a barcode, typed or scanned, in one text box exposed through Value. Load starts a scan
' receiver that Closing disposes. A scan is cut to 12 digits and accepted at once, as is reaching
' the end of the enter chain.
Imports Valtatia.Barcoding.Parsing
Imports Valtatia.Controls

Public Class frmPopupEnterBarcode

    Private WithEvents m_srScanner As ScanReceiver

    Private Sub frmPopupTextEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)

        atmManager.EnrolledTextboxes.AddRange({txtText})
        atmManager.ActiveTextbox = txtText

        m_srScanner = New ScanReceiver
        m_srScanner.Enabled = True
    End Sub

    Public Property Value As String
        Get
            Return txtText.Text
        End Get
        Set(ByVal strNewValue As String)
            txtText.Text = strNewValue
        End Set
    End Property

    Private Sub frmPopupEnterBarcode_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        m_srScanner.Dispose()
        m_srScanner = Nothing
    End Sub

    Private Sub m_srScanner_OnScanEvent(sender As Object, e As modPosEventArgs.ScannerEventArgs) Handles m_srScanner.OnScanEvent
        Dim strScannedBarcode As String

        ' Scans of 16 or more characters go through the EAN128 parser and its GTIN is used.
        ' Shorter scans pass unchanged.
        If e.ScannerData.Length >= 16 Then
            Dim p As New EAN128(e.ScannerData, False)
            strScannedBarcode = p.GTINBarcode
        Else
            strScannedBarcode = e.ScannerData
        End If

        ' If no GTIN comes back, the scan is ignored and the box keeps its text.
        If strScannedBarcode Is Nothing Then
            Return
        End If

        ' Drops the final check digit and, for 14 characters, also the leading digit. For example,
        ' 01234567890128 becomes 123456789012. Other lengths stay whole.
        If strScannedBarcode.Length = 13 Then
            'EAN-13 barcode
            strScannedBarcode = strScannedBarcode.Substring(0, 12)
        ElseIf strScannedBarcode.Length = 14 Then
            'GTIN-14 barcode
            strScannedBarcode = strScannedBarcode.Substring(1, 12)
        End If
        txtText.Text = strScannedBarcode
        butAccept.PerformClick()
    End Sub

    Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached
        butAccept.PerformClick()
    End Sub

End Class
