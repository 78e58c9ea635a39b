''' <summary>
''' Edits a list of label-format file paths. On load, each path in FileList is wrapped in an entry
''' that holds the path and its file icon. The user adds files through an open-file dialog or
''' deletes the selected row. On OK, the caller's FileList is rewritten in place from the list box.
''' The list box is owner-drawn: MeasureItem sets the row height and DrawItem paints the icon and
''' then the path.
''' </summary>
Public Class frmConfigLabelListEditor
    ''' <summary>
    ''' Gap in pixels between the 16-pixel icon and the path text.
    ''' </summary>
    Private Const ITEM_PADDING As Integer = 1

    Public Property ListName As String
        Get
            Return Me.Text
        End Get
        Set(value As String)
            Me.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the form loads. On Cancel it is left untouched.
    ''' </summary>
    Public Property FileList As List(Of String)

    Public Property FileFilter As String

    ''' <summary>
    ''' Pairs a path with its icon, so the icon is looked up once per file rather than on every
    ''' repaint.
    ''' </summary>
    Private Class FileEntry
        Public ReadOnly Property FullPath As String
        Public ReadOnly Property Icon As Icon

        Private Sub New(strFullPath As String, iIcon As Icon)
            FullPath = strFullPath
            Icon = iIcon
        End Sub

        Public Shared Function Create(strFullPath As String) As FileEntry
            Return New FileEntry(strFullPath, FileIconHelper.GetFileIcon(strFullPath, False, False))
        End Function
    End Class

    Private Sub frmConfigLabelListEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)

        For Each _strFile As String In FileList
            lbFiles.Items.Add(FileEntry.Create(_strFile))
        Next
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        ' The same list instance is cleared and refilled, so the caller's reference sees the edits
        ' in list-box order.
        FileList.Clear()

        For Each _objFile As FileEntry In lbFiles.Items
            FileList.Add(_objFile.FullPath)
        Next

        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub lbFiles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbFiles.SelectedIndexChanged
        butDelete.Enabled = (lbFiles.SelectedIndex >= 0 AndAlso lbFiles.SelectedIndex < lbFiles.Items.Count)
    End Sub

    Private Sub butAdd_Click(sender As Object, e As EventArgs) Handles butAdd.Click
        Using _dlgOpenFile As New OpenFileDialog()
            _dlgOpenFile.Title = "Select Label Format"
            _dlgOpenFile.Filter = Me.FileFilter

            If _dlgOpenFile.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' When several names come back, each one is added. Otherwise the single FileName
                ' is used. Each Add selects the new row, and that selection enables Delete through
                ' SelectedIndexChanged.
                If _dlgOpenFile.FileNames IsNot Nothing AndAlso _dlgOpenFile.FileNames.Count > 1 Then
                    For Each _strFileName As String In _dlgOpenFile.FileNames
                        lbFiles.SelectedIndex = lbFiles.Items.Add(FileEntry.Create(_strFileName))
                    Next
                Else
                    lbFiles.SelectedIndex = lbFiles.Items.Add(FileEntry.Create(_dlgOpenFile.FileName))
                End If
            End If
        End Using
    End Sub

    Private Sub butDelete_Click(sender As Object, e As EventArgs) Handles butDelete.Click
        If lbFiles.SelectedIndex >= 0 AndAlso lbFiles.SelectedIndex < lbFiles.Items.Count Then
            ' Delete is disabled first because removing the row can leave nothing selected.
            butDelete.Enabled = False
            lbFiles.Items.RemoveAt(lbFiles.SelectedIndex)
        End If
    End Sub

    Private Sub lbFiles_MeasureItem(sender As Object, e As MeasureItemEventArgs) Handles lbFiles.MeasureItem
        ' At least 18 pixels, so a 16-pixel icon fits with a 1-pixel margin above and below.
        e.ItemHeight = Math.Max(lbFiles.Font.Height, 18)
    End Sub

    Private Sub lbFiles_DrawItem(sender As Object, e As DrawItemEventArgs) Handles lbFiles.DrawItem
        If e.Index >= 0 AndAlso e.Index < lbFiles.Items.Count Then
            Dim _objEntry As FileEntry = DirectCast(lbFiles.Items(e.Index), FileEntry)

            e.DrawBackground()
            e.DrawFocusRectangle()

            If _objEntry.Icon IsNot Nothing Then
                ' The icon is centred vertically and inset by the same margin on the left. For
                ' example, a height of 18 gives (18-16)/2 = 1, so the icon is drawn at X+1, Y+1.
                e.Graphics.DrawIcon(_objEntry.Icon, CInt(e.Bounds.X + (e.Bounds.Height - 16) / 2), CInt(e.Bounds.Y + (e.Bounds.Height - 16) / 2))
            End If

            ' The text starts past the margin, the icon and the padding. For a height of 18 that
            ' is 1+16+1 = 18 pixels.
            Dim _nTextOffset As Integer = CInt((e.Bounds.Height - 16) / 2 + 16 + ITEM_PADDING)

            Using _sbText As New SolidBrush(e.ForeColor)
                Using _sfText As New StringFormat(StringFormatFlags.NoWrap)
                    _sfText.LineAlignment = StringAlignment.Center
                    ' NoWrap keeps long paths on one line, clipped to the row.
                    e.Graphics.DrawString(_objEntry.FullPath, e.Font, _sbText, New Rectangle(e.Bounds.X + _nTextOffset, e.Bounds.Y, e.Bounds.Width - _nTextOffset, e.Bounds.Height), _sfText)
                End Using
            End Using
        End If
    End Sub
End Class
