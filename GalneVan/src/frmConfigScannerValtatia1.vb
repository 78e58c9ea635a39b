''' <summary>
''' Dialog that edits the Scanner1DeviceName setting. On load it checks the form's bounds and fills
''' the text box. OK saves the text and sets DialogResult.OK, which closes a modal form.
''' </summary>
Public Class frmConfigScannerValtatia1

    Private Sub frmConfigScannerValtatia1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)

        LoadScanner1()
    End Sub

    Private Sub butOK_Click(sender As System.Object, e As System.EventArgs) Handles butOK.Click

        SaveScanner1()
        DialogResult = DialogResult.OK


    End Sub

    Private Sub LoadScanner1()
        txtScanner1DeviceName.Text = Settings.Scanner1DeviceName
    End Sub

    Private Sub SaveScanner1()
        Settings.Scanner1DeviceName = txtScanner1DeviceName.Text
    End Sub


End Class
