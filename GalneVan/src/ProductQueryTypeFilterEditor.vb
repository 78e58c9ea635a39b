' Design-time modal editor for a list of product type IDs. It seeds
' frmProductQueryTypeFilterEditor with the current value when that value is a List(Of Integer). It
' returns the dialog's TypeFilter on OK. Otherwise it returns the original value.
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class ProductQueryTypeFilterEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Using dlgEditor As New frmProductQueryTypeFilterEditor
            If value IsNot Nothing AndAlso TypeOf (value) Is List(Of Integer) Then
                dlgEditor.TypeFilter = DirectCast(value, List(Of Integer))
            End If
            If dlgEditor.ShowDialog() = DialogResult.OK Then
                Return dlgEditor.TypeFilter
            End If
        End Using
        Return value
    End Function

End Class
