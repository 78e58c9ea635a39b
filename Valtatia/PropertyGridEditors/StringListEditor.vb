Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

Namespace PropertyGridEditors
    ''' <summary>Edits a List(Of String) in a property grid as text, one item a line.</summary>
    Public Class StringListEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
            ' Any value that is not a sequence of strings, Nothing included, opens the editor
            ' empty.
            Dim lstItems As IEnumerable(Of String) = TryCast(value, IEnumerable(Of String))
            ' The title is the property's display name, or Items when there is no context.
            Using frmEditor As New Form With {.Text = If(context?.PropertyDescriptor?.DisplayName, "Items"), .Size = New Drawing.Size(400, 300),
                                               .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
                Dim txtItems As New TextBox With {.Multiline = True, .AcceptsReturn = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill,
                                                  .Text = If(lstItems Is Nothing, "", String.Join(Environment.NewLine, lstItems))}
                Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
                Dim butCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
                Dim butOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
                pnlButtons.Controls.AddRange({butCancel, butOk})
                ' The Fill text box is added before the Bottom panel, so the panel is docked first
                ' and the text box fills only the space above it.
                frmEditor.Controls.AddRange({txtItems, pnlButtons})
                ' Escape closes with Cancel; there is no AcceptButton, so Enter adds a line in the
                ' text box instead of closing.
                frmEditor.CancelButton = butCancel

                ' In a property grid the editor service shows the dialog; without the service the
                ' form is shown on its own.
                Dim edsService = TryCast(provider?.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
                Dim drResult As DialogResult = If(edsService IsNot Nothing, edsService.ShowDialog(frmEditor), frmEditor.ShowDialog())
                ' Cancel, or closing the window, hands the original object back unchanged.
                If drResult <> DialogResult.OK Then Return value
                ' Each line is trimmed and blank lines are dropped, so the lines " a", "" and "b "
                ' give a and b. The result is always a new list, even when the text was not
                ' changed.
                Return txtItems.Lines.Select(Function(s) s.Trim()).Where(Function(s) s.Length > 0).ToList()
            End Using
        End Function
    End Class
End Namespace
