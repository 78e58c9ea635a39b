' Renders a logo as a PNG image: a black vector emblem drawn from fractional coordinates, and
' below it a rounded bar with a black fill whose width follows a caller-supplied ratio and four
' tick marks rising from its bottom edge. GenerateCoolLogoBitmap lays out the canvas, fills the
' path returned by GenerateLogo, and then calls DrawScale for the bar. DrawScale uses
' CreateRoundedRect both as its clip and as its outline. GenerateCoolLogoBytes encodes that bitmap
' as PNG and disposes it, and GenerateCoolLogoBase64 turns those bytes into a Base64 string. No
' state is kept between calls; every size comes from the constants and the ratio.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO

Public Class CoolLogoGenerator
    ''' <summary>
    ''' Pixel size of the emblem area; the border and bar sizes below are derived from these two
    ''' values.
    ''' </summary>
    Const LOGO_WIDTH As Single = 822
    Const LOGO_HEIGHT As Single = 723
    ''' <summary>
    ''' Fraction of LOGO_WIDTH: doubled for the outer margin on every side, and used once for the
    ''' gap between the emblem and the bar.
    ''' </summary>
    Const IMAGE_BORDER As Single = 0.05
    Const IMAGE_SEPARATION As Single = 0.05
    ''' <summary>
    ''' Bar height as a fraction of LOGO_HEIGHT: 723 * 0.3 = 216.9, stored as 217.
    ''' </summary>
    Const BAR_HEIGHT_RATIO As Single = 0.3
    ''' <summary>
    ''' Outline and tick thickness as a fraction of the bar width: 822 * 0.033 = 27.126 px.
    ''' </summary>
    Const LINE_THICKNESS_RATIO As Single = 0.033
    ''' <summary>
    ''' Share of the bar's inner height, measured from the top, that the meter fill covers.
    ''' </summary>
    Const FILL_HEIGHT_RATIO As Single = 0.75

    ''' <summary>
    ''' Same image as GenerateCoolLogoBytes, returned as Base64 text; the ratio is passed through
    ''' unchanged.
    ''' </summary>
    Public Shared Function GenerateCoolLogoBase64(sngMeterWidthRatio As Single) As String
        Return Convert.ToBase64String(GenerateCoolLogoBytes(sngMeterWidthRatio))
    End Function

    Public Shared Function GenerateCoolLogoBytes(sngMeterWidthRatio As Single) As Byte()
        ' The bitmap is owned and disposed here once it has been encoded to the stream, so only
        ' the PNG bytes leave this method.
        Using bmpLogo As Bitmap = GenerateCoolLogoBitmap(sngMeterWidthRatio)
            Using msData As New MemoryStream
                bmpLogo.Save(msData, Imaging.ImageFormat.Png)
                Return msData.ToArray
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns a new bitmap that the caller must dispose. sngMeterWidthRatio is the filled share of
    ''' the bar width, and a value of 0 or less draws no fill.
    ''' </summary>
    Public Shared Function GenerateCoolLogoBitmap(sngMeterWidthRatio As Single) As Bitmap
        ' The Single results below are assigned to Integer variables, so each one is rounded to a
        ' whole pixel.
        Dim BASE_LOGO_WIDTH As Integer = LOGO_WIDTH
        Dim BASE_LOGO_HEIGHT As Integer = LOGO_HEIGHT
        ' Outer margin: 822 * 0.05 * 2 = 82.2, which rounds to 82 px on all four sides.
        Dim BORDER_WIDTH As Integer = BASE_LOGO_WIDTH * IMAGE_BORDER * 2
        ' Gap between the emblem and the bar, also derived from the width: 822 * 0.05 = 41.1,
        ' which rounds to 41 px.
        Dim BORDER_HEIGHT As Integer = BASE_LOGO_WIDTH * IMAGE_BORDER
        Dim BAR_SIZE As Integer = BASE_LOGO_HEIGHT * BAR_HEIGHT_RATIO

        ' Canvas width is 822 + 2 * 82 = 986. Canvas height is 723 + 164 + 41 + 217 = 1145, which
        ' stacks the top margin, emblem, gap, bar and bottom margin.
        Dim intLogoWidth As Integer = BASE_LOGO_WIDTH + BORDER_WIDTH * 2
        Dim intLogoHeight As Integer = BASE_LOGO_HEIGHT + BORDER_WIDTH * 2 + BORDER_HEIGHT + BAR_SIZE

        ' The 24bpp format has no alpha channel, so Clear gives an opaque white background.
        Dim bmpLogo As New Bitmap(intLogoWidth, intLogoHeight, Imaging.PixelFormat.Format24bppRgb)
        Using gLogo As Graphics = Graphics.FromImage(bmpLogo)
            gLogo.Clear(Color.White)
            ' Antialiases the emblem curves, the rounded corners and the thick strokes.
            gLogo.SmoothingMode = SmoothingMode.HighQuality

            ' Emblem box at (82, 82) with a size of 822 x 723, using the unrounded constants
            ' directly.
            Using pthLogo As GraphicsPath = GenerateLogo(New RectangleF(BORDER_WIDTH, BORDER_WIDTH, LOGO_WIDTH, LOGO_HEIGHT))
                Using brsBlack As New SolidBrush(Color.Black)
                    gLogo.FillPath(brsBlack, pthLogo)
                End Using
            End Using

            ' Bar box at x 82, y 82 + 723 + 41 = 846, size 822 x 217. Its bottom edge is at 1063,
            ' which leaves exactly the 82 px margin before 1145.
            DrawScale(gLogo, New Rectangle(BORDER_WIDTH, BORDER_WIDTH + BASE_LOGO_HEIGHT + BORDER_HEIGHT, BASE_LOGO_WIDTH, BAR_SIZE), sngMeterWidthRatio)
        End Using

        Return bmpLogo
    End Function

    ''' <summary>
    ''' Every point is rRect's origin plus a fixed fraction of its width or height, so the shape
    ''' scales to any box. All segments go into a single figure, and GDI+ adds a straight connector
    ''' wherever a segment starts away from where the previous one ended. For example, one curve
    ''' ends at (0.4996164, 0.001464879) and the next begins at (0.4980328, almost 0), so a short
    ''' connector joins them. The caller disposes the returned path.
    ''' </summary>
    Private Shared Function GenerateLogo(rRect As RectangleF) As GraphicsPath

        Dim pthLogo As New GraphicsPath
        ' Opens with a straight edge from near the bottom-right corner up toward the top centre.
        ' In the 822 x 723 box at (82, 82), the following curve ends at the peak, about (492.7,
        ' 83.1) px.
        pthLogo.AddLine(rRect.X + 0.9941117F * rRect.Width, rRect.Y + 0.9296109F * rRect.Height, rRect.X + 0.532707F * rRect.Width, rRect.Y + 0.02322483F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.532707F * rRect.Width, rRect.Y + 0.02322483F * rRect.Height,
                          rRect.X + 0.5263816F * rRect.Width, rRect.Y + 0.01160228F * rRect.Height,
                          rRect.X + 0.512999F * rRect.Width, rRect.Y + 0.001464879F * rRect.Height,
                          rRect.X + 0.4996164F * rRect.Width, rRect.Y + 0.001464879F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.4980328F * rRect.Width, rRect.Y + 5.902766E-09F * rRect.Height,
                          rRect.X + 0.4817729F * rRect.Width, rRect.Y + 0.001464879F * rRect.Height,
                          rRect.X + 0.4683903F * rRect.Width, rRect.Y + 0.01160228F * rRect.Height,
                          rRect.X + 0.4639295F * rRect.Width, rRect.Y + 0.02173968F * rRect.Height)
        pthLogo.AddLine(rRect.X + 0.4632158F * rRect.Width, rRect.Y + 0.02353914F * rRect.Height, rRect.X + 0.1384785F * rRect.Width, rRect.Y + 0.6672496F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.1384785F * rRect.Width, rRect.Y + 0.6672496F * rRect.Height,
                          rRect.X + 0.2408864F * rRect.Width, rRect.Y + 0.6756027F * rRect.Height,
                          rRect.X + 0.2899559F * rRect.Width, rRect.Y + 0.6198471F * rRect.Height,
                          rRect.X + 0.3390254F * rRect.Width, rRect.Y + 0.5691599F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.3388514F * rRect.Width, rRect.Y + 0.5706451F * rRect.Height,
                          rRect.X + 0.383634F * rRect.Width, rRect.Y + 0.5235416F * rRect.Height,
                          rRect.X + 0.4237818F * rRect.Width, rRect.Y + 0.4779233F * rRect.Height,
                          rRect.X + 0.4996164F * rRect.Width, rRect.Y + 0.4779233F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.4991613F * rRect.Width, rRect.Y + 0.478932F * rRect.Height,
                          rRect.X + 0.5932944F * rRect.Width, rRect.Y + 0.4779233F * rRect.Height,
                          rRect.X + 0.6423639F * rRect.Width, rRect.Y + 0.5792974F * rRect.Height,
                          rRect.X + 0.6468248F * rRect.Width, rRect.Y + 0.584366F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.6446969F * rRect.Width, rRect.Y + 0.5839302F * rRect.Height,
                          rRect.X + 0.6512856F * rRect.Width, rRect.Y + 0.5995722F * rRect.Height,
                          rRect.X + 0.6468248F * rRect.Width, rRect.Y + 0.6198471F * rRect.Height,
                          rRect.X + 0.6334422F * rRect.Width, rRect.Y + 0.6249157F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.6326748F * rRect.Width, rRect.Y + 0.6250322F * rRect.Height,
                          rRect.X + 0.6200596F * rRect.Width, rRect.Y + 0.6350532F * rRect.Height,
                          rRect.X + 0.6022161F * rRect.Width, rRect.Y + 0.6249157F * rRect.Height,
                          rRect.X + 0.5977553F * rRect.Width, rRect.Y + 0.6097096F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.5964482F * rRect.Width, rRect.Y + 0.6115901F * rRect.Height,
                          rRect.X + 0.5932944F * rRect.Width, rRect.Y + 0.6046409F * rRect.Height,
                          rRect.X + 0.5576075F * rRect.Width, rRect.Y + 0.5387477F * rRect.Height,
                          rRect.X + 0.4996164F * rRect.Width, rRect.Y + 0.5387477F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.4991613F * rRect.Width, rRect.Y + 0.5403292F * rRect.Height,
                          rRect.X + 0.4460861F * rRect.Width, rRect.Y + 0.5387477F * rRect.Height,
                          rRect.X + 0.41486F * rRect.Width, rRect.Y + 0.5742287F * rRect.Height,
                          rRect.X + 0.3747123F * rRect.Width, rRect.Y + 0.6147783F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.3756534F * rRect.Width, rRect.Y + 0.6156096F * rRect.Height,
                          rRect.X + 0.3211819F * rRect.Width, rRect.Y + 0.6705341F * rRect.Height,
                          rRect.X + 0.2453473F * rRect.Width, rRect.Y + 0.7262899F * rRect.Height,
                          rRect.X + 0.1159824F * rRect.Width, rRect.Y + 0.7110838F * rRect.Height)
        ' Straight edge down to the lower-left, followed by two curves that round that corner.
        ' Their x fraction is effectively 0, so the outline touches the left edge of the box.
        pthLogo.AddLine(rRect.X + 0.1171846F * rRect.Width, rRect.Y + 0.7094617F * rRect.Height, rRect.X + 0.00534948F * rRect.Width, rRect.Y + 0.9311365F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.00534948F * rRect.Width, rRect.Y + 0.9311365F * rRect.Height,
                          rRect.X + 7.874027E-11F * rRect.Width, rRect.Y + 0.9391755F * rRect.Height,
                          rRect.X + 7.874027E-11F * rRect.Width, rRect.Y + 0.9442441F * rRect.Height,
                          rRect.X + 7.874027E-11F * rRect.Width, rRect.Y + 0.9543816F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.0002614041F * rRect.Width, rRect.Y + 0.9532158F * rRect.Height,
                          rRect.X + 7.874027E-11F * rRect.Width, rRect.Y + 0.9797251F * rRect.Height,
                          rRect.X + 0.01784345F * rRect.Width, rRect.Y + 1 * rRect.Height,
                          rRect.X + 0.04014774F * rRect.Width, rRect.Y + 1 * rRect.Height)
        ' Bottom run at 0.9982 of the height. The curves that follow cut back up into the shape
        ' before the bottom run resumes further right.
        pthLogo.AddLine(rRect.X + 0.03985155F * rRect.Width, rRect.Y + 0.9982007F * rRect.Height, rRect.X + 0.5045813F * rRect.Width, rRect.Y + 0.9982007F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.5045813F * rRect.Width, rRect.Y + 0.9982007F * rRect.Height,
                          rRect.X + 0.4996164F * rRect.Width, rRect.Y + 0.9898625F * rRect.Height,
                          rRect.X + 0.4416252F * rRect.Width, rRect.Y + 0.8986259F * rRect.Height,
                          rRect.X + 0.4416252F * rRect.Width, rRect.Y + 0.8986259F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.4432445F * rRect.Width, rRect.Y + 0.899893F * rRect.Height,
                          rRect.X + 0.4193209F * rRect.Width, rRect.Y + 0.8580762F * rRect.Height,
                          rRect.X + 0.4371643F * rRect.Width, rRect.Y + 0.8225953F * rRect.Height,
                          rRect.X + 0.4460861F * rRect.Width, rRect.Y + 0.8124578F * rRect.Height)
        pthLogo.AddLine(rRect.X + 0.445408F * rRect.Width, rRect.Y + 0.81335F * rRect.Height, rRect.X + 0.512999F * rRect.Width, rRect.Y + 0.6902767F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.512999F * rRect.Width, rRect.Y + 0.6902767F * rRect.Height,
                          rRect.X + 0.5174598F * rRect.Width, rRect.Y + 0.6857402F * rRect.Height,
                          rRect.X + 0.5219207F * rRect.Width, rRect.Y + 0.6806715F * rRect.Height,
                          rRect.X + 0.5308424F * rRect.Width, rRect.Y + 0.6756027F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.5298164F * rRect.Width, rRect.Y + 0.6766317F * rRect.Height,
                          rRect.X + 0.5353032F * rRect.Width, rRect.Y + 0.6756027F * rRect.Height,
                          rRect.X + 0.544225F * rRect.Width, rRect.Y + 0.6756027F * rRect.Height,
                          rRect.X + 0.5486858F * rRect.Width, rRect.Y + 0.6806715F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.5501847F * rRect.Width, rRect.Y + 0.6805347F * rRect.Height,
                          rRect.X + 0.5620684F * rRect.Width, rRect.Y + 0.6908089F * rRect.Height,
                          rRect.X + 0.5665293F * rRect.Width, rRect.Y + 0.706015F * rRect.Height,
                          rRect.X + 0.5576075F * rRect.Width, rRect.Y + 0.7212211F * rRect.Height)
        pthLogo.AddLine(rRect.X + 0.5587763F * rRect.Width, rRect.Y + 0.7228026F * rRect.Height, rRect.X + 0.4905207F * rRect.Width, rRect.Y + 0.8470671F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.4905207F * rRect.Width, rRect.Y + 0.8470671F * rRect.Height,
                          rRect.X + 0.4862338F * rRect.Width, rRect.Y + 0.8580762F * rRect.Height,
                          rRect.X + 0.4862338F * rRect.Width, rRect.Y + 0.8580762F * rRect.Height,
                          rRect.X + 0.4906946F * rRect.Width, rRect.Y + 0.8682137F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.4890932F * rRect.Width, rRect.Y + 0.8674433F * rRect.Height,
                          rRect.X + 0.5040773F * rRect.Width, rRect.Y + 0.8884884F * rRect.Height,
                          rRect.X + 0.5665293F * rRect.Width, rRect.Y + 0.9949313F * rRect.Height,
                          rRect.X + 0.5665293F * rRect.Width, rRect.Y + 1 * rRect.Height)
        pthLogo.AddLine(rRect.X + 0.5656236F * rRect.Width, rRect.Y + 0.9982007F * rRect.Height, rRect.X + 0.9604098F * rRect.Width, rRect.Y + 0.9982007F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.9604098F * rRect.Width, rRect.Y + 0.9982007F * rRect.Height,
                          rRect.X + 0.9813893F * rRect.Width, rRect.Y + 1 * rRect.Height,
                          rRect.X + 0.9992327F * rRect.Width, rRect.Y + 0.9797251F * rRect.Height,
                          rRect.X + 0.9992327F * rRect.Width, rRect.Y + 0.9543816F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 1 * rRect.Width, rRect.Y + 0.953216F * rRect.Height,
                          rRect.X + 0.9992327F * rRect.Width, rRect.Y + 0.9442441F * rRect.Height,
                          rRect.X + 0.9992327F * rRect.Width, rRect.Y + 0.9341068F * rRect.Height,
                          rRect.X + 0.9947719F * rRect.Width, rRect.Y + 0.929038F * rRect.Height)
        ' This curve starts far from the previous end point at (0.9947719, 0.929038), so GDI+
        ' joins the two with a straight connector. The path keeps the default Alternate fill mode,
        ' so areas enclosed an even number of times by the combined outline are left unfilled.
        pthLogo.AddBezier(rRect.X + 0.807884F * rRect.Width, rRect.Y + 0.6820959F * rRect.Height,
                          rRect.X + 0.798494F * rRect.Width, rRect.Y + 0.6908089F * rRect.Height,
                          rRect.X + 0.7895723F * rRect.Width, rRect.Y + 0.6908089F * rRect.Height,
                          rRect.X + 0.7851114F * rRect.Width, rRect.Y + 0.6857402F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.7830014F * rRect.Width, rRect.Y + 0.687342F * rRect.Height,
                          rRect.X + 0.7761897F * rRect.Width, rRect.Y + 0.6806715F * rRect.Height,
                          rRect.X + 0.7583463F * rRect.Width, rRect.Y + 0.6756027F * rRect.Height,
                          rRect.X + 0.7405029F * rRect.Width, rRect.Y + 0.6756027F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.7406766F * rRect.Width, rRect.Y + 0.6751467F * rRect.Height,
                          rRect.X + 0.7181985F * rRect.Width, rRect.Y + 0.6756027F * rRect.Height,
                          rRect.X + 0.6914333F * rRect.Width, rRect.Y + 0.6806715F * rRect.Height,
                          rRect.X + 0.6735899F * rRect.Width, rRect.Y + 0.7110838F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.67272F * rRect.Width, rRect.Y + 0.7092439F * rRect.Height,
                          rRect.X + 0.6735899F * rRect.Width, rRect.Y + 0.7110838F * rRect.Height,
                          rRect.X + 0.5799119F * rRect.Width, rRect.Y + 0.8428701F * rRect.Height,
                          rRect.X + 0.5799119F * rRect.Width, rRect.Y + 0.8428701F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.5795102F * rRect.Width, rRect.Y + 0.8424343F * rRect.Height,
                          rRect.X + 0.5799119F * rRect.Width, rRect.Y + 0.8428701F * rRect.Height,
                          rRect.X + 0.5709901F * rRect.Width, rRect.Y + 0.8479388F * rRect.Height,
                          rRect.X + 0.5665293F * rRect.Width, rRect.Y + 0.8479388F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.5654853F * rRect.Width, rRect.Y + 0.8499411F * rRect.Height,
                          rRect.X + 0.5620684F * rRect.Width, rRect.Y + 0.8479388F * rRect.Height,
                          rRect.X + 0.5576075F * rRect.Width, rRect.Y + 0.8479388F * rRect.Height,
                          rRect.X + 0.5531467F * rRect.Width, rRect.Y + 0.8428701F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.5520849F * rRect.Width, rRect.Y + 0.8433468F * rRect.Height,
                          rRect.X + 0.5486858F * rRect.Width, rRect.Y + 0.8378015F * rRect.Height,
                          rRect.X + 0.5486858F * rRect.Width, rRect.Y + 0.8327327F * rRect.Height,
                          rRect.X + 0.5486858F * rRect.Width, rRect.Y + 0.827664F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.547343F * rRect.Width, rRect.Y + 0.8294483F * rRect.Height,
                          rRect.X + 0.5486858F * rRect.Width, rRect.Y + 0.8225953F * rRect.Height,
                          rRect.X + 0.5486858F * rRect.Width, rRect.Y + 0.8225953F * rRect.Height,
                          rRect.X + 0.5486858F * rRect.Width, rRect.Y + 0.8175266F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.5502694F * rRect.Width, rRect.Y + 0.8175876F * rRect.Height,
                          rRect.X + 0.5932944F * rRect.Width, rRect.Y + 0.7364272F * rRect.Height,
                          rRect.X + 0.6111379F * rRect.Width, rRect.Y + 0.7009463F * rRect.Height,
                          rRect.X + 0.6111379F * rRect.Width, rRect.Y + 0.7009463F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.6118336F * rRect.Width, rRect.Y + 0.6989444F * rRect.Height,
                          rRect.X + 0.6468248F * rRect.Width, rRect.Y + 0.6350532F * rRect.Height,
                          rRect.X + 0.6869726F * rRect.Width, rRect.Y + 0.6198471F * rRect.Height,
                          rRect.X + 0.7226594F * rRect.Width, rRect.Y + 0.6198471F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.7247157F * rRect.Width, rRect.Y + 0.619173F * rRect.Height,
                          rRect.X + 0.7226594F * rRect.Width, rRect.Y + 0.6046409F * rRect.Height,
                          rRect.X + 0.7048159F * rRect.Width, rRect.Y + 0.5488851F * rRect.Height,
                          rRect.X + 0.7048159F * rRect.Width, rRect.Y + 0.5488851F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.7070462F * rRect.Width, rRect.Y + 0.5471417F * rRect.Height,
                          rRect.X + 0.7048159F * rRect.Width, rRect.Y + 0.5387477F * rRect.Height,
                          rRect.X + 0.7048159F * rRect.Width, rRect.Y + 0.5286103F * rRect.Height,
                          rRect.X + 0.7137377F * rRect.Width, rRect.Y + 0.5235416F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.7127116F * rRect.Width, rRect.Y + 0.5230653F * rRect.Height,
                          rRect.X + 0.7226594F * rRect.Width, rRect.Y + 0.5134042F * rRect.Height,
                          rRect.X + 0.7315811F * rRect.Width, rRect.Y + 0.5235416F * rRect.Height,
                          rRect.X + 0.736042F * rRect.Width, rRect.Y + 0.5286103F * rRect.Height)
        pthLogo.AddLine(rRect.X + 0.7366351F * rRect.Width, rRect.Y + 0.5289653F * rRect.Height, rRect.X + 0.8100654F * rRect.Width, rRect.Y + 0.6557032F * rRect.Height)
        pthLogo.AddBezier(rRect.X + 0.8100654F * rRect.Width, rRect.Y + 0.6557032F * rRect.Height,
                          rRect.X + 0.8118766F * rRect.Width, rRect.Y + 0.6603966F * rRect.Height,
                          rRect.X + 0.8163375F * rRect.Width, rRect.Y + 0.6756027F * rRect.Height,
                          rRect.X + 0.8074158F * rRect.Width, rRect.Y + 0.6806715F * rRect.Height)
        ' The figure is never closed explicitly; FillPath fills an open figure as if its last
        ' point were joined back to its first.
        Return pthLogo
    End Function

    ''' <summary>
    ''' Draws, in this order, the fill inside the rounded bar, the four ticks, and then the outline.
    ''' Later strokes paint over earlier ones in the same black.
    ''' </summary>
    Private Shared Sub DrawScale(gCanvas As Graphics, rRect As Rectangle, sngMeterWidthRatio As Single)
        ' For the 822 px bar this is 27.126 px. The same value sets the pen width and the insets
        ' below.
        Dim sngLogoOuterLineThickness As Single = rRect.Width * LINE_THICKNESS_RATIO

        Using penLogoOuterLine As New Pen(Color.Black, sngLogoOuterLineThickness)

            Using brsBlack As New SolidBrush(Color.Black)
                Dim sngLineThickness As Single = penLogoOuterLine.Width
                ' The span after one pen width is cut into five equal sections: (822 - 27.126) / 5
                ' ≈ 158.97 px.
                Dim sngLineSeparation As Single = (rRect.Width - penLogoOuterLine.Width) / 5
                ' Tick length as a fraction of bar height: for 217 px this is about 79.9 px.
                Dim sngLineHeight As Single = rRect.Height * 0.3684210526315789

                ' Corner radius of 7 px. The Rectangle widens implicitly to the RectangleF
                ' parameter.
                Using pthRoundedRect As GraphicsPath = CreateRoundedRect(rRect, 7)
                    ' The current clip is kept so it can be restored before the outline is
                    ' stroked.
                    Dim rgnPrevClip As Region = gCanvas.Clip

                    Using rgnRoundedRect As New Region(pthRoundedRect)
                        ' Clipping to the rounded shape keeps the fill and the ticks from showing
                        ' past the curved corners.
                        gCanvas.Clip = rgnRoundedRect

                        ' A ratio of 0 or less skips the fill entirely.
                        If sngMeterWidthRatio > 0 Then
                            ' Starts half a pen inside the top-left, so the fill's edge sits under
                            ' the outline. The width is the full bar width times the ratio, with
                            ' no inset subtracted, so a ratio of 1 runs past the right side and
                            ' the clip cuts it off. Example: ratio 0.5 gives a fill 411 px wide
                            ' and (217 - 27.126) * 0.75 ≈ 142.4 px tall.
                            gCanvas.FillRectangle(brsBlack,
                                                  rRect.Left + sngLineThickness / 2,
                                                  rRect.Top + sngLogoOuterLineThickness / 2,
                                                  rRect.Width * sngMeterWidthRatio,
                                                  (rRect.Height - sngLogoOuterLineThickness) * FILL_HEIGHT_RATIO)
                        End If

                        ' Tick k sits at left + pen + separation * k. Because k = 0 and k = 5
                        ' would fall at left + 27.1 and at the right edge, k = 1 to 4 mark the
                        ' four inner boundaries. With left at 82, the first tick is at about 268.1
                        ' px and the last at about 745.0 px. Each tick rises from the bottom edge
                        ' by sngLineHeight.
                        gCanvas.DrawLine(penLogoOuterLine, rRect.Left + sngLineThickness + sngLineSeparation, rRect.Bottom, rRect.Left + sngLineThickness + sngLineSeparation, rRect.Bottom - sngLineHeight)
                        gCanvas.DrawLine(penLogoOuterLine, rRect.Left + sngLineThickness + sngLineSeparation * 2, rRect.Bottom, rRect.Left + sngLineThickness + sngLineSeparation * 2, rRect.Bottom - sngLineHeight)
                        gCanvas.DrawLine(penLogoOuterLine, rRect.Left + sngLineThickness + sngLineSeparation * 3, rRect.Bottom, rRect.Left + sngLineThickness + sngLineSeparation * 3, rRect.Bottom - sngLineHeight)
                        gCanvas.DrawLine(penLogoOuterLine, rRect.Left + sngLineThickness + sngLineSeparation * 4, rRect.Bottom, rRect.Left + sngLineThickness + sngLineSeparation * 4, rRect.Bottom - sngLineHeight)

                        ' The clip is restored before the outline is stroked. The stroke is
                        ' centred on the path, so half of its width lies outside the rounded shape
                        ' and would otherwise be clipped away.
                        gCanvas.Clip = rgnPrevClip
                        ' The saved region is released once it has been handed back to the canvas.
                        rgnPrevClip.Dispose()
                        ' Stroked last so it covers the edge of the fill and the lower ends of the
                        ' ticks.
                        gCanvas.DrawPath(penLogoOuterLine, pthRoundedRect)
                    End Using
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds a clockwise outline starting at the top-left. Each corner arc sits in a square of
    ''' side 2 * intRadius tucked into that corner, and the four arcs start at 180, -90, 0 and 90
    ''' degrees with a 90-degree sweep each. Each straight side begins where the previous arc ends,
    ''' so no connectors are added between them.
    ''' </summary>
    Private Shared Function CreateRoundedRect(rRect As RectangleF, intRadius As Integer) As GraphicsPath
        ' Winding fill mode makes the whole interior count as inside, both when filling and when
        ' the path becomes the clip region.
        Dim pthRoundedRect As New GraphicsPath(FillMode.Winding)
        pthRoundedRect.AddArc(rRect.Left, rRect.Top, intRadius * 2, intRadius * 2, 180, 90)
        pthRoundedRect.AddLine(rRect.Left + intRadius, rRect.Top, rRect.Right - intRadius, rRect.Top)
        pthRoundedRect.AddArc(rRect.Right - intRadius * 2, rRect.Top, intRadius * 2, intRadius * 2, -90, 90)
        pthRoundedRect.AddLine(rRect.Right, rRect.Top + intRadius, rRect.Right, rRect.Bottom - intRadius)
        pthRoundedRect.AddArc(rRect.Right - intRadius * 2, rRect.Bottom - intRadius * 2, intRadius * 2, intRadius * 2, 0, 90)
        pthRoundedRect.AddLine(rRect.Right - intRadius, rRect.Bottom, rRect.Left + intRadius, rRect.Bottom)
        pthRoundedRect.AddArc(rRect.Left, rRect.Bottom - intRadius * 2, intRadius * 2, intRadius * 2, 90, 90)
        pthRoundedRect.AddLine(rRect.Left, rRect.Bottom - intRadius, rRect.Left, rRect.Top + intRadius)
        ' Joins the left side back to the start of the first arc, so the outline stroke has no
        ' open ends.
        pthRoundedRect.CloseFigure()
        Return pthRoundedRect
    End Function

End Class
