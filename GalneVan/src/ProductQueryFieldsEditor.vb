' Design-time modal editor for a list of strings in a property grid. It opens
' frmSearchScreenSettingsEditor seeded with the current value when that value is a List(Of
' String). It returns the dialog's SearchList on OK. Otherwise it returns the value it received,
' unchanged.
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class ProductQueryFieldsEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Using dlgEditor As New frmSearchScreenSettingsEditor
            If value IsNot Nothing AndAlso TypeOf (value) Is List(Of String) Then
                dlgEditor.SearchList = DirectCast(value, List(Of String))
            End If
            If dlgEditor.ShowDialog() = DialogResult.OK Then
                Return dlgEditor.SearchList
            End If
        End Using
        Return value
    End Function

End Class
