''' <summary>
''' Edits the settings kept in the [Config] table (every ConfigEntry property of Config) in a
''' property grid that the text box filters by name or description. Save writes them back; Cancel
''' reloads the table, dropping the edits.
''' </summary>
Public Class frmConfigTableEditor

    Private m_blnSaved As Boolean

    Private Sub frmConfigTableEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
        fpgConfig.SelectedObject = Config
    End Sub

    Private Sub txtFilter_TextChanged(sender As Object, e As EventArgs) Handles txtFilter.TextChanged
        fpgConfig.PropertyFilter = txtFilter.Text
    End Sub

    Private Sub butSave_Click(sender As Object, e As EventArgs) Handles butSave.Click
        Config.SaveConfig(g_strConnectionString)
        m_blnSaved = True
        ApplicationMessager.OnAppConfigChanged()
        DialogResult = DialogResult.OK
    End Sub

    Private Sub frmConfigTableEditor_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The grid edits the live settings, so leaving without saving reads the table again.
        If Not m_blnSaved Then
            Config.LoadConfig(g_strConnectionString)
        End If
    End Sub

End Class
