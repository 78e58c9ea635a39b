''' <summary>
''' Dialog that edits the Scanner2DeviceName setting. On load it checks the form's bounds and fills
''' the text box. OK saves the text and sets DialogResult.OK, which closes a modal form.
''' </summary>
Public Class frmConfigScannerValtatia2

    Private Sub frmConfigScannerValtatia2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)

        LoadScanner2()
    End Sub

    Private Sub butOK_Click(sender As System.Object, e As System.EventArgs) Handles butOK.Click

        SaveScanner2()
        DialogResult = DialogResult.OK


    End Sub

    Private Sub LoadScanner2()
        txtScanner2DeviceName.Text = Settings.Scanner2DeviceName
    End Sub

    Private Sub SaveScanner2()
        Settings.Scanner2DeviceName = txtScanner2DeviceName.Text
    End Sub


End Class
