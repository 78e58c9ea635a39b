' Shows one image centred in the client area, sized according to SizeMode. In ScaleToFitInside
' mode, the leftover area is filled with a blurred, faded, enlarged copy of the same image.
' Setting Image or SizeMode invalidates the control. OnPaint works out the drawn size from the
' mode, paints the blurred backdrop through DrawImageBackground when needed, and then draws the
' image into a centred rectangle. The control takes no focus and relies on the standard background
' painting with BackColor.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

''' <summary>
''' A control for displaying an image on the secondary screen
''' </summary>
Public Class SecondaryScreemImageDisplay
    Inherits Control

#Region "Member Variables"

    ''' <summary>
    ''' Blur radius in pixels passed to ImageBlur.BlurImage. It is also the margin added on every
    ''' side of the backdrop bitmap, so the edges of the blur fall outside the visible area.
    ''' </summary>
    Private Const BLUR_SIZE As Integer = 32

    Private m_iImage As Image = Nothing
    Private m_ssiseSizeMode As SecondaryScreenImageSizingEnum = SecondaryScreenImageSizingEnum.CenterAndClip

#End Region

#Region "Override Properties"

    ''' <summary>
    ''' The image loaded into this control
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Property Image As Image
        Get
            Return m_iImage
        End Get
        Set(value As Image)
            ' Any assignment repaints, including the same image or Nothing. The control only keeps
            ' a reference and does not dispose the image itself.
            m_iImage = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' How to size the image at this resolution
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>
    Public Property SizeMode As SecondaryScreenImageSizingEnum
        Get
            Return m_ssiseSizeMode
        End Get
        Set(value As SecondaryScreenImageSizingEnum)
            If m_ssiseSizeMode.Equals(value) = False Then
                m_ssiseSizeMode = value
                Invalidate()
            End If
        End Set
    End Property

    Protected Overrides ReadOnly Property DefaultSize As Size
        Get
            Return New Size(100, 50)
        End Get
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Instantiates a new secondary screen image display control
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'Define styles
        Me.SetStyle(ControlStyles.Opaque Or ControlStyles.Selectable, False)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or _
                    ControlStyles.SupportsTransparentBackColor, True)
        MyClass.TabStop = False
    End Sub

#End Region

#Region "Overrides"

    ''' <summary>
    ''' Redraws the control
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim iMetrics As Rectangle
        Dim intWidth, intHeight As Integer
        ' Any exception while sizing or drawing is swallowed: a failing image leaves only the
        ' painted background, and the base OnPaint still runs.
        Try
            'Don't draw if we don't have an image
            If m_iImage IsNot Nothing Then
                ' Example with an 800x600 client and a 400x400 image. CenterAndClip draws 400x400
                ' at (200,100). ScaleToFitInside uses min(2, 1.5) = 1.5, giving 600x600 at
                ' (100,0). ScaleToFitOutside uses max(2, 1.5) = 2, giving 800x800 at (0,-100), so
                ' 100 pixels at the top and at the bottom fall outside the client.
                Select Case m_ssiseSizeMode
                    Case SecondaryScreenImageSizingEnum.CenterAndClip
                        intWidth = m_iImage.Width
                        intHeight = m_iImage.Height
                    Case SecondaryScreenImageSizingEnum.ScaleToFitInside
                        Dim sngScale As Single = Math.Min(ClientSize.Width / m_iImage.Width, ClientSize.Height / m_iImage.Height)
                        intWidth = m_iImage.Width * sngScale
                        intHeight = m_iImage.Height * sngScale
                        ' The backdrop is painted before the image so the scaled image sits on top
                        ' of it. ScaleToFitInsideNoBackground computes the same size but skips
                        ' this step.
                        DrawImageBackground(e.Graphics)
                    Case SecondaryScreenImageSizingEnum.ScaleToFitOutside
                        Dim sngScale As Single = Math.Max(ClientSize.Width / m_iImage.Width, ClientSize.Height / m_iImage.Height)
                        intWidth = m_iImage.Width * sngScale
                        intHeight = m_iImage.Height * sngScale
                    Case SecondaryScreenImageSizingEnum.ScaleToFitInsideNoBackground
                        Dim sngScale As Single = Math.Min(ClientSize.Width / m_iImage.Width, ClientSize.Height / m_iImage.Height)
                        intWidth = m_iImage.Width * sngScale
                        intHeight = m_iImage.Height * sngScale
                End Select
                'Calculate render rectangle
                iMetrics = New Rectangle((ClientSize.Width - intWidth) / 2, _
                                         (ClientSize.Height - intHeight) / 2, _
                                         intWidth, _
                                         intHeight)
                e.Graphics.DrawImage(m_iImage, iMetrics)
            End If
        Catch
        End Try
        ' The base class is called last, so the Paint event is raised after the image is drawn and
        ' handlers draw on top of it.
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>
    ''' Builds the backdrop in a temporary bitmap that is BLUR_SIZE larger on each side than the
    ''' client, fills it with the image scaled to cover it, blurs it and draws it at a quarter
    ''' opacity. Example: an 800x600 client gives an 864x664 temp bitmap, and a 400x400 image scales
    ''' by max(2.16, 1.66) = 2.16 to 864x864 at (0,-100).
    ''' </summary>
    Private Sub DrawImageBackground(ByVal gGraphics As Graphics)
        Dim intWidth, intHeight As Integer
        Dim iMetrics As Rectangle
        Dim sngScale As Single
        Using iTempImage As New Bitmap(Me.ClientSize.Width + (BLUR_SIZE * 2), Me.ClientSize.Height + (BLUR_SIZE * 2), PixelFormat.Format32bppArgb)
            Using gTempGraphics As Graphics = Graphics.FromImage(iTempImage)
                ' Cover scaling (the larger of the two ratios) leaves no empty pixels in the temp
                ' bitmap, so the image content reaches every edge before it is blurred.
                sngScale = Math.Max(iTempImage.Width / m_iImage.Width, iTempImage.Height / m_iImage.Height)
                intWidth = m_iImage.Width * sngScale
                intHeight = m_iImage.Height * sngScale
                iMetrics = New Rectangle((iTempImage.Width - intWidth) / 2, _
                                         (iTempImage.Height - intHeight) / 2, _
                                         intWidth, _
                                         intHeight)
                gTempGraphics.DrawImage(m_iImage, iMetrics)
            End Using

            Dim cColor As Color = Me.BackColor

            'Draw it into a background, darker for chrome emulation
            Using attrCM As New ImageAttributes
                ' Red, green and blue pass through unchanged while the alpha row is scaled to
                ' 0.25. The blurred copy keeps its colours but is drawn at a quarter of its
                ' opacity over the BackColor already painted beneath.
                Dim cmMapping As ColorMatrix = New ColorMatrix(New Single()() _
                                                               {New Single() _
                                                               {1.0F, 0, 0, 0, 0}, New Single() _
                                                               {0, 1.0F, 0, 0, 0}, New Single() _
                                                               {0, 0, 1.0F, 0, 0}, New Single() _
                                                               {0, 0, 0, 0.25F, 0}, New Single() _
                                                               {0, 0, 0, 0, 1.0F}})
                attrCM.SetColorMatrix(cmMapping)

                'Blur the portion outside
                Using bBlurred As Bitmap = ImageBlur.BlurImage(iTempImage, BLUR_SIZE)
                    ' Drawn offset by -BLUR_SIZE at the temp size, so the BLUR_SIZE margin on each
                    ' side falls past the client edges and is clipped.
                    gGraphics.DrawImage(bBlurred, _
                                        New Rectangle(-BLUR_SIZE, -BLUR_SIZE, iTempImage.Width, iTempImage.Height), _
                                        0, _
                                        0, _
                                        iTempImage.Width, _
                                        iTempImage.Height, _
                                        GraphicsUnit.Pixel, _
                                        attrCM)
                End Using
            End Using
        End Using
    End Sub

#End Region

End Class
