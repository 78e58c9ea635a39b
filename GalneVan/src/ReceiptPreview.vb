' Previews a receipt bitmap at half size inside a picture box. Assigning Bitmap keeps the caller's
' image unchanged and shows a scaled copy that the control owns. The default and preferred widths
' are set so that a 576-pixel receipt, halved to 288, fits beside a vertical scroll bar.
Option Explicit On
Option Infer Off
Option Strict On


Public Class ReceiptPreview

    Private Const DISPLAY_WIDTH_PIXELS As Integer = 576
    Private Const RECEIPT_SCALE As Integer = 2

#Region "Properties"

    ''' <summary>
    ''' Receipt to display
    ''' </summary>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    <ComponentModel.Browsable(False)>
    Public Property Bitmap() As Bitmap
        Get
            Return m_bBitmap
        End Get
        Set(ByVal value As Bitmap)
            m_bBitmap = value
            DisplayBitmap(m_bBitmap)
        End Set
    End Property
    Private m_bBitmap As Bitmap

#End Region

#Region "Overridden Properties"

    Protected Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
        Get
            ' With a 17-pixel scroll bar this is 288 + 17 + 6 = 311, and the height comes from the
            ' base class.
            Return New Size(CInt((DISPLAY_WIDTH_PIXELS / RECEIPT_SCALE) + SystemInformation.VerticalScrollBarWidth + 6), MyBase.DefaultSize.Height)
        End Get
    End Property

#End Region

#Region "Overridden Methods"

    Public Overrides Function GetPreferredSize(ByVal proposedSize As System.Drawing.Size) As System.Drawing.Size
        Return New Size(CInt((DISPLAY_WIDTH_PIXELS / RECEIPT_SCALE) + SystemInformation.VerticalScrollBarWidth + 6), MyBase.GetPreferredSize(proposedSize).Height)
    End Function

#End Region

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub DisplayBitmap(ByVal bBitmap As Drawing.Bitmap)

        ' CInt rounds halves to even, so a 576x1201 receipt becomes 288x600.
        Dim bBitmapScaled As Bitmap = New Bitmap(CInt(bBitmap.Width / RECEIPT_SCALE), CInt(bBitmap.Height / RECEIPT_SCALE), Imaging.PixelFormat.Format32bppRgb)
        Using g As Graphics = Graphics.FromImage(bBitmapScaled)
            g.DrawImage(bBitmap, New Rectangle(0, 0, bBitmapScaled.Width, bBitmapScaled.Height), New Rectangle(0, 0, bBitmap.Width, bBitmap.Height), GraphicsUnit.Pixel)
            g.Flush()
        End Using

        ' The previous image is disposed only after the picture box holds the new one, so it never
        ' paints a disposed image.
        Dim bImage As Image = pbOutput.Image
        pbOutput.Image = bBitmapScaled
        If bImage IsNot Nothing Then
            bImage.Dispose()
        End If

    End Sub

End Class
