Imports System.Drawing
Imports System.Drawing.Text

Namespace POS.ReceiptRendering
    ''' <summary>The character cell sizes of a receipt printer's fonts.</summary>
    Public Enum FontSize
        ''' <summary>8 x 16 dots.</summary>
        Small
        ''' <summary>12 x 24 dots, the usual thermal printer font.</summary>
        Medium
        ''' <summary>16 x 32 dots.</summary>
        Large
        ''' <summary>24 x 48 dots.</summary>
        Huge
        ''' <summary>32 x 64 dots.</summary>
        Massive
        ''' <summary>24 x 24 dots: the medium font at double width.</summary>
        X2Wide
    End Enum

    <Flags>
    Public Enum CharFlags
        Regular = 0
        Bold = 1
        Underline = 2
        DoubleWide = 4
        DoubleHigh = 8
    End Enum

    ''' <summary>
    ''' A fixed-pitch font that draws one character a cell, as a receipt printer does: the glyphs of a
    ''' monospaced system font stretched to the cell, crisp (one bit a pixel).
    ''' </summary>
    Public Class ReceiptFont
        Private Shared ReadOnly ms_rfFont12x24 As New ReceiptFont(Global.Valtatia.POS.ReceiptRendering.FontSize.Medium)

        Private ReadOnly m_fntRegular As Font
        Private ReadOnly m_fntBold As Font
        Private ReadOnly m_szGlyph As SizeF
        Private ReadOnly m_objLock As New Object

        Public ReadOnly Property CharWidth As Integer
        Public ReadOnly Property CharHeight As Integer

        Public Shared ReadOnly Property Font12x24 As ReceiptFont
            Get
                Return ms_rfFont12x24
            End Get
        End Property

        Public Sub New(fsSize As Global.Valtatia.POS.ReceiptRendering.FontSize)
            Select Case fsSize
                Case Global.Valtatia.POS.ReceiptRendering.FontSize.Small : CharWidth = 8 : CharHeight = 16
                Case Global.Valtatia.POS.ReceiptRendering.FontSize.Large : CharWidth = 16 : CharHeight = 32
                Case Global.Valtatia.POS.ReceiptRendering.FontSize.Huge : CharWidth = 24 : CharHeight = 48
                Case Global.Valtatia.POS.ReceiptRendering.FontSize.Massive : CharWidth = 32 : CharHeight = 64
                Case Global.Valtatia.POS.ReceiptRendering.FontSize.X2Wide : CharWidth = 24 : CharHeight = 24
                Case Else : CharWidth = 12 : CharHeight = 24
            End Select
            m_fntRegular = New Font(FontFamily.GenericMonospace, CharHeight, FontStyle.Regular, GraphicsUnit.Pixel)
            m_fntBold = New Font(FontFamily.GenericMonospace, CharHeight, FontStyle.Bold, GraphicsUnit.Pixel)
            Using bmpMeasure As New Bitmap(1, 1)
                Using gMeasure As Graphics = Graphics.FromImage(bmpMeasure)
                    m_szGlyph = gMeasure.MeasureString("M", m_fntRegular, PointF.Empty, StringFormat.GenericTypographic)
                End Using
            End Using
        End Sub

        ''' <summary>The cell that a character with these flags takes.</summary>
        Public ReadOnly Property FontSize(cfFlags As CharFlags) As Size
            Get
                Return New Size(If(cfFlags.HasFlag(CharFlags.DoubleWide), CharWidth * 2, CharWidth),
                                If(cfFlags.HasFlag(CharFlags.DoubleHigh), CharHeight * 2, CharHeight))
            End Get
        End Property

        ''' <summary>Draws chrChar in black in its cell, whose top left corner is at (intX, intY).</summary>
        Public Sub DrawCharacter(gCanvas As Graphics, chrChar As Char, intX As Integer, intY As Integer, blnBold As Boolean, blnUnderline As Boolean, blnWide As Boolean, blnHigh As Boolean)
            Dim szCell As Size = FontSize(If(blnWide, CharFlags.DoubleWide, CharFlags.Regular) Or If(blnHigh, CharFlags.DoubleHigh, CharFlags.Regular))
            If Not Char.IsWhiteSpace(chrChar) Then
                Dim gsState = gCanvas.Save()
                gCanvas.TextRenderingHint = TextRenderingHint.SingleBitPerPixelGridFit
                gCanvas.TranslateTransform(intX, intY)
                gCanvas.ScaleTransform(szCell.Width / m_szGlyph.Width, szCell.Height / m_szGlyph.Height)
                ' GDI+ fonts may not be used from two threads at once.
                SyncLock m_objLock
                    gCanvas.DrawString(chrChar, If(blnBold, m_fntBold, m_fntRegular), Brushes.Black, 0, 0, StringFormat.GenericTypographic)
                End SyncLock
                gCanvas.Restore(gsState)
            End If
            If blnUnderline Then
                Dim intThickness As Integer = Math.Max(1, CharHeight \ 12)
                gCanvas.FillRectangle(Brushes.Black, intX, intY + szCell.Height - intThickness, szCell.Width, intThickness)
            End If
        End Sub
    End Class
End Namespace
