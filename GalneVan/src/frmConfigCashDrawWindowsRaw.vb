' Lets the user choose an installed Windows printer and a cash-drawer pin and on/off timings,
' reading them from Settings when the form loads and writing them back only when OK is pressed.
Imports System.Drawing.Printing

Public Class frmConfigCashDrawWindowsRaw

    Public Property PrinterIndex As Integer

    Private Sub frmConfigPrinterSerial_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
        ' The combo is filled before the stored values are applied, so the saved printer name can
        ' line up with an installed printer.
        PopulatePrinters()
        LoadPrinter()
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        SavePrinter()

        ' Setting DialogResult closes the modal dialog after the values have been saved.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub PopulatePrinters()
        cmbPrinterName.Items.Clear()
        Dim _strPrinterName As String
        For Each _strPrinterName In PrinterSettings.InstalledPrinters
            cmbPrinterName.Items.Add(_strPrinterName)
        Next
    End Sub

    Private Sub LoadPrinter()
        cmbPrinterName.Text = Settings.WindowsCashDrawRawName
        ' The stored pin is used directly as a list position, and WinForms throws if it falls
        ' outside the combo's items.
        cmbCashDrawerPin.SelectedIndex = Settings.WindowsCashDrawerRawPin
        nudCashDrawerOnTime.Value = Settings.WindowsCashDrawerRawOnTime
        nudCashDrawerOffTime.Value = Settings.WindowsCashDrawerRawOffTime
    End Sub

    Private Sub SavePrinter()
        Settings.WindowsCashDrawRawName = cmbPrinterName.Text
        Settings.WindowsCashDrawerRawPin = cmbCashDrawerPin.SelectedIndex
        Settings.WindowsCashDrawerRawOnTime = nudCashDrawerOnTime.Value
        Settings.WindowsCashDrawerRawOffTime = nudCashDrawerOffTime.Value
    End Sub
End Class
