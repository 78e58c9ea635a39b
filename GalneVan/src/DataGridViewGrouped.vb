' Visually groups runs of equal consecutive values in one column of a grid bound to a DataTable.
' Formatting blanks every repeat after the first value in a run, and painting removes the borders
' between equal neighbours. Both overrides compare a cell with its neighbour by reference or by
' ToString text. They act only when DataSource is a DataTable that contains GroupedColumn and the
' cell's column has that DataPropertyName, ignoring case.
Imports System.ComponentModel

Public Class DataGridViewGrouped
    Inherits DataGridView

#Region " Properties "
    ''' <summary>
    ''' Names the DataTable column to group, matched against each grid column's DataPropertyName; an
    ''' empty value turns grouping off.
    ''' </summary>
    <Browsable(True), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    DefaultValue("")> _
    Public Property GroupedColumn As String = String.Empty

#End Region

#Region " Methods "
    ''' <summary>
    ''' Row 0 always keeps its text because it has no row above, so the values A, A, B display as A,
    ''' blank, B. Only the displayed value changes, and the cell's stored Value stays as it was.
    ''' </summary>
    Protected Overrides Sub OnCellFormatting(args As DataGridViewCellFormattingEventArgs)
        MyBase.OnCellFormatting(args)
        'Check Row and Col Range
        If args.RowIndex > 0 AndAlso DataSource IsNot Nothing AndAlso TypeOf DataSource Is DataTable _
        AndAlso Not String.IsNullOrEmpty(GroupedColumn) AndAlso CType(DataSource, DataTable).Columns.Contains(GroupedColumn) _
        AndAlso String.Equals(GroupedColumn, Columns(args.ColumnIndex).DataPropertyName, StringComparison.OrdinalIgnoreCase) _
        AndAlso IsRepeatedAbove(args.RowIndex, args.ColumnIndex) Then
            args.Value = String.Empty
            args.FormattingApplied = True
        End If
    End Sub
    ''' <summary>
    ''' Two Nothing values count as equal through the Is test. The comparison reads the neighbour's
    ''' stored Value, so a row above that was blanked during formatting still matches.
    ''' </summary>
    Private Function IsRepeatedAbove(intRowIndex As Integer, intColIndex As Integer) As Boolean
        If intRowIndex < 1 OrElse intRowIndex > Me.RowCount - 1 OrElse intColIndex < 0 OrElse intColIndex > Me.ColumnCount - 1 Then
            Return False
        End If
        Dim currCell As DataGridViewCell = Rows(intRowIndex).Cells(intColIndex)
        Dim aboveCell As DataGridViewCell = Rows(intRowIndex - 1).Cells(intColIndex)
        If (currCell.Value Is aboveCell.Value OrElse (currCell.Value IsNot Nothing AndAlso aboveCell.Value IsNot Nothing AndAlso currCell.Value.ToString() = aboveCell.Value.ToString())) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Mirrors IsRepeatedAbove using the next row; the last row returns False because the bound is
    ''' RowCount - 2.
    ''' </summary>
    Private Function IsRepeatedBelow(intRowIndex As Integer, intColIndex As Integer) As Boolean
        If intRowIndex < 0 OrElse intRowIndex > Me.RowCount - 2 OrElse intColIndex < 0 OrElse intColIndex > Me.ColumnCount - 1 Then
            Return False
        End If
        Dim currCell As DataGridViewCell = Rows(intRowIndex).Cells(intColIndex)
        Dim aboveCell As DataGridViewCell = Rows(intRowIndex + 1).Cells(intColIndex)
        If (currCell.Value Is aboveCell.Value OrElse (currCell.Value IsNot Nothing AndAlso aboveCell.Value IsNot Nothing AndAlso currCell.Value.ToString() = aboveCell.Value.ToString())) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Cells in a run lose their inner top and bottom borders, so the run draws as one block. Every
    ''' other cell, including header cells at index -1, gets the grid's own styles back.
    ''' </summary>
    Protected Overrides Sub OnCellPainting(args As DataGridViewCellPaintingEventArgs)
        MyBase.OnCellPainting(args)
        'Check Row and Col Range
        If args.RowIndex > -1 AndAlso args.ColumnIndex > -1 _
                AndAlso DataSource IsNot Nothing AndAlso TypeOf DataSource Is DataTable _
                AndAlso Not String.IsNullOrEmpty(GroupedColumn) Then
            'Check if the Column to Group is there in the datagrid.
            If CType(DataSource, DataTable).Columns.Contains(GroupedColumn) _
                    AndAlso String.Equals(GroupedColumn, Columns(args.ColumnIndex).DataPropertyName, StringComparison.OrdinalIgnoreCase) Then
                If IsRepeatedAbove(args.RowIndex, args.ColumnIndex) Then
                    args.AdvancedBorderStyle.Top = DataGridViewAdvancedCellBorderStyle.None
                Else
                    args.AdvancedBorderStyle.Top = Me.AdvancedCellBorderStyle.Top
                End If
                If IsRepeatedBelow(args.RowIndex, args.ColumnIndex) Then
                    args.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None
                Else
                    args.AdvancedBorderStyle.Bottom = Me.AdvancedCellBorderStyle.Bottom
                End If
            Else
                args.AdvancedBorderStyle.Top = Me.AdvancedCellBorderStyle.Top
                args.AdvancedBorderStyle.Bottom = Me.AdvancedCellBorderStyle.Bottom
            End If
        Else
            args.AdvancedBorderStyle.Top = Me.AdvancedCellBorderStyle.Top
            args.AdvancedBorderStyle.Bottom = Me.AdvancedCellBorderStyle.Bottom
        End If
    End Sub
#End Region
End Class
