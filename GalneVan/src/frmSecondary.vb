' Runs the second, customer-facing window. It hosts one child form, chosen by sale events from
' ApplicationMessager, and draws optional gradient borders from Config. It also rotates adverts in
' a lower row. Size and placement come from Settings: either a fixed window beside the primary
' display or a borderless window covering the FullScreen screen. Adverts run on a background
' thread that picks a weighted random active advert from the database and hands display work to
' the UI thread with Invoke; the WinForms timer wakes that thread through an AutoResetEvent once
' the current advert's length has passed.
Imports System.Threading

Public Class frmSecondary

#Region "Private Properties"
    ''' <summary>
    ''' Sale events arrive through this messenger. Because it is declared WithEvents, assigning
    ''' Nothing to it in FormClosing detaches every Handles m_amMessenger handler.
    ''' </summary>
    Private WithEvents m_amMessenger As ApplicationMessager

    ''' <summary>
    ''' Guid of the advert on screen. It is written only from DisplayAdvert on the advert thread and
    ''' is used to credit a display to that advert when the next one replaces it.
    ''' </summary>
    Private m_guidCurrentAdvert As Guid? = Nothing
    ''' <summary>
    ''' The single hosted child form. SetDispalyedForm and FormClosing close and dispose it before
    ''' replacing or dropping it.
    ''' </summary>
    Private m_frmDisplayedForm As Form = Nothing
    ''' <summary>
    ''' Which control showed the last advert: -1 none yet, 1 image, 2 browser, 3 video.
    ''' DisplayAdvert reads it to release the previous control's content when switching.
    ''' </summary>
    Private m_intLastDisplayMethod As Integer = -1

    ''' <summary>
    ''' These are created together by StartAdverts and disposed and cleared together by StopAdverts
    ''' once the advert thread has finished.
    ''' A Nothing thread means adverts are stopped.
    ''' </summary>
    Private m_tAdvertThread As Thread
    Private m_areAdvertSignal As AutoResetEvent
    Private m_mreAdvertThreadExit As ManualResetEvent
    Private m_mreAdvertThreadExited As ManualResetEvent

    ''' <summary>
    ''' Nothing means windowed mode placed from Settings; a Screen means a borderless window
    ''' covering that screen's bounds.
    ''' </summary>
    Private m_sFullScreen As Screen
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Setting this reapplies both window style and placement. Before the handle exists both calls
    ''' do nothing, and Load applies the value later.
    ''' </summary>
    Public Property FullScreen As Screen
        Get
            Return m_sFullScreen
        End Get
        Set(value As Screen)
            m_sFullScreen = value
            ReconfigureScreen()
            RepositionScreen()
        End Set
    End Property
#End Region

#Region "Form Methods"
    ''' <summary>
    ''' ReconfigureScreen and RepositionScreen only act once the handle exists, so calling them here
    ''' applies any FullScreen value that was set before the form loaded.
    ''' </summary>
    Private Sub frmSecondary_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Using Trace As New TraceObject

            'setup the messenger
            m_amMessenger = New ApplicationMessager


            iaAdvertImage.Dock = DockStyle.Fill
            wbAdvertBrowser.Dock = DockStyle.Fill

            vcVideo.Dock = DockStyle.Fill

            UpdateBordersAndBackgrounds()

            'Window title, centre on screen, etc.
            ReconfigureScreen()
            RepositionScreen()

            ' Row 1 of tlpPageContainer holds the advert area: a height of 200 shows it and 0
            ' collapses it. m_amMessenger_AppConfigChanged repeats the same rule.
            If Settings.EnableSecondaryScreenAdverts Then
                'shows Adverts
                tlpPageContainer.RowStyles(1).Height = 200
                StartAdverts()
            Else
                tlpPageContainer.RowStyles(1).Height = 0
            End If

        End Using
    End Sub

    ''' <summary>
    ''' In full-screen mode any resize or move is undone by reapplying the computed bounds, which
    ''' keeps the window pinned to its screen. Windowed mode lets the user move it freely.
    ''' </summary>
    Private Sub frmSecondary_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If m_sFullScreen IsNot Nothing Then
            RepositionScreen()
        End If
    End Sub

    Private Sub frmSecondary_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged
        If m_sFullScreen IsNot Nothing Then
            RepositionScreen()
        End If
    End Sub

    ''' <summary>
    ''' The messenger is detached first so no later sale event can build a new child form during
    ''' closing. Then the hosted form is closed and disposed, and the advert thread is asked to stop
    ''' with a bounded wait.
    ''' </summary>
    Private Sub frmSecondary_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Using Trace As New TraceObject
            m_amMessenger = Nothing

            If m_frmDisplayedForm IsNot Nothing Then
                m_frmDisplayedForm.Close()
                m_frmDisplayedForm.Dispose()
                m_frmDisplayedForm = Nothing
            End If

            StopAdverts()
        End Using
    End Sub

    ''' <summary>
    ''' Switching to Normal and undocking lets the new panel size be applied directly. The child is
    ''' then docked and maximized again, so it follows the panel when the borders or the advert row
    ''' change size.
    ''' </summary>
    Private Sub pnlFormContainer_Resize(sender As Object, e As EventArgs) Handles pnlFormContainer.Resize
        If m_frmDisplayedForm IsNot Nothing Then
            m_frmDisplayedForm.WindowState = FormWindowState.Normal
            m_frmDisplayedForm.Dock = DockStyle.None
            m_frmDisplayedForm.Size = Me.pnlFormContainer.Size
            m_frmDisplayedForm.Dock = DockStyle.Fill
            m_frmDisplayedForm.WindowState = FormWindowState.Maximized
        End If
    End Sub

#End Region

#Region "Form Configuration"
    ''' <summary>
    ''' Windowed mode gets a fixed-size titled window with a taskbar entry and only a minimize box.
    ''' Full-screen mode gets no border, no control box and no taskbar entry. Neither mode is
    ''' TopMost.
    ''' </summary>
    Private Sub ReconfigureScreen()
        If Me.IsHandleCreated Then
            If m_sFullScreen Is Nothing Then
                ' if not dualscreen, show desktop taskbar and window icons.
                ShowIcon = True
                MaximizeBox = False
                MinimizeBox = True
                ControlBox = True
                FormBorderStyle = FormBorderStyle.FixedSingle
                StartPosition = FormStartPosition.Manual
                ShowInTaskbar = True
                TopMost = False
            Else
                ShowIcon = False
                MaximizeBox = False
                MinimizeBox = False
                ControlBox = False
                FormBorderStyle = FormBorderStyle.None
                StartPosition = FormStartPosition.Manual
                ShowInTaskbar = False
                TopMost = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Example: full screen on a screen whose bounds start at (1920, 0) and measure 1024x768, with
    ''' offsets (10, 20), gives location (1930, 20) and size 1014x748. The origin shifts by the
    ''' offsets and the size shrinks by the same amounts.
    ''' </summary>
    Private Sub RepositionScreen()
        If Me.IsHandleCreated Then
            If m_sFullScreen Is Nothing Then
                ' The windowed target sits past the primary display width plus the X offset,
                ' corrected by the frame offset. ClientSize sets the inner area, so the frame adds
                ' to the outer size.
                Dim offset As Point = GetWindowLocationOffset(Me)

                Me.Location = New Point(Settings.DisplayPrimaryResX + Settings.DisplaySecondaryOffsetX, Settings.DisplaySecondaryOffsetY) + offset
                ClientSize = New Size(Settings.DisplaySecondaryResX, Settings.DisplaySecondaryResY)
            Else
                Me.Location = New Point(Settings.DisplaySecondaryOffsetX, Settings.DisplaySecondaryOffsetY) + m_sFullScreen.Bounds.Location
                Size = m_sFullScreen.Bounds.Size - New Size(Settings.DisplaySecondaryOffsetX, Settings.DisplaySecondaryOffsetY)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns how far Left and Top differ from the rectangle Win32.GetWindowRect reports for the
    ''' handle. For example, Left 100 with a rectangle X of 93 gives an X offset of 7. This needs a
    ''' created handle, which RepositionScreen checks before calling.
    ''' </summary>
    Private Function GetWindowLocationOffset(fForm As Form) As Point
        Dim rWindowRect As Rectangle = Win32.GetWindowRect(fForm.Handle)

        Return New Point(fForm.Left - rWindowRect.X, fForm.Top - rWindowRect.Y)
    End Function

    ''' <summary>
    ''' Eight bitmaps for the cells around the centre of tlpBorder, built by GenerateBorderImages
    ''' and applied through SetBorderImage.
    ''' </summary>
    Private Structure BorderImages
        Public TopLeft As Bitmap
        Public Top As Bitmap
        Public TopRight As Bitmap
        Public Right As Bitmap
        Public BottomRight As Bitmap
        Public Bottom As Bitmap
        Public BottomLeft As Bitmap
        Public Left As Bitmap
    End Structure

    ''' <summary>
    ''' Bit flags, so a corner combines two sides. For example, Top Or Left = 9 draws both gradients
    ''' into one bitmap.
    ''' </summary>
    <Flags>
    Private Enum Sides
        Top = 1
        Right = 2
        Bottom = 4
        Left = 8
    End Enum

#End Region

#Region "Advertising"
    ''' <summary>
    ''' Does nothing while a thread is already recorded, so repeated calls from Load and
    ''' AppConfigChanged start only one thread. The three events are created fresh before the thread
    ''' starts because AdvertThreadProc copies them on entry. IsBackground lets the process end even
    ''' while the thread is waiting.
    ''' </summary>
    Public Sub StartAdverts()
        If m_tAdvertThread Is Nothing Then
            m_areAdvertSignal = New AutoResetEvent(False)
            m_mreAdvertThreadExit = New ManualResetEvent(False)
            m_mreAdvertThreadExited = New ManualResetEvent(False)
            'start the thread bearing gifts
            m_tAdvertThread = New Thread(AddressOf AdvertThreadProc)
            m_tAdvertThread.IsBackground = True
            m_tAdvertThread.Name = "Advert thread"
            m_tAdvertThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Signals exit, then waits up to 1000 ms for the exited event and, failing that, 100 ms more
    ''' on Join. The thread field is cleared either way, so a later StartAdverts creates a new set
    ''' of events even if an old thread is still running on its own copies.
    ''' </summary>
    Public Sub StopAdverts()
        If m_tAdvertThread IsNot Nothing Then
            m_mreAdvertThreadExit.Set()

            ' The waits are bounded because the advert thread may be blocked in Invoke, waiting
            ' for this UI thread. The handles are disposed only if the thread has finished;
            ' otherwise the thread keeps its own references and exits when it is free.
            Dim blnExited As Boolean = m_mreAdvertThreadExited.WaitOne(1000)
            If Not blnExited Then
                blnExited = m_tAdvertThread.Join(100)
            End If

            If blnExited AndAlso m_mreAdvertThreadExit IsNot Nothing Then
                m_mreAdvertThreadExit.Dispose()
                m_mreAdvertThreadExit = Nothing
            End If

            If blnExited AndAlso m_mreAdvertThreadExited IsNot Nothing Then
                m_mreAdvertThreadExited.Dispose()
                m_mreAdvertThreadExited = Nothing
            End If

            If blnExited AndAlso m_areAdvertSignal IsNot Nothing Then
                m_areAdvertSignal.Dispose()
                m_areAdvertSignal = Nothing
            End If

            m_tAdvertThread = Nothing
        End If
    End Sub


    ''' <summary>
    ''' The interval is the current advert's length, set by DisplayAdvert. The null check covers
    ''' ticks that arrive after StopAdverts has disposed and cleared the signal.
    ''' </summary>
    Private Sub timAdvertTimer_Tick(sender As Object, e As EventArgs) Handles timAdvertTimer.Tick
        'wakes up the thread, which will now immediately display the next advert
        If m_areAdvertSignal IsNot Nothing Then
            m_areAdvertSignal.Set()
        End If
    End Sub

    ''' <summary>
    ''' Local copies keep this thread's handles usable after StopAdverts clears the fields or a new
    ''' StartAdverts replaces them.
    ''' </summary>
    Private Sub AdvertThreadProc()
        Dim areSignal As AutoResetEvent = m_areAdvertSignal
        Dim mreExit As ManualResetEvent = m_mreAdvertThreadExit
        Dim mreExited As ManualResetEvent = m_mreAdvertThreadExited
        Try
            'display the first advert
            NextAdvert()

            'do this forever or until thread is signaled
            Do
                Try
                    ' WaitAny returns the index of the signalled handle: 0 is the timer signal and
                    ' 1 is the exit request. Errors in one pass are swallowed, so the loop goes
                    ' back to waiting.
                    If WaitHandle.WaitAny(New WaitHandle() {areSignal, mreExit}) = 0 Then
                        'display next advert
                        NextAdvert()
                    Else
                        Exit Do
                    End If

                Catch ex As Exception
                    'just do it again
                End Try
            Loop

        Catch ex As Exception
            'fuck this annoying thread
        Finally
            ' Set in Finally so that StopAdverts' first wait returns on any exit path.
            mreExited.Set()
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the advert thread, so the database query does not block the UI. Only the Invoke
    ''' calls inside DisplayAdvert touch controls.
    ''' </summary>
    Private Sub NextAdvert()
        Using Trace As New TraceObject
            Try
                'Get all current adverts 
                Dim listAdverts As List(Of DbPcsPosAdvert)
                Using dbConn As New SqlClient.SqlConnection(g_strConnectionString)
                    dbConn.Open()
                    listAdverts = DbPcsPosAdvert.LoadAllActive(dbConn, Nothing)
                    dbConn.Close()
                End Using

                If listAdverts.Count > 0 Then

                    ' Weighted random pick: only adverts with a positive length count, each
                    ' weighted by AdvertFrequency. Example: frequencies 1 and 3 give a total of 4.
                    ' Rnd() returns a value in [0, 1), so a draw of 0.625 becomes 2.5. The running
                    ' sum 1 is not above 2.5 but 4 is, so the second advert is shown.
                    Dim sngTotalFrequency As Single
                    For Each posAdvert In listAdverts
                        If posAdvert.AdvertLength.TimeOfDay.TotalMilliseconds > 0 Then
                            sngTotalFrequency += posAdvert.AdvertFrequency
                        End If
                    Next

                    ' A zero total (no advert with a positive length, or all weights zero) shows
                    ' nothing and leaves the timer as it was.
                    If sngTotalFrequency > 0 Then
                        Dim sngRandomAdvert As Single = Rnd() * sngTotalFrequency
                        sngTotalFrequency = 0
                        Dim bDisplayed As Boolean = False

                        For Each posAdvert In listAdverts
                            If posAdvert.AdvertLength.TimeOfDay.TotalMilliseconds > 0 Then
                                sngTotalFrequency += posAdvert.AdvertFrequency

                                If sngTotalFrequency > sngRandomAdvert Then
                                    DisplayAdvert(posAdvert)
                                    bDisplayed = True
                                    Exit For
                                End If
                            End If
                        Next

                        ' Covers the case where no running sum exceeded the draw. The first advert
                        ' with a positive length is shown instead.
                        If Not bDisplayed Then
                            'ok, that's weird. display first advert
                            For Each posAdvert In listAdverts
                                If posAdvert.AdvertLength.TimeOfDay.TotalMilliseconds > 0 Then
                                    DisplayAdvert(posAdvert)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If

            Catch ex As Exception
                ' do nothing for now
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The display count goes to the advert being replaced, not the new one, so a count is recorded
    ''' only when an advert leaves the screen. Each branch below uses Invoke, which blocks this
    ''' thread until the UI thread has run the delegate.
    ''' </summary>
    Private Sub DisplayAdvert(paPosAdvert As DbPcsPosAdvert)
        Using Trace As New TraceObject

            If m_guidCurrentAdvert.HasValue Then
                Using dbConn As New SqlClient.SqlConnection(g_strConnectionString)
                    dbConn.Open()
                    DbPcsPosAdvert.IncrementDisplayCount(m_guidCurrentAdvert.Value, dbConn, Nothing)
                    dbConn.Close()
                End Using
            End If

            m_guidCurrentAdvert = paPosAdvert.AdvertGuid

            Dim strAdvertPath As String = IO.Path.Combine(Settings.AdvertBasePath, paPosAdvert.AdvertFileName)
            Dim strAdvertFileName As String = paPosAdvert.AdvertFileName

            ' Example: an AdvertLength whose time of day is 00:00:15 gives 15000, which becomes
            ' the timer interval. NextAdvert only passes adverts with a positive value here.
            Dim intAdvertInterval As Integer = paPosAdvert.AdvertLength.TimeOfDay.TotalMilliseconds

            Try

                ' The branch is chosen by the file name's extension, lower-cased and without the
                ' dot, so "Promo.JPG" gives "jpg". Unlisted extensions change nothing on screen.
                Select Case New IO.FileInfo(strAdvertFileName).Extension.ToLower.TrimStart("."c)
                    Case "jpg", "jpeg", "png", "bmp", "gif"
                        Invoke(New Action(Sub()
                                              Try
                                                  If IO.File.Exists(strAdvertPath) Then
                                                      'load without locking
                                                      iaAdvertImage.OpenImage(IO.File.ReadAllBytes(strAdvertPath))
                                                      iaAdvertImage.Visible = True
                                                      wbAdvertBrowser.Visible = False
                                                      vcVideo.Visible = False
                                                      ' Releases whatever the previous advert control
                                                      ' held, based on m_intLastDisplayMethod, before the
                                                      ' image is recorded as current.
                                                      If m_intLastDisplayMethod = 2 Then
                                                          wbAdvertBrowser.Navigate("about:blank")
                                                      ElseIf m_intLastDisplayMethod = 3 Then
                                                          vcVideo.Close()
                                                      End If
                                                      m_intLastDisplayMethod = 1

                                                      ' Rearming the timer with this advert's length
                                                      ' schedules the next rotation. A missing file skips
                                                      ' this, so the timer keeps its previous setting.
                                                      timAdvertTimer.Interval = intAdvertInterval
                                                      timAdvertTimer.Enabled = True
                                                  End If
                                              Catch ex As Exception
                                                  ' invalid file. Ignore
                                              End Try
                                          End Sub))

                    Case "htm", "html", "swf", "svg"
                        Invoke(New Action(Sub()
                                              Try
                                                  wbAdvertBrowser.Navigate(strAdvertPath)
                                                  ' Processes pending messages after navigation starts
                                                  ' and before the controls are swapped.
                                                  Application.DoEvents()
                                                  wbAdvertBrowser.Visible = True
                                                  iaAdvertImage.Visible = False
                                                  vcVideo.Visible = False
                                                  If m_intLastDisplayMethod = 1 Then
                                                      iaAdvertImage.CloseImage()
                                                  ElseIf m_intLastDisplayMethod = 3 Then
                                                      vcVideo.Close()
                                                  End If
                                                  timAdvertTimer.Interval = intAdvertInterval
                                                  timAdvertTimer.Enabled = True
                                              Catch ex As Exception
                                                  ' invalid file. Ignore
                                              End Try
                                          End Sub))
                        ' Recorded only after Invoke has returned, so the delegate above still saw
                        ' the previous value.
                        m_intLastDisplayMethod = 2

                    Case "mp4", "avi", "mpeg", "mpv", "mkv"

                        Invoke(New Action(Sub()
                                              If IO.File.Exists(strAdvertPath) Then
                                                  Try
                                                      ' A failed open is ignored, but the video control is
                                                      ' still shown and the timer still rearmed, so the
                                                      ' rotation moves on after this advert's length.
                                                      vcVideo.Open(strAdvertPath)
                                                      vcVideo.PlayVideo()
                                                  Catch ex As Exception
                                                      ' invalid file. Ignore
                                                  End Try

                                                  vcVideo.Visible = True
                                                  iaAdvertImage.Visible = False
                                                  wbAdvertBrowser.Visible = False

                                                  If m_intLastDisplayMethod = 1 Then
                                                      iaAdvertImage.CloseImage()
                                                  ElseIf m_intLastDisplayMethod = 2 Then
                                                      wbAdvertBrowser.Navigate("about:blank")
                                                  End If
                                                  m_intLastDisplayMethod = 3
                                                  timAdvertTimer.Interval = intAdvertInterval
                                                  timAdvertTimer.Enabled = True
                                              End If
                                          End Sub))


                    Case Else
                        'WHAT?!
                End Select


            Catch ex As Exception
                ' probably corrupt data
                Trace.Exception(ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The corners are intWidth x intHeight bitmaps. The top and bottom strips are 1 pixel wide and
    ''' the left and right strips 1 pixel high; the controls' background image layout covers the
    ''' rest of each edge.
    ''' </summary>
    Private Function GenerateBorderImages(intWidth As Integer, intHeight As Integer, cColor As Color, cBackColor As Color) As BorderImages
        'return BorderImagesr structure containing the various border bitmaps.

        Return New BorderImages With {
            .TopLeft = DrawBorder(intWidth, intHeight, cColor, cBackColor, Sides.Top Or Sides.Left),
            .Top = DrawBorder(1, intHeight, cColor, cBackColor, Sides.Top),
            .TopRight = DrawBorder(intWidth, intHeight, cColor, cBackColor, Sides.Top Or Sides.Right),
            .Right = DrawBorder(intWidth, 1, cColor, cBackColor, Sides.Right),
            .BottomRight = DrawBorder(intWidth, intHeight, cColor, cBackColor, Sides.Right Or Sides.Bottom),
            .Bottom = DrawBorder(1, intHeight, cColor, cBackColor, Sides.Bottom),
            .BottomLeft = DrawBorder(intWidth, intHeight, cColor, cBackColor, Sides.Bottom Or Sides.Left),
            .Left = DrawBorder(intWidth, 1, cColor, cBackColor, Sides.Left)
        }
    End Function

    ''' <summary>
    ''' Fills the bitmap with the back colour, then draws, for each flagged side, a gradient from
    ''' the border colour at the outer edge to Transparent at the inner edge. Format24bppRgb has no
    ''' alpha, so the transparent end blends onto the back colour already drawn. Corners get two
    ''' gradients laid over each other.
    ''' </summary>
    Private Function DrawBorder(intWidth As Integer, intHeight As Integer, cColor As Color, cBackColor As Color, sSides As Sides) As Bitmap
        Dim bmpReturn = New Bitmap(intWidth, intHeight, Imaging.PixelFormat.Format24bppRgb)
        Using g As Graphics = Graphics.FromImage(bmpReturn)
            g.Clear(cBackColor)

            If sSides.HasFlag(Sides.Top) Then
                Using b As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, intHeight), cColor, Color.Transparent)
                    g.FillRectangle(b, New Rectangle(0, 0, intWidth + 1, intHeight + 1))
                End Using
            End If

            If sSides.HasFlag(Sides.Right) Then
                ' The right and bottom gradients run from Transparent at 0 to the border colour at
                ' the far end, so the solid colour still sits on the outer edge.
                Using b As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(intWidth, 0), Color.Transparent, cColor)
                    g.FillRectangle(b, New Rectangle(0, 0, intWidth, intHeight))
                End Using
            End If

            If sSides.HasFlag(Sides.Bottom) Then
                Using b As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, intHeight), Color.Transparent, cColor)
                    g.FillRectangle(b, New Rectangle(0, 0, intWidth, intHeight))
                End Using
            End If

            If sSides.HasFlag(Sides.Left) Then
                Using b As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(intWidth, 0), cColor, Color.Transparent)
                    g.FillRectangle(b, New Rectangle(0, 0, intWidth, intHeight))
                End Using
            End If

            g.Flush()
        End Using

        Return bmpReturn
    End Function


#End Region

#Region "Messenger Handlers"

    ''' <summary>
    ''' Reapplies the advert setting and the borders whenever the configuration changes.
    ''' StartAdverts and StopAdverts each do nothing when already in the requested state, so
    ''' repeated notifications start or stop nothing extra.
    ''' </summary>
    Private Sub m_amMessenger_AppConfigChanged() Handles m_amMessenger.AppConfigChanged
        If Settings.EnableSecondaryScreenAdverts Then
            'shows Adverts
            tlpPageContainer.RowStyles(1).Height = 200
            StartAdverts()
        Else
            StopAdverts()
            tlpPageContainer.RowStyles(1).Height = 0
        End If

        UpdateBordersAndBackgrounds()
    End Sub

    ''' <summary>
    ''' Each sale event replaces the hosted child with the form for the new sale state. Idle, cancel
    ''' and suspend return to frmSecondaryIdle, while begin, resume and payment cancel go to
    ''' frmSecondaryActive for that sale.
    ''' </summary>
    Private Sub EventHandlerSaleIdle() Handles m_amMessenger.SaleIdle
        Using Trace As New TraceObject
            SetDispalyedForm(New frmSecondaryIdle())
        End Using
    End Sub

    Private Sub EventHandlerSaleBegin(lngSaleID As Long) Handles m_amMessenger.SaleBegin
        Using Trace As New TraceObject
            SetDispalyedForm(New frmSecondaryActive(lngSaleID))
        End Using
    End Sub

    Private Sub EventHandlerSaleCancelled(lngSaleID As Long) Handles m_amMessenger.SaleCancelled
        Using Trace As New TraceObject
            SetDispalyedForm(New frmSecondaryIdle)
        End Using
    End Sub

    Private Sub EventHandlerSaleInPayment(lngSaleID As Long, decTotal As Decimal) Handles m_amMessenger.SaleInPayment
        Using Trace As New TraceObject
            SetDispalyedForm(New frmSecondaryInPayment(lngSaleID, decTotal))
        End Using
    End Sub

    Private Sub EventHandlerLoyaltyApp(blnIsEarn As Boolean, strToken As String, decDollarTotal As Decimal, decPoints As Decimal) Handles m_amMessenger.SaleInLoyaltyApp
        Using Trace As New TraceObject
            SetDispalyedForm(New frmSecondaryLoyaltyApp(blnIsEarn, strToken, decDollarTotal, decPoints))
        End Using
    End Sub

    Private Sub EventHandlerSalePaymentCancelled(lngSaleID As Long) Handles m_amMessenger.SalePaymentCancelled
        Using Trace As New TraceObject
            SetDispalyedForm(New frmSecondaryActive(lngSaleID))
        End Using
    End Sub

    Private Sub EventHandlerSaleSuspend(lngSaleID As Long) Handles m_amMessenger.SaleSuspend
        Using Trace As New TraceObject
            SetDispalyedForm(New frmSecondaryIdle)
        End Using
    End Sub

    Private Sub EventHandlerSaleResume(lngSaleID As Long) Handles m_amMessenger.SaleResume
        Using Trace As New TraceObject
            SetDispalyedForm(New frmSecondaryActive(lngSaleID))
        End Using
    End Sub

    Private Sub EventHandlerSaleComplete(lngSaleID As Long, decTotal As Decimal, decPaid As Decimal, decCashOut As Decimal, decChange As Decimal) Handles m_amMessenger.SaleComplete
        Using Trace As New TraceObject
            SetDispalyedForm(New frmSecondaryComplete(lngSaleID, decTotal, decPaid, decCashOut, decChange))
        End Using
    End Sub

    Private Sub m_amMessenger_SaleScaleStart(strProduct As String, blnWeightValid As Boolean, decWeight As Decimal, decTare As Decimal, decPriceUnit As Decimal, decPriceTotal As Decimal) Handles m_amMessenger.SaleScaleStart
        SetDispalyedForm(New frmSecondaryScale(strProduct, blnWeightValid, decWeight, decTare, decPriceUnit, decPriceTotal))
    End Sub

    ''' <summary>
    ''' With no sale id after weighing, the idle form is shown; otherwise the active sale is shown
    ''' again.
    ''' </summary>
    Private Sub m_amMessenger_SaleScaleEnd(lngSaleID As Long?) Handles m_amMessenger.SaleScaleEnd
        If lngSaleID.HasValue Then
            SetDispalyedForm(New frmSecondaryActive(lngSaleID.Value))
        Else
            SetDispalyedForm(New frmSecondaryIdle())
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Called at Load and on configuration changes. Border bitmaps are sized from the current
    ''' pbBorderLeft width and pbBorderTop height. The outer rows and columns of tlpBorder are set
    ''' to 20 to show the frame or to 0 to collapse it, and the container's back colour is updated
    ''' in both cases.
    ''' </summary>
    Private Sub UpdateBordersAndBackgrounds()
        If Config.CustomerDisplayShowBorder Then
            Dim btiImages = GenerateBorderImages(pbBorderLeft.Width, pbBorderTop.Height, Config.CustomerDisplayBorderColor, Config.CustomerDisplayBackColor)

            pbBorderTopLeft.Visible = True
            SetBorderImage(pbBorderTopLeft, btiImages.TopLeft)
            pbBorderTop.Visible = True
            SetBorderImage(pbBorderTop, btiImages.Top)
            pbBorderTopRight.Visible = True
            SetBorderImage(pbBorderTopRight, btiImages.TopRight)
            pbBorderRight.Visible = True
            SetBorderImage(pbBorderRight, btiImages.Right)
            pbBorderBottomRight.Visible = True
            SetBorderImage(pbBorderBottomRight, btiImages.BottomRight)
            pbBorderBottom.Visible = True
            SetBorderImage(pbBorderBottom, btiImages.Bottom)
            pbBorderBottomLeft.Visible = True
            SetBorderImage(pbBorderBottomLeft, btiImages.BottomLeft)
            pbBorderLeft.Visible = True
            SetBorderImage(pbBorderLeft, btiImages.Left)

            tlpBorder.RowStyles(0).Height = 20
            tlpBorder.RowStyles(2).Height = 20
            tlpBorder.ColumnStyles(0).Width = 20
            tlpBorder.ColumnStyles(2).Width = 20
        Else
            pbBorderTopLeft.Visible = False
            pbBorderTop.Visible = False
            pbBorderTopRight.Visible = False
            pbBorderRight.Visible = False
            pbBorderBottomRight.Visible = False
            pbBorderBottom.Visible = False
            pbBorderBottomLeft.Visible = False
            pbBorderLeft.Visible = False

            tlpBorder.RowStyles(0).Height = 0
            tlpBorder.RowStyles(2).Height = 0
            tlpBorder.ColumnStyles(0).Width = 0
            tlpBorder.ColumnStyles(2).Width = 0
        End If

        pnlFormContainer.BackColor = Config.CustomerDisplayBackColor
    End Sub

    ''' <summary>
    ''' The new bitmap is assigned before the old one is disposed, so the control never holds a
    ''' disposed image and regenerated borders do not keep old bitmaps alive.
    ''' </summary>
    Private Sub SetBorderImage(ctlBox As Control, bmpImage As Bitmap)
        Dim imgOld As Image = ctlBox.BackgroundImage
        ctlBox.BackgroundImage = bmpImage
        If imgOld IsNot Nothing Then imgOld.Dispose()
    End Sub


    ''' <summary>
    ''' The previous child is closed and disposed first, so at most one hosted form exists. The new
    ''' form is then disposed on the next call or in FormClosing.
    ''' </summary>
    Public Sub SetDispalyedForm(frmForm As Form)
        Using Trace As New TraceObject

            If m_frmDisplayedForm IsNot Nothing Then
                m_frmDisplayedForm.Close()
                m_frmDisplayedForm.Dispose()
                m_frmDisplayedForm = Nothing
            End If

            m_frmDisplayedForm = frmForm


            ' The child becomes a child window (not top-level) in the border panel, so it fills
            ' the area inside the borders.
            m_frmDisplayedForm.TopLevel = False

            ' Must come after TopLevel = False, because WinForms does not accept a top-level form
            ' as a child of another control.
            m_frmDisplayedForm.Parent = Me.pnlFormContainer
            m_frmDisplayedForm.Dock = DockStyle.Fill
            ' The child is docked and maximized inside the panel; pnlFormContainer_Resize repeats
            ' this when the panel's size changes.
            m_frmDisplayedForm.WindowState = FormWindowState.Maximized
            m_frmDisplayedForm.BackColor = Config.CustomerDisplayBackColor
            m_frmDisplayedForm.Show()
        End Using
    End Sub
End Class
