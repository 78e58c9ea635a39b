Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

Namespace PropertyGridEditors
    ''' <summary>
    ''' Edits a SQL Server connection string in a property grid through the connection editor dialog of Valtatia.Controls,
    ''' which hands back the edited string on OK and the one it was given otherwise.
    ''' </summary>
    Public Class ConnectionStringEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            Using frmEditor As New Valtatia.Controls.frmDatabaseConnectionEditor With {.ConnectionString = CStr(value)}
                Dim edsService = TryCast(provider?.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
                If edsService IsNot Nothing Then edsService.ShowDialog(frmEditor) Else frmEditor.ShowDialog()
                Return frmEditor.ConnectionString
            End Using
        End Function
    End Class
End Namespace
