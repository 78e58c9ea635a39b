' Writes receipt content as raw bytes to a stream, translating each receipt entity into the bytes
' that the PrinterControlSequences instance supplies for it. Text goes out as ASCII and style
' entities as fixed control sequences. Barcodes, stored logos and bitmaps become sequences built
' from the entity data and the configured dot width. Before that, bitmaps are drawn by BitmapAlign
' onto a white canvas of the full width; the OPOS printer class reuses BitmapAlign. Callers send
' the reset sequence with Init before writing any entities.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO

Imports Valtatia.POS.ReceiptEntities

Public Class PrinterStream

    ''' <summary>
    ''' Destination of every write; this class never flushes or disposes it.
    ''' </summary>
    Private ReadOnly m_sStream As Stream
    ''' <summary>
    ''' Printable width in dots, passed to barcode sequences and used as the canvas width for
    ''' aligned bitmaps.
    ''' </summary>
    Private ReadOnly m_intWidthPixels As Integer
    Private ReadOnly m_pcsControl As PrinterControlSequences

    Public Sub New(ByVal sStream As Stream,
                   ByVal intWidthPixels As Integer,
                   ByVal pcsControl As PrinterControlSequences)
        m_sStream = sStream
        m_intWidthPixels = intWidthPixels
        m_pcsControl = pcsControl
    End Sub

    Public Sub Init()
        WriteBytes(m_pcsControl.Init)
    End Sub

    Public Sub PrintEntities(ByVal lstReceiptEntities As List(Of ReceiptEntity))
        For Each rectEntity As ReceiptEntity In lstReceiptEntities
            PrintEntity(rectEntity)
        Next
    End Sub

    Public Sub PrintEntity(ByVal reEntity As ReceiptEntity)
        ' Matches the exact runtime type, so a subclass of a listed entity type, or any unlisted
        ' type, writes nothing.
        Select Case reEntity.GetType
            Case GetType(ReceiptEntityText)
                WriteString(CType(reEntity, ReceiptEntityText).Text)
            Case GetType(ReceiptEntityBold)
                WriteBytes(m_pcsControl.Bold)
            Case GetType(ReceiptEntityUnderline)
                WriteBytes(m_pcsControl.Underline)
            Case GetType(ReceiptEntityWide)
                WriteBytes(m_pcsControl.Wide)
            Case GetType(ReceiptEntityNormal)
                WriteBytes(m_pcsControl.Normal)
            Case GetType(ReceiptEntityBarcode)
                WriteBytes(m_pcsControl.Barcode(CType(reEntity, ReceiptEntityBarcode).Text, 60, m_intWidthPixels))
            Case GetType(ReceiptEntityNVLogo)
                WriteBytes(m_pcsControl.NVLogo(CType(reEntity, ReceiptEntityNVLogo).Index))
            Case GetType(ReceiptEntityBitmap)
                Dim bBitmap As Bitmap = CType(reEntity, ReceiptEntityBitmap).Bitmap
                ' A bitmap entity without an image writes nothing.
                If Not (bBitmap Is Nothing) Then
                    ' The aligned copy is a new full-width image owned here and disposed once its
                    ' byte sequence has been built.
                    Using bAligned As Bitmap = BitmapAlign(bBitmap, CType(reEntity, ReceiptEntityBitmap).Alignment, m_intWidthPixels)
                        WriteBytes(m_pcsControl.Bitmap(bAligned, m_intWidthPixels))
                    End Using
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Returns a new white 24-bit bitmap exactly intWidthDots wide, holding the source placed by
    ''' the alignment; the caller owns it and must dispose it.
    ''' </summary>
    Public Shared Function BitmapAlign(ByVal bSource As Bitmap,
                                       ByVal haAlignment As HorizontalAlignment,
                                       ByVal intWidthDots As Integer) As Bitmap

        Dim intActualEntityWidth As Integer = Math.Min(bSource.Width, intWidthDots)
        ' The aspect ratio is kept and images are never scaled up. An 800x400 source on 576 dots
        ' becomes 576x288 (400 * 0.72), while a 300x100 source stays 300x100.
        Dim intActualEntityHeight As Integer = CInt(bSource.Height * (CSng(intActualEntityWidth) / bSource.Width))
        Dim bAligned As New Bitmap(intWidthDots, intActualEntityHeight, Imaging.PixelFormat.Format24bppRgb)
        Using gfAligned As Graphics = Graphics.FromImage(bAligned)
            gfAligned.Clear(Color.White)
            Dim rectDest As Rectangle
            Select Case haAlignment
                Case HorizontalAlignment.Left
                    rectDest = New Rectangle(0, 0, intActualEntityWidth, intActualEntityHeight)
                Case HorizontalAlignment.Center
                    ' The centre offset is half the spare width, rounded by CInt to the nearest
                    ' integer with ties to even: 300 wide on 576 gives 138, and a spare width of
                    ' 277 gives 138.5, which rounds to 138.
                    rectDest = New Rectangle(CInt((intWidthDots - intActualEntityWidth) / 2), 0, intActualEntityWidth, intActualEntityHeight)
                Case HorizontalAlignment.Right
                    rectDest = New Rectangle(intWidthDots - intActualEntityWidth, 0, intActualEntityWidth, intActualEntityHeight)
                ' Any other alignment value falls back to left placement.
                Case Else
                    rectDest = New Rectangle(0, 0, intActualEntityWidth, intActualEntityHeight)
            End Select
            gfAligned.DrawImage(bSource, rectDest)
            gfAligned.Flush()
        End Using
        Return bAligned
    End Function

    Public Sub WriteString(ByVal strData As String)
        ' ASCII encoding turns every non-ASCII character into '?', so only plain ASCII text prints
        ' as written.
        WriteBytes(System.Text.Encoding.ASCII.GetBytes(strData))
    End Sub

    Public Sub WriteByte(ByVal bytValue As Byte)
        m_sStream.Write(New Byte() {bytValue}, 0, 1)
    End Sub

    Public Sub WriteBytes(ByVal abytData() As Byte)
        m_sStream.Write(abytData, 0, abytData.Length)
    End Sub
End Class
