''' <summary>
''' Edits the stored device name: on load it shows the Settings value, and OK writes the text box
''' back and closes with an OK result.
''' </summary>
Public Class frmConfigScaleValtatia
    Private Sub frmConfigScaleValtatia_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
        LoadScale()
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        SaveScale()

        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub LoadScale()
        txtDevice.Text = Settings.ScaleValtatiaDeviceName
    End Sub


    Private Sub SaveScale()
        ' The text is saved without validation, so blank text stores a blank name.
        Settings.ScaleValtatiaDeviceName = txtDevice.Text
    End Sub

End Class
