''' <summary>
''' Checks that a DataGridViewBooleanColumn cell paints the column's TrueValue, FalseValue or
''' IndeterminateValue text for True, False and DBNull, by comparing bitmaps of the whole grid;
''' equal bitmaps mean that the same text was painted.
''' </summary>
Public Class DataGridViewBooleanColumnTests
    <Fact>
    Public Sub CellShowsTheColumnTextForItsValue()
        Using frm As New Form() With {.ClientSize = New Size(200, 100)}
            Dim dgv As New DataGridView() With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .RowHeadersVisible = False, .ColumnHeadersVisible = False}
            Dim dgvcActive As New DataGridViewBooleanColumn() With {.Width = 150, .TrueValue = "Yes", .FalseValue = "", .IndeterminateValue = "Yes"}
            dgv.Columns.Add(dgvcActive)
            dgv.Rows.Add(True)
            frm.Controls.Add(dgv)
            frm.Show()
            ' Clearing the selection keeps the highlight out of every bitmap, so only the cell
            ' text can make two of them differ.
            dgv.ClearSelection()
            Dim cell As DataGridViewCell = dgv.Rows(0).Cells(0)

            Dim bmpTrue As Bitmap = Render(dgv)
            cell.Value = False
            Dim bmpFalse As Bitmap = Render(dgv)
            Assert.False(SameImage(bmpTrue, bmpFalse))
            cell.Value = DBNull.Value
            ' DBNull paints IndeterminateValue, which here is the same "Yes" as True.
            Assert.True(SameImage(bmpTrue, Render(dgv)))
            cell.Value = True
            Assert.True(SameImage(bmpTrue, Render(dgv)))
            ' The text is read from the column when painted.
            dgvcActive.FalseValue = "Yes"
            cell.Value = False
            Assert.True(SameImage(bmpTrue, Render(dgv)))
            frm.Close()
        End Using
    End Sub
End Class
