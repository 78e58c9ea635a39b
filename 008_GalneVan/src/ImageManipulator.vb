''' <summary>
''' A bitmap as grey levels that is dithered to black and white and packed into printer raster
''' bytes: one row after the other, eight pixels a byte, a set bit printing black.
''' </summary>
Public Class ImageManipulator
    Private ReadOnly m_asngPixels As Single(,)
    Private m_ablnBlack As Boolean(,)

    Public ReadOnly Property Width As Integer
    Public ReadOnly Property Height As Integer

    Private Sub New(intWidth As Integer, intHeight As Integer)
        Width = intWidth
        Height = intHeight
        ReDim m_asngPixels(intWidth - 1, intHeight - 1)
    End Sub

    ''' <summary>Reads the bitmap's brightness, 0 black to 1 white; transparent counts as white.</summary>
    Public Shared Function FromBitmap(bBitmap As Bitmap) As ImageManipulator
        Dim imResult As New ImageManipulator(bBitmap.Width, bBitmap.Height)
        For intY As Integer = 0 To bBitmap.Height - 1
            For intX As Integer = 0 To bBitmap.Width - 1
                Dim cPixel As Color = bBitmap.GetPixel(intX, intY)
                Dim sngAlpha As Single = cPixel.A / 255.0F
                imResult.m_asngPixels(intX, intY) = 1.0F - sngAlpha + sngAlpha * (0.299F * cPixel.R + 0.587F * cPixel.G + 0.114F * cPixel.B) / 255.0F
            Next
        Next
        Return imResult
    End Function

    ''' <summary>Floyd-Steinberg error diffusion to black and white.</summary>
    Public Sub DitherPixels()
        Dim asngWork As Single(,) = CType(m_asngPixels.Clone(), Single(,))
        ReDim m_ablnBlack(Width - 1, Height - 1)
        For intY As Integer = 0 To Height - 1
            For intX As Integer = 0 To Width - 1
                Dim sngOld As Single = asngWork(intX, intY)
                Dim sngNew As Single = If(sngOld < 0.5F, 0.0F, 1.0F)
                Dim sngError As Single = sngOld - sngNew
                m_ablnBlack(intX, intY) = (sngNew = 0.0F)
                If intX + 1 < Width Then asngWork(intX + 1, intY) += sngError * 7 / 16
                If intY + 1 < Height Then
                    If intX > 0 Then asngWork(intX - 1, intY + 1) += sngError * 3 / 16
                    asngWork(intX, intY + 1) += sngError * 5 / 16
                    If intX + 1 < Width Then asngWork(intX + 1, intY + 1) += sngError * 1 / 16
                End If
            Next
        Next
    End Sub

    ''' <summary>Every row, as ToPrinterBytesLines gives them, in one array.</summary>
    Public Function ToPrinterBytes(blnMsbLeft As Boolean) As Byte()
        Return ConcatArrays(ToPrinterBytesLines(blnMsbLeft).ToArray())
    End Function

    ''' <summary>
    ''' One array a row, (Width + 7) \ 8 bytes long. With blnMsbLeft the leftmost pixel is the
    ''' byte's high bit, otherwise its low bit. Without DitherPixels a pixel is black below half
    ''' brightness.
    ''' </summary>
    Public Function ToPrinterBytesLines(blnMsbLeft As Boolean) As List(Of Byte())
        Dim lstLines As New List(Of Byte())
        Dim intWidthBytes As Integer = (Width + 7) \ 8
        For intY As Integer = 0 To Height - 1
            Dim abytLine(intWidthBytes - 1) As Byte
            For intX As Integer = 0 To Width - 1
                Dim blnBlack As Boolean = If(m_ablnBlack IsNot Nothing, m_ablnBlack(intX, intY), m_asngPixels(intX, intY) < 0.5F)
                If blnBlack Then
                    Dim intBit As Integer = If(blnMsbLeft, 7 - (intX Mod 8), intX Mod 8)
                    abytLine(intX \ 8) = abytLine(intX \ 8) Or CByte(1 << intBit)
                End If
            Next
            lstLines.Add(abytLine)
        Next
        Return lstLines
    End Function
End Class
