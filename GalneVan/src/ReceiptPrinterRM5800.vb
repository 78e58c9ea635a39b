' Prints receipts on an RM5800 printer over a COM port. The whole receipt, including voucher and
' trailing blank lines, is rendered into one bitmap and sent as a single job. Each operation runs
' on a fresh foreground thread, which creates a device object inside a DeviceAccessCoordinator for
' the port and disposes both when done; this is why Open and Close are empty. Device errors are
' thrown as PrinterErrorException, and worker exceptions are rethrown on the caller's thread. Only
' Initialize has a time limit.
Imports System.Drawing
Imports System.Windows.Forms
Imports Valtatia.POS.ReceiptRendering
Imports Valtatia.Logging
Imports System.ServiceModel

Imports Valtatia.POS.ReceiptEntities

Public Class ReceiptPrinterRM5800
    Inherits ReceiptPrinter

    Private Const LOG_TAG As String = "ReceiptPrinterRM5800"

    Private ReadOnly m_strComPort As String
    Private ReadOnly m_intCutDots As Integer
    Private ReadOnly m_intHeadWidthDots As Integer
    Private ReadOnly m_intLeftMarginDots As Integer
    Private ReadOnly m_intRightMarginDots As Integer
    Private ReadOnly m_fsFontSize As FontSize
    Private ReadOnly m_blnIgnorePaperType As Boolean
    Private ReadOnly m_blnEnableCutter As Boolean

    ''' <summary>
    ''' Used both to measure the character width below and to render receipts.
    ''' </summary>
    Private m_rfFont As ReceiptFont

    Public Sub New(ByVal strComPort As String,
                   ByVal intCutDots As Integer,
                   ByVal intHeadWidthDots As Integer,
                   ByVal intLeftMarginDots As Integer,
                   ByVal intRightMarginDots As Integer,
                   ByVal fsFontSize As FontSize,
                   ByVal blnIgnorePaperType As Boolean,
                   ByVal blnEnableCutter As Boolean)

        m_strComPort = strComPort
        m_intCutDots = intCutDots
        m_intHeadWidthDots = intHeadWidthDots
        m_intLeftMarginDots = intLeftMarginDots
        m_intRightMarginDots = intRightMarginDots
        m_fsFontSize = fsFontSize
        m_blnIgnorePaperType = blnIgnorePaperType
        m_blnEnableCutter = blnEnableCutter

        m_rfFont = New ReceiptFont(fsFontSize)

        ' The printable area is the head width less both margins. A 576-dot head with 16-dot
        ' margins gives 544 dots; at 12 dots per regular character, Int floors 45.33 to 45
        ' characters.
        m_intWidthPixels = intHeadWidthDots - intLeftMarginDots - intRightMarginDots
        m_intWidthChars = Int(m_intWidthPixels / m_rfFont.FontSize(CharFlags.Regular).Width)
    End Sub

    ''' <summary>
    ''' Configures the device, waiting at most 2000 ms. Any failure, including the timeout, is
    ''' logged and reported as False rather than thrown.
    ''' </summary>
    Public Overrides Function Initialize() As Boolean
        Try
            ProcessOnThread(Sub()
                                Using dacDeviceLock As New DeviceAccessCoordinator(m_strComPort)
                                    Using rmDevice As New RM5800Printer(m_strComPort, m_blnIgnorePaperType, m_blnEnableCutter, CByte(m_intCutDots))
                                        rmDevice.Initialize()
                                    End Using
                                End Using
                            End Sub, 2000)
            Return True
        Catch ex As Exception
            Log.LogWarning(LOG_TAG, $"Error initializing device. {ex.GetType().Name}: {ex.Message}")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Nothing to open or close, because every call creates, uses and disposes its own device.
    ''' </summary>
    Public Overrides Sub Open()
    End Sub

    Public Overrides Sub Close()
    End Sub

    Protected Overrides Sub Print(ByVal lstReceiptEntities As List(Of ReceiptEntity),
                                  ByVal lavVoucher As LoyaltyAppVoucher,
                                  ByVal wwWindow As IWin32Window)

        ' The rendered bitmap is disposed after PrintBitmap returns, which only happens once the
        ' print thread has finished.
        Using bReceipt As Bitmap = RenderReceipt(lstReceiptEntities, lavVoucher)
            PrintBitmap(bReceipt, wwWindow)
        End Using
    End Sub

    Public Overrides Sub PrintBitmap(ByVal bBitmap As Bitmap,
                                     ByVal wwWindow As IWin32Window)
        ' Waits for the print with no time limit. While the device reports a timeout, a popup is
        ' shown over wwWindow; it is hidden once the device reports the timeout resolved.
        ProcessOnThread(Sub()
                            Dim ehTimeoutOccurred As EventHandler = Sub(sender As Object, e As EventArgs)
                                                                        frmReceiptPrinterRM5800Timeout.ShowPopup(wwWindow)
                                                                    End Sub
                            Dim ehTimeoutResolved As EventHandler = Sub(sender As Object, e As EventArgs)
                                                                        frmReceiptPrinterRM5800Timeout.HidePopup()
                                                                    End Sub

                            Using dacDeviceLock As New DeviceAccessCoordinator(m_strComPort)
                                Using rmDevice As New RM5800Printer(m_strComPort, m_blnIgnorePaperType, m_blnEnableCutter, CByte(m_intCutDots))
                                    AddHandler rmDevice.TimeoutOccurred, ehTimeoutOccurred
                                    AddHandler rmDevice.TimeoutResolved, ehTimeoutResolved

                                    ' Configuration errors abort the job before any bitmap is
                                    ' sent.
                                    Dim lstErrors As List(Of PrinterErrorEnum) = rmDevice.ConfigureForReceipt()
                                    If Not (lstErrors Is Nothing) AndAlso (lstErrors.Count > 0) Then Throw New PrinterErrorException(lstErrors.ToArray())

                                    lstErrors = rmDevice.PrintBitmap(bBitmap)
                                    If Not (lstErrors Is Nothing) AndAlso (lstErrors.Count > 0) Then Throw New PrinterErrorException(lstErrors.ToArray())

                                    ' Handlers are detached here only when both steps succeed; the
                                    ' device object is disposed either way.
                                    RemoveHandler rmDevice.TimeoutResolved, ehTimeoutResolved
                                    RemoveHandler rmDevice.TimeoutOccurred, ehTimeoutOccurred
                                End Using
                            End Using
                        End Sub)
    End Sub

    ''' <summary>
    ''' Appends the voucher bitmap and the configured line breaks to the caller's list, so the list
    ''' given to Print grows. It then renders at the printable width and copies the result into a
    ''' white head-width image, offset by the left margin. With a 16-dot left margin, a 544-dot
    ''' receipt occupies columns 16 to 559 of a 576-dot image.
    ''' </summary>
    Private Function RenderReceipt(ByVal lstReceiptEntities As List(Of ReceiptEntity),
                                   ByVal lavVoucher As LoyaltyAppVoucher) As Bitmap

        ' The voucher bitmap is disposed at the end of this block, so the entity added for it is
        ' usable only during Render below.
        Using bVoucher As Bitmap = If((Not lavVoucher Is Nothing) AndAlso (WidthPixels > 0), lavVoucher.RenderReceptBitmap(WidthPixels), Nothing)
            If Not (bVoucher Is Nothing) Then lstReceiptEntities.Add(New ReceiptEntityBitmap(Nothing, bVoucher, bVoucher.Height, bVoucher.Width, HorizontalAlignment.Center))
            For i As Integer = 0 To Settings.ExtraLinesBeforeReceiptCut - 1
                lstReceiptEntities.Add(New ReceiptEntityText(vbCrLf))
            Next

            Using bReceipt As Bitmap = ReceiptRenderer.Render(lstReceiptEntities, m_rfFont, WidthPixels)
                ' The caller owns the returned bitmap; the intermediate render is disposed here.
                Dim bOutput As New Bitmap(m_intHeadWidthDots, bReceipt.Height, Imaging.PixelFormat.Format24bppRgb)
                Using gfOutput As Graphics = Graphics.FromImage(bOutput)
                    gfOutput.Clear(Color.White)
                    gfOutput.DrawImage(bReceipt, m_intLeftMarginDots, 0)
                    gfOutput.Flush()
                End Using
                Return bOutput
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Runs the action on a named foreground thread and waits up to intTimeoutMs. On timeout the
    ''' thread is aborted and a TimeoutException is thrown. Otherwise any exception caught on the
    ''' thread is rethrown here with its original stack trace.
    ''' </summary>
    Private Shared Sub ProcessOnThread(ByVal aAction As Action, ByVal intTimeoutMs As Integer)
        Dim exCaught As Exception = Nothing
        Dim thThread As New Threading.Thread(Sub()
                                                 Try
                                                     aAction.Invoke()
                                                 Catch ex As Exception
                                                     exCaught = ex
                                                 End Try
                                             End Sub) With {
                                                .IsBackground = False,
                                                .Name = "Receipt print thread"
                                            }
        thThread.Start()
        If Not thThread.Join(intTimeoutMs) Then
            thThread.Abort()
            Throw New TimeoutException("Timed out communicating with receipt printer")
        Else
            If Not exCaught Is Nothing Then
                Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(exCaught).Throw()
                Throw exCaught
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like the timed overload but waits until the action finishes, however long it takes.
    ''' </summary>
    Private Shared Sub ProcessOnThread(ByVal aAction As Action)
        Dim exCaught As Exception = Nothing
        Dim thThread As New Threading.Thread(Sub()
                                                 Try
                                                     aAction.Invoke()
                                                 Catch ex As Exception
                                                     exCaught = ex
                                                 End Try
                                             End Sub) With {
                                                .IsBackground = False,
                                                .Name = "Receipt print thread"
                                            }
        thThread.Start()
        thThread.Join()
        If Not exCaught Is Nothing Then
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(exCaught).Throw()
            Throw exCaught
        End If
    End Sub
End Class
