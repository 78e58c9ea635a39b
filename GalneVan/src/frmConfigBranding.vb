''' <summary>
''' Lets the user pick an application branding: on load, every Style.BrandingEnum name is listed
''' with the current Style.Branding preselected, and on OK the chosen name is parsed back and
''' stored, with a restart notice shown only when the value changed.
''' </summary>
Public Class frmConfigBranding
    Private Sub frmConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PopulateBranding()
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        ' Parsing the combo text relies on the items being exact enum names, as PopulateBranding
        ' adds them.
        Dim brandingSetting As Style.BrandingEnum = [Enum].Parse(GetType(Style.BrandingEnum), cbBranding.Text)
        If Style.Branding <> brandingSetting Then
            Style.Branding = brandingSetting
            MsgBox("Application must be restarted for changes to take effect.", vbOKOnly + vbInformation, "Restart Required")
        End If


        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub PopulateBranding()
        cbBranding.Items.Clear()
        For Each i As Style.BrandingEnum In [Enum].GetValues(GetType(Style.BrandingEnum))
            cbBranding.Items.Add([Enum].GetName(GetType(Style.BrandingEnum), i))
            ' Count - 1 is the index of the item just added, so the current branding ends up
            ' selected.
            If Style.Branding = i Then cbBranding.SelectedIndex = cbBranding.Items.Count - 1
        Next
    End Sub
End Class
