' Paints a read-only cell that shows a text label chosen by its owning column instead of the bound
' value. The base text-box cell paints only the background and selection background, then this
' code draws the label itself, then the base paints border, error icon and focus on top of it. The
' label is the column's TrueValue, FalseValue or IndeterminateValue, picked by whether the value
' is True, False or DBNull. The cell must belong to a DataGridViewBooleanColumn, because the cast
' at the start of Paint throws otherwise.
Imports System.Windows.Forms
Imports System.Drawing

Public Class DataGridViewBooleanCell
    Inherits DataGridViewTextBoxCell

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Overriden paint method from the DataGridViewCell.
    ''' </summary>
    ''' <param name="graphics"></param>
    ''' <param name="clipBounds"></param>
    ''' <param name="cellBounds"></param>
    ''' <param name="rowIndex"></param>
    ''' <param name="cellState"></param>
    ''' <param name="value"></param>
    ''' <param name="formattedValue"></param>
    ''' <param name="errorText"></param>
    ''' <param name="cellStyle"></param>
    ''' <param name="advancedBorderStyle"></param>
    ''' <param name="paintParts"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        ' The DataGridViewBooleanColumn contains the text that should be displayed when True or False is the value, get to that now:
        Dim booleanColumn As DataGridViewBooleanColumn = DirectCast(Me.OwningColumn, DataGridViewBooleanColumn)

        ' Only Paint the background:
        Dim myPaintParts As DataGridViewPaintParts = DataGridViewPaintParts.Background Or DataGridViewPaintParts.SelectionBackground
        ' Intersecting with the caller's paintParts keeps this pass from painting any part the
        ' grid did not ask for.
        myPaintParts = myPaintParts And paintParts
        ' The background goes down first so the text drawn below lands on top of it rather than
        ' being covered.
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, myPaintParts)

        ' Now do the content painting:
        If (paintParts And DataGridViewPaintParts.ContentForeground) = DataGridViewPaintParts.ContentForeground Then
            ' Paint the textual value:
            Dim strBooleanValue As String = Nothing

            ' Calculate the area in which to draw the text:
            Dim borderWidths As Rectangle = Me.BorderWidths(advancedBorderStyle)
            ' BorderWidths returns left and top widths in X and Y, so its Right and Bottom are the
            ' left+right and top+bottom totals; e.g. a 100x22 cell with 1-pixel borders on every
            ' side becomes a 98x20 area offset by (1,1).
            Dim textBounds As Rectangle = cellBounds
            textBounds.Offset(borderWidths.X, borderWidths.Y)
            textBounds.Width = textBounds.Width - borderWidths.Right
            textBounds.Height = textBounds.Height - borderWidths.Bottom

            ' Also take into account the padding:
            If cellStyle.Padding <> Padding.Empty Then
                ' Padding.Horizontal and Vertical are the Left+Right and Top+Bottom sums, so both
                ' sides are removed after shifting by Left and Top.
                textBounds.Offset(cellStyle.Padding.Left, cellStyle.Padding.Top)
                textBounds.Width = textBounds.Width - cellStyle.Padding.Horizontal
                textBounds.Height = textBounds.Height - cellStyle.Padding.Vertical
            End If

            ' Give the rectangle a small offset:
            textBounds.Offset(0, 1)
            ' Continuing the example, 98x20 shrinks to 96x17 and starts one pixel lower.
            textBounds.Width = textBounds.Width - 2
            textBounds.Height = textBounds.Height - 3

            ' Determine the value to draw:
            If TypeOf value Is DBNull Then
                ' DBNull, as from a database column with no value, shows the column's
                ' indeterminate text.
                strBooleanValue = booleanColumn.IndeterminateValue
            ElseIf TypeOf value Is Boolean Then
                ' Any value that is neither DBNull nor a Boolean, Nothing included, leaves
                ' strBooleanValue as Nothing, so no text is drawn.
                If CType(value, Boolean) Then
                    strBooleanValue = booleanColumn.TrueValue
                Else
                    strBooleanValue = booleanColumn.FalseValue
                End If
            End If

            ' Determine the color:
            Dim brushColor As Color
            ' Selected cells use the selection colour so the text stays readable over the
            ' selection background painted earlier.
            If (cellState And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
                brushColor = cellStyle.SelectionForeColor
            Else
                brushColor = cellStyle.ForeColor
            End If

            If strBooleanValue IsNot Nothing Then
                ' A narrow or short cell can shrink the area to zero or below after the
                ' subtractions, and then drawing is skipped.
                If textBounds.Width > 0 AndAlso textBounds.Height > 0 Then
                    ' Draw the text:
                    Using fontBrush As New SolidBrush(brushColor)
                        ' NoWrap keeps the label on a single line inside the rectangle.
                        Using drawFormat As New StringFormat(StringFormatFlags.NoWrap)
                            ' Each of the nine grid alignments maps to a horizontal (Alignment)
                            ' and vertical (LineAlignment) StringAlignment; any other value, such
                            ' as NotSet, keeps the StringFormat defaults of Near and Near.
                            Select Case cellStyle.Alignment
                                Case DataGridViewContentAlignment.TopLeft
                                    drawFormat.Alignment = StringAlignment.Near
                                    drawFormat.LineAlignment = StringAlignment.Near

                                Case DataGridViewContentAlignment.TopCenter
                                    drawFormat.Alignment = StringAlignment.Center
                                    drawFormat.LineAlignment = StringAlignment.Near

                                Case DataGridViewContentAlignment.TopRight
                                    drawFormat.Alignment = StringAlignment.Far
                                    drawFormat.LineAlignment = StringAlignment.Near

                                Case DataGridViewContentAlignment.MiddleLeft
                                    drawFormat.Alignment = StringAlignment.Near
                                    drawFormat.LineAlignment = StringAlignment.Center

                                Case DataGridViewContentAlignment.MiddleCenter
                                    drawFormat.Alignment = StringAlignment.Center
                                    drawFormat.LineAlignment = StringAlignment.Center

                                Case DataGridViewContentAlignment.MiddleRight
                                    drawFormat.Alignment = StringAlignment.Far
                                    drawFormat.LineAlignment = StringAlignment.Center

                                Case DataGridViewContentAlignment.BottomLeft
                                    drawFormat.Alignment = StringAlignment.Near
                                    drawFormat.LineAlignment = StringAlignment.Far

                                Case DataGridViewContentAlignment.BottomCenter
                                    drawFormat.Alignment = StringAlignment.Center
                                    drawFormat.LineAlignment = StringAlignment.Far

                                Case DataGridViewContentAlignment.BottomRight
                                    drawFormat.Alignment = StringAlignment.Far
                                    drawFormat.LineAlignment = StringAlignment.Far
                            End Select

                            graphics.DrawString(strBooleanValue, cellStyle.Font, fontBrush, textBounds, drawFormat)
                        End Using
                    End Using
                End If
            End If
        End If

        ' Now do the paint for everything but the background:
        myPaintParts = DataGridViewPaintParts.Border Or DataGridViewPaintParts.ErrorIcon Or DataGridViewPaintParts.Focus
        ' This second pass comes after the text so the border and focus rectangle are drawn over
        ' it.
        myPaintParts = myPaintParts And paintParts
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, myPaintParts)
    End Sub
End Class
