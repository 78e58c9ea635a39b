' Draws a byte array as a hex dump, 16 bytes per line, each line showing hex pairs, a " : "
' separator and a printable-character column. Setting Value stores the array and schedules a
' redraw. Redraw formats the bytes through Hexify and paints each line one font height below the
' previous one. In design mode it shows a single line of zero bytes instead of real data.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Partial Public Class HexDisplay
    Inherits ControlBase

    Private Const LINE_LENGTH_BYTES As Integer = 16
    Private Const ADDRESS_LENGTH As Integer = 0

    Private m_abytValue As Byte()

    <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Property Value As Byte()
        Set(value As Byte())
            m_abytValue = value
            ScheduleRedraw()
        End Set
        Get
            Return m_abytValue
        End Get
    End Property

    Protected Overrides Sub Redraw(gGraphics As Graphics)
        Dim colLines As List(Of String)

        If DesignMode Then
            ' A placeholder line of 16 zero bytes gives the designer something to lay out, since
            ' Value is hidden from designer serialization.
            colLines = Hexify(Enumerable.Repeat(Of Byte)(0, LINE_LENGTH_BYTES).ToArray)
        Else
            colLines = Hexify(m_abytValue)
        End If

        gGraphics.Clear(Me.BackColor)
        Dim intY As Integer = 0

        Using sbBrush As New SolidBrush(Me.ForeColor)
            Using sfStringFormat As New StringFormat(StringFormatFlags.NoWrap Or StringFormatFlags.NoClip)
                For Each strLine In colLines
                    gGraphics.DrawString(strLine, Me.Font, sbBrush, New PointF(0, intY), sfStringFormat)
                    ' Lines are stacked by Font.Height with NoClip and NoWrap, so text past the
                    ' control's bounds is simply not visible.
                    intY += Me.Font.Height
                Next
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Each byte appends " XX", so a full line's hex text is 48 characters. Substring(1) drops the
    ''' leading space, and padding of 48 minus the builder length keeps the separator aligned. For 3
    ''' bytes the builder holds 9 characters, giving 8 hex characters plus 39 spaces, the same 47
    ''' columns as a full line. Nothing or an empty array gives an empty list.
    ''' </summary>
    Private Function Hexify(abytData As Byte()) As List(Of String)
        Dim colLines As New List(Of String)
        Dim strAddress As String = String.Empty
        Dim hex As New Text.StringBuilder(64)
        Dim ascii As New Text.StringBuilder(LINE_LENGTH_BYTES)
        If abytData IsNot Nothing Then
            For i As Integer = 0 To abytData.Length - 1
                ' A line is flushed when the next 16-byte block starts, not after its 16th byte,
                ' so the last line, full or partial, is flushed after the loop.
                If i Mod LINE_LENGTH_BYTES = 0 Then
                    If hex.Length > 0 OrElse ascii.Length > 0 Then
                        colLines.Add(hex.ToString.Substring(1) & New String(" "c, 3 * LINE_LENGTH_BYTES - hex.Length) & " : " & ascii.ToString)
                        hex.Remove(0, hex.Length)
                        ascii.Remove(0, ascii.Length)
                    End If
                End If
                hex.Append(" " & abytData(i).ToString("X2"))
                ' Control bytes below 32 show as '.', while values from 128 up go through Chr and
                ' appear as characters of the system ANSI code page.
                If abytData(i) < 32 Then
                    ascii.Append(".")
                Else
                    ascii.Append(Chr(abytData(i)))
                End If
            Next
            If hex.Length > 0 OrElse ascii.Length > 0 Then
                colLines.Add(hex.ToString.Substring(1) & New String(" "c, 3 * LINE_LENGTH_BYTES - hex.Length) & " : " & ascii.ToString)
            End If
        End If
        Return colLines
    End Function
End Class
