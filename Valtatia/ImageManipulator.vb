Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

''' <summary>
''' An image turned into the one-bit rows that thermal printers take: grey levels read from a
''' bitmap, optionally dithered, then packed eight dots a byte (a set bit prints black).
''' </summary>
Public Class ImageManipulator
    ' Brightness of each dot, 0 black to 1 white, row by row.
    Private ReadOnly m_asngPixels As Single()
    Private Shared ReadOnly ms_rndNoise As New Random()

    Public ReadOnly Property Width As Integer
    Public ReadOnly Property Height As Integer

    Private Sub New(intWidth As Integer, intHeight As Integer)
        Width = intWidth
        Height = intHeight
        ReDim m_asngPixels(intWidth * intHeight - 1)
    End Sub

    ''' <summary>Reads the bitmap's brightness; transparent parts count as white paper.</summary>
    Public Shared Function FromBitmap(bBitmap As Bitmap) As ImageManipulator
        Dim imImage As New ImageManipulator(bBitmap.Width, bBitmap.Height)
        Dim bdData As BitmapData = bBitmap.LockBits(New Rectangle(0, 0, bBitmap.Width, bBitmap.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
        Try
            Dim abytRow(bBitmap.Width * 4 - 1) As Byte
            For y As Integer = 0 To bBitmap.Height - 1
                Marshal.Copy(bdData.Scan0 + y * bdData.Stride, abytRow, 0, abytRow.Length)
                For x As Integer = 0 To bBitmap.Width - 1
                    ' BGRA order.
                    Dim sngLuma As Single = (0.114F * abytRow(x * 4) + 0.587F * abytRow(x * 4 + 1) + 0.299F * abytRow(x * 4 + 2)) / 255.0F
                    Dim sngAlpha As Single = abytRow(x * 4 + 3) / 255.0F
                    imImage.m_asngPixels(y * imImage.Width + x) = 1.0F - sngAlpha * (1.0F - sngLuma)
                Next
            Next
        Finally
            bBitmap.UnlockBits(bdData)
        End Try
        Return imImage
    End Function

    ''' <summary>
    ''' Adds triangular-distribution noise of up to half the black-to-white step to every dot and
    ''' settles it to black or white, so grey areas print as a mix of dots; pure black and white stay as they are.
    ''' </summary>
    Public Sub DitherPixels()
        SyncLock ms_rndNoise
            For i As Integer = 0 To m_asngPixels.Length - 1
                Dim sngNoise As Single = CSng(ms_rndNoise.NextDouble() + ms_rndNoise.NextDouble() - 1.0) * 0.5F
                m_asngPixels(i) = If(m_asngPixels(i) + sngNoise < 0.5F, 0.0F, 1.0F)
            Next
        End SyncLock
    End Sub

    ''' <summary>All rows, one after another.</summary>
    Public Function ToPrinterBytes(blnMsbFirst As Boolean) As Byte()
        Return ToPrinterBytesLines(blnMsbFirst).SelectMany(Function(abytLine) abytLine).ToArray()
    End Function

    ''' <summary>
    ''' Each row as (Width + 7) \ 8 bytes; the leftmost dot of each byte is its highest bit when
    ''' blnMsbFirst, else its lowest. Dots darker than mid-grey are set.
    ''' </summary>
    Public Function ToPrinterBytesLines(blnMsbFirst As Boolean) As IEnumerable(Of Byte())
        Dim lstLines As New List(Of Byte())
        Dim intRowBytes As Integer = (Width + 7) \ 8
        For y As Integer = 0 To Height - 1
            Dim abytLine(intRowBytes - 1) As Byte
            For x As Integer = 0 To Width - 1
                If m_asngPixels(y * Width + x) < 0.5F Then
                    abytLine(x \ 8) = abytLine(x \ 8) Or CByte(If(blnMsbFirst, &H80 >> (x Mod 8), 1 << (x Mod 8)))
                End If
            Next
            lstLines.Add(abytLine)
        Next
        Return lstLines
    End Function
End Class
