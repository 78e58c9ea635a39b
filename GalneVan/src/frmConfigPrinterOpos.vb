''' <summary>
''' Edits the language of one of two OPOS printers, picked by PrinterIndex: loading fills the combo
''' box from that printer's setting, and OK writes the selection back.
''' </summary>
Public Class frmConfigPrinterOpos
    ''' <summary>
    ''' Set this before the form is shown; only 0 and 1 are handled, and any other value makes load
    ''' or save cancel and close the form.
    ''' </summary>
    Public Property PrinterIndex As Integer

    Private Sub frmConfigPrinterOpos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadPrinter()
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        SavePrinter()
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub LoadPrinter()
        Select Case PrinterIndex
            Case 0
                ' The combo box items must be in the same order as the PrinterLanguageEnum values,
                ' because the index and the enum value are converted directly.
                cmbLanguage.SelectedIndex = CInt(Settings.OposPrinter1Language)
            Case 1
                cmbLanguage.SelectedIndex = CInt(Settings.OposPrinter2Language)
            Case Else
                DialogResult = Windows.Forms.DialogResult.Cancel
                Close()
                Exit Sub
        End Select
    End Sub
    Private Sub SavePrinter()
        Select Case PrinterIndex
            Case 0
                Settings.OposPrinter1Language = CType(cmbLanguage.SelectedIndex, PrinterLanguageEnum)
            Case 1
                Settings.OposPrinter2Language = CType(cmbLanguage.SelectedIndex, PrinterLanguageEnum)
            Case Else
                DialogResult = Windows.Forms.DialogResult.Cancel
                Close()
                Exit Sub
        End Select
    End Sub
End Class
