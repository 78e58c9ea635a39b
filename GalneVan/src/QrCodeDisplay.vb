' Shows a QR code rendered by ZXing from QrCodeData, sized to the control's client area. The image
' is cached in a bitmap that is rebuilt whenever the data changes or the client size stops
' matching it. OnPaint only copies that bitmap to the screen unscaled. CreateBitmap yields a QR
' image when there is data and a writer, and a blank white bitmap otherwise. It yields Nothing
' when the client area has no width or height, and painting then clears to white.
Option Explicit On
Option Infer Off
Option Strict On

''' <remarks>
''' A back buffer is created to draw all graphics to before copying this to the 
''' screen in a single operation to avoid annoying screen flicker. Flicker has 
''' been a historical problem with controls.
''' </remarks>
Public Class QrCodeDisplay

    Private m_strQrCodeData As String = String.Empty
    Property QrCodeData As String
        Get
            Return m_strQrCodeData
        End Get
        Set(ByVal Value As String)
            ' The old buffer is disposed before it is replaced, so its memory is released at once.
            ' Assigning the same text again still rebuilds and repaints.
            m_strQrCodeData = Value
            If m_bBackBuffer IsNot Nothing Then
                m_bBackBuffer.Dispose()
                m_bBackBuffer = Nothing
            End If
            m_bBackBuffer = CreateBitmap()
            Invalidate()
        End Set
    End Property

    Private m_bBackBuffer As Bitmap

    Private m_bwBarcode As ZXing.BarcodeWriter

    Sub New()

        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' The writer must exist before CreateBitmap runs at the end of the constructor. If
            ' creating it fails, the field stays Nothing and every buffer is blank white.
            m_bwBarcode = New ZXing.BarcodeWriter With {
                .Format = ZXing.BarcodeFormat.QR_CODE
            }
            m_bwBarcode.Options = New ZXing.QrCode.QrCodeEncodingOptions With {.DisableECI = True, .CharacterSet = "UTF-8"}
        Catch ex As Exception
            Debugger.Break()
        End Try

        m_bBackBuffer = CreateBitmap()
    End Sub

    Private Sub QrCodeDisplay_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize

        ' The buffer is Nothing when an earlier build found a zero-sized client area, so the build
        ' is retried on the next resize.
        If m_bBackBuffer Is Nothing Then

            m_bBackBuffer = CreateBitmap()
            Invalidate()

        Else

            ' Rebuilding only on a real size change avoids re-encoding the QR code for resize
            ' events that leave the client area as it was.
            If (ClientSize.Width <> m_bBackBuffer.Width) Or (ClientSize.Height <> m_bBackBuffer.Height) Then

                m_bBackBuffer.Dispose()
                m_bBackBuffer = CreateBitmap()
                Invalidate()

            End If

        End If

    End Sub

    Private Sub QrCodeDisplay_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed

        If m_bBackBuffer IsNot Nothing Then

            m_bBackBuffer.Dispose()
            m_bBackBuffer = Nothing

        End If

    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        'do nothing (intercept background erase messages)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        If m_bBackBuffer IsNot Nothing Then
            e.Graphics.DrawImageUnscaled(m_bBackBuffer, 0, 0)
        Else
            e.Graphics.Clear(Color.White)
        End If

    End Sub

    Private Function CreateBitmap() As Bitmap

        Dim bBitmap As Bitmap = Nothing

        If ClientSize.Width > 0 Then

            If ClientSize.Height > 0 Then

                If (m_bwBarcode IsNot Nothing) AndAlso (m_strQrCodeData IsNot Nothing) AndAlso (m_strQrCodeData.Length > 0) Then
                    ' The writer's options are shared and overwritten on each build, and both
                    ' sizes are then clamped to 1000. For example, a 1200x300 client asks the
                    ' writer for a 1000x300 image.
                    m_bwBarcode.Options.Width = ClientSize.Width
                    m_bwBarcode.Options.Height = ClientSize.Height

                    'Ensure that dimensions are not too big
                    If m_bwBarcode.Options.Width > 1000 Then
                        m_bwBarcode.Options.Width = 1000
                    End If
                    If m_bwBarcode.Options.Height > 1000 Then
                        m_bwBarcode.Options.Height = 1000
                    End If

                    bBitmap = m_bwBarcode.Write(m_strQrCodeData)
                Else
                    'create a blank bitmap
                    bBitmap = New Bitmap(ClientSize.Width, ClientSize.Height, Imaging.PixelFormat.Format24bppRgb)
                    Using g As Graphics = Graphics.FromImage(bBitmap)
                        g.Clear(Color.White)
                    End Using
                End If

            End If

        End If

        Return bBitmap

    End Function

End Class
