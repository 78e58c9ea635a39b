Imports Valtatia.Logging

''' <summary>
''' Receipt printer on a serial link. Each public operation sends its commands and then reads
''' status, returning any errors as a list. An empty list means no error was reported.
''' </summary>
Public Class RM5800Printer
    Implements IDisposable

    Public Event TimeoutOccurred As EventHandler
    Public Event TimeoutResolved As EventHandler

    Private Const LOG_TAG As String = "RM5800Interface"

    ''' <summary>
    ''' Captured at construction, so timeout events are posted to the creating thread, e.g. the UI
    ''' thread. Without a context they are raised on the comms handler's thread.
    ''' </summary>
    Private ReadOnly m_scSyncContext As Threading.SynchronizationContext
    Private WithEvents m_rcthComms As RM5800CommsTimeoutHandler

    Private ReadOnly m_blnIgnorePaperType As Boolean
    Private ReadOnly m_blnEnableCutter As Boolean
    Private ReadOnly m_bytCutFeedDots As Byte
    Private m_blnDisposed As Boolean

    ''' <summary>
    ''' Shared, so units of work from every instance run one at a time, not only those from this
    ''' instance.
    ''' </summary>
    Private Shared ReadOnly ms_objUnitOfWorkSyncRoot As Object = New Object

    Public Sub New(strPort As String,
                   blnIgnorePaperType As Boolean,
                   blnEnableCutter As Boolean,
                   bytCutFeedDots As Byte)
        m_scSyncContext = Threading.SynchronizationContext.Current
        m_blnIgnorePaperType = blnIgnorePaperType
        m_blnEnableCutter = blnEnableCutter
        m_bytCutFeedDots = bytCutFeedDots

        Log.LogDebug(LOG_TAG, $"Opening RM5800 printer, port={strPort}")
        m_rcthComms = New RM5800CommsTimeoutHandler(strPort)

    End Sub

    Private Sub m_chComms_TimeoutOccurred(sender As Object, e As EventArgs) Handles m_rcthComms.TimeoutOccurred
        If m_scSyncContext IsNot Nothing Then
            m_scSyncContext.Post(Sub(a) RaiseEvent TimeoutOccurred(Me, EventArgs.Empty), Nothing)
        Else
            RaiseEvent TimeoutOccurred(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub m_chComms_TimeoutResolved(sender As Object, e As EventArgs) Handles m_rcthComms.TimeoutResolved
        If m_scSyncContext IsNot Nothing Then
            m_scSyncContext.Post(Sub(a) RaiseEvent TimeoutResolved(Me, EventArgs.Empty), Nothing)
        Else
            RaiseEvent TimeoutResolved(Me, EventArgs.Empty)
        End If
    End Sub

    Public Function Initialize() As List(Of PrinterErrorEnum)
        SyncLock ms_objUnitOfWorkSyncRoot ' Lock is for the whole unit of work operation
            Log.LogDebug(LOG_TAG, "Initialize() called")
            ' Reset Information Mode (Pages 10-9 to 10-10)
            For intCount As Integer = 0 To 4
                ' Sends ESC @ five times, 100 ms apart. The NoResume calls are used throughout,
                ' including for the status read.
                m_rcthComms.WriteNoResume(&H1BS, AscW("@"c))
                Threading.Thread.Sleep(100)
            Next

            Dim lstErrors = GetErrorsNoResume()

            Log.LogDebug(LOG_TAG, $"Returning status: {String.Join(", ", lstErrors)}")
            Return lstErrors
        End SyncLock
    End Function

    Public Function ConfigureForReceipt() As List(Of PrinterErrorEnum)
        SyncLock ms_objUnitOfWorkSyncRoot ' Lock is for the whole unit of work operation
            ' Paper type sensor is not reliable.  If configured, just turn off the paper type check (can't turn off the top of foil sensor).
            If Not m_blnIgnorePaperType Then
                ' With the paper-type check in use, nothing is sent and no status is read. The
                ' empty list is returned at once.
                Return New List(Of PrinterErrorEnum)
            End If

            Log.LogDebug(LOG_TAG, "ConfigureForReceipt() called")

            ' Set function that discriminates printer sensors as POS type.  Note that only the "top of form" sensor is discriminated in this mode (can not discriminate front paper type).
            m_rcthComms.Write(&H12S, AscW("/"c), &H1S)

            Log.LogDebug(LOG_TAG, "Getting printer status")
            Dim lstErrors = GetErrors()

            Log.LogDebug(LOG_TAG, $"Returning status: {String.Join(", ", lstErrors)}")
            Return lstErrors
        End SyncLock
    End Function

    Public Function PrintBitmap(bBitmap As Bitmap) As List(Of PrinterErrorEnum)
        Dim lstBytes As New List(Of Byte())
        Log.LogDebug(LOG_TAG, "PrintBitmap() called")

        Dim lstErrors As List(Of PrinterErrorEnum)

        SyncLock ms_objUnitOfWorkSyncRoot ' Lock is for the whole unit of work operation
            ' The lock is released after this check, so another operation can run before the print
            ' is written. Errors found here mean nothing is printed.
            lstErrors = GetErrors()
            Log.LogDebug(LOG_TAG, $"Pre-printing status: {String.Join(", ", lstErrors)}")
            If lstErrors.Count > 0 Then
                Return lstErrors
            End If
        End SyncLock

        ' Conversion and dithering run outside the lock, so image processing does not hold up
        ' other printer operations.
        Dim iBitmap As ImageManipulator = ImageManipulator.FromBitmap(bBitmap)
        iBitmap.DitherPixels() ' Dither (triangular distribution noise behind 1-bit image data to reduce quantisation noise)
        ' Bit endianness of the image is always the opposite to the printer bit order:
        '	Printer MSB first => image bit LSB left
        '	Printer LSB first => image bit MSB left

        lstBytes.Add({&H1BS, AscW("="c), &H1S}) ' Set image endianness for bitmap printing (image MSB left, corresponds with printer LSB first bit order), page 10-26.
        lstBytes.Add({&H1BS, AscW("V"c)})
        lstBytes.Add(BitConverter.GetBytes(CUShort(bBitmap.Height))) ' Set image height to be printed
        lstBytes.AddRange(iBitmap.ToPrinterBytesLines(True))
        ' The feed of m_bytCutFeedDots dots is always sent. The cut follows it only when the
        ' cutter is enabled.
        lstBytes.Add({&H1BS, AscW("J"c), m_bytCutFeedDots})
        If m_blnEnableCutter Then
            lstBytes.Add({&H1BS, AscW("i"c)}) ' Enable cutter (full cut)
        End If

        Log.LogDebug(LOG_TAG, "Printing bitmap")
        SyncLock ms_objUnitOfWorkSyncRoot ' Lock is for the whole unit of work operation
            ' All commands go out as one write. The status read shares the lock, so it reflects
            ' this job.
            m_rcthComms.Write(ConcatArrays(lstBytes.ToArray()))
            lstErrors = GetErrors()
        End SyncLock

        Log.LogDebug(LOG_TAG, $"Printing status: {String.Join(", ", lstErrors)}")
        Return lstErrors
    End Function

    Public Function KickDrawer(bytPinIndex As Byte, bytOnTime As Byte, bytOffTime As Byte) As List(Of PrinterErrorEnum)
        SyncLock ms_objUnitOfWorkSyncRoot ' Lock is for the whole unit of work operation
            Log.LogDebug(LOG_TAG, "KickDrawer() called")
            ' The pin index and on/off times are passed to ESC p unchecked.
            m_rcthComms.Write(&H1BS, AscW("p"c), bytPinIndex, bytOnTime, bytOffTime)

            Log.LogDebug(LOG_TAG, "Getting printer status")
            Dim lstErrors = GetErrors()

            Log.LogDebug(LOG_TAG, $"Printing status: {String.Join(", ", lstErrors)}")
            Return lstErrors
        End SyncLock
    End Function

    ''' <summary>
    ''' Same as GetErrors but using the NoResume calls. Only Initialize uses it.
    ''' </summary>
    Private Function GetErrorsNoResume() As List(Of PrinterErrorEnum)
        Dim abytErrors As Byte() = Nothing
        Dim lstPrinterErrors As New List(Of PrinterErrorEnum)

        ' Have to check bit 7 of both bytes to see if the response is valid
        For intIndex As Integer = 0 To 5 ' 6 attempts to make sure we actually have the right response (the buffer periodically picks up old data with the incorrect response)
            ' Both status queries are sent together, so the reply is two bytes.
            m_rcthComms.WriteNoResume({&H12S, AscW("e"c), &H1S, &H12S, AscW("e"c), &H0S})
            m_rcthComms.FlushNoResume()
            Try
                ' A read failure is swallowed and counts as a failed attempt.
                abytErrors = m_rcthComms.ReadNoResume(2)
            Catch
                ' Do nothing
            End Try

            ' A reply is accepted only if both bytes have bit 7 set, e.g. 81 C2.
            If abytErrors IsNot Nothing _
                AndAlso abytErrors.Length = 2 _
                AndAlso (abytErrors(0) And &H80S) = &H80S _
                AndAlso (abytErrors(1) And &H80S) = &H80S Then
                Exit For
            End If
            abytErrors = Nothing
        Next

        ' After six failed attempts Nothing is passed on. That gives an empty list, the same
        ' result as a printer reporting no errors.
        Return ProcessStatusResponse(abytErrors)
    End Function

    Private Function GetErrors() As List(Of PrinterErrorEnum)
        ' Examine the status of the RM5800 bi-directional printer (Chapter 15, Page 5)
        ' Note that some errors will not be output if the printer automatically recovers from the error.  E.g. if the cutter is engaged, it will cut the paper then recover.
        Dim abytErrors As Byte() = Nothing

        ' Have to check bit 7 of both bytes to see if the response is valid
        For intIndex As Integer = 0 To 5 ' 6 attempts to make sure we actually have the right response (the buffer periodically picks up old data with the incorrect response)
            m_rcthComms.Write({&H12S, AscW("e"c), &H1S, &H12S, AscW("e"c), &H0S})
            m_rcthComms.Flush()
            Try
                abytErrors = m_rcthComms.Read(2)
            Catch
                ' Do nothing
            End Try

            If abytErrors IsNot Nothing _
                AndAlso abytErrors.Length = 2 _
                AndAlso (abytErrors(0) And &H80S) = &H80S _
                AndAlso (abytErrors(1) And &H80S) = &H80S Then
                Exit For
            End If
            abytErrors = Nothing
        Next

        Return ProcessStatusResponse(abytErrors)
    End Function

    Private Function ProcessStatusResponse(abytResponse As Byte()) As List(Of PrinterErrorEnum)
        Dim lstPrinterErrors As New List(Of PrinterErrorEnum)

        If abytResponse IsNot Nothing Then
            For Each bytResponse As Byte In abytResponse
                ' The top two bits tell the bytes apart: 10xxxxxx is the first byte and 11xxxxxx
                ' the second. Any other byte is ignored, so the order of the two bytes does not
                ' matter.
                Select Case bytResponse And &HC0S
                    ' E.g. &H83 yields OutOfPaper and DoorOpen.
                    Case &H80S ' First byte
                        ' Out of paper
                        If (bytResponse And &H1S) = &H1S Then
                            lstPrinterErrors.Add(PrinterErrorEnum.OutOfPaper)
                        End If

                        ' Offline / Door open
                        If (bytResponse And &H2S) = &H2S Then
                            lstPrinterErrors.Add(PrinterErrorEnum.DoorOpen)
                        End If

                        ' Overheating
                        If (bytResponse And &H8S) = &H8S Then
                            lstPrinterErrors.Add(PrinterErrorEnum.Overheating)
                        End If

                        ' Battery / power supply low
                        If (bytResponse And &H10S) = &H10S Then
                            lstPrinterErrors.Add(PrinterErrorEnum.PowerSupplyLow)
                        End If

                    Case &HC0S ' Second byte
                        ' Paper type (mask is to look for unconfigured)
                        If Not m_blnIgnorePaperType _
                            AndAlso (bytResponse And &H6S) = &H0S Then
                            ' Bits 1 and 2 both clear count as wrong paper. &HC0 is flagged, but
                            ' &HC2 and &HC4 are not.
                            lstPrinterErrors.Add(PrinterErrorEnum.WrongPaperType)
                        End If

                End Select
            Next
        End If

        Return lstPrinterErrors
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' Only the first call disposes the comms handler. Later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.m_blnDisposed Then
            If m_rcthComms IsNot Nothing Then
                Me.m_rcthComms.Dispose()
            End If
            Me.m_rcthComms = Nothing
            Me.m_blnDisposed = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
