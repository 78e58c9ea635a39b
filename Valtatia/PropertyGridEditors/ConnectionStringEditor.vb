Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

Namespace PropertyGridEditors
    ''' <summary>
    ''' Edits a SQL Server connection string in a property grid: a dialog that lists its keywords
    ''' (server, database, credentials, ...) in a grid of their own.
    ''' </summary>
    Public Class ConnectionStringEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            Dim scsbBuilder As SqlConnectionStringBuilder
            Try
                scsbBuilder = New SqlConnectionStringBuilder(If(TryCast(value, String), ""))
            Catch ex As ArgumentException
                scsbBuilder = New SqlConnectionStringBuilder()
            End Try
            Using frmEditor As New Form With {.Text = "Database connection", .Size = New Drawing.Size(450, 500),
                                               .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
                Dim pgConnection As New PropertyGrid With {.Dock = DockStyle.Fill, .SelectedObject = scsbBuilder, .ToolbarVisible = False}
                Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
                Dim butCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
                Dim butOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
                pnlButtons.Controls.AddRange({butCancel, butOk})
                frmEditor.Controls.AddRange({pgConnection, pnlButtons})
                frmEditor.AcceptButton = butOk
                frmEditor.CancelButton = butCancel

                Dim edsService = TryCast(provider?.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
                Dim drResult As DialogResult = If(edsService IsNot Nothing, edsService.ShowDialog(frmEditor), frmEditor.ShowDialog())
                Return If(drResult = DialogResult.OK, scsbBuilder.ConnectionString, value)
            End Using
        End Function
    End Class
End Namespace
