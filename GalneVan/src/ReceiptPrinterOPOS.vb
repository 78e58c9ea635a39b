' Drives a receipt printer through POS for .NET. FindPrinter locates the device by service object
' name, and Open claims and enables it and picks a line width. OnWatchdog reopens the device
' lazily under a lock and runs at the start of every print. Both print methods switch to async
' mode and wrap output in a transaction when the device supports it. Text and control sequences
' are buffered into strings, while barcodes and bitmaps go through dedicated calls; bitmaps are
' passed as temporary BMP files, whose paths are collected in a shared list and deleted when the
' print call ends.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.IO
Imports Valtatia.Logging

Imports Microsoft.PointOfService

Imports Valtatia.POS.ReceiptEntities

Public Class ReceiptPrinterOpos
    Inherits ReceiptPrinter
    Implements IDisposable

    ''' <summary>
    ''' Supplies device enumeration and instance creation; provided by the caller.
    ''' </summary>
    Private m_peExplorer As PosExplorer
    Private m_strDeviceName As String
    ''' <summary>
    ''' The open device, or Nothing when none was found or after Close; OnWatchdog treats Nothing as
    ''' the signal to try opening again.
    ''' </summary>
    Private WithEvents m_ppPrinter As PosPrinter
    ''' <summary>
    ''' Serialises OnWatchdog so concurrent callers cannot open the device twice.
    ''' </summary>
    Private m_objSyncRoot As New Object
    ''' <summary>
    ''' Temp bitmap paths written during the current print call; each print method empties this list
    ''' in its Finally block.
    ''' </summary>
    Private m_lstFilesToDelete As New List(Of String)
    ''' <summary>
    ''' Control sequences that PrintEntities converts to characters and embeds in text sent through
    ''' PrintNormal.
    ''' </summary>
    Private m_pcsControl As PrinterControlSequences

    Public Sub New(ByVal peExplorer As PosExplorer, ByVal strDeviceName As String)
        m_peExplorer = peExplorer
        m_strDeviceName = strDeviceName
        m_pcsControl = New PrinterControlSequencesOpos
    End Sub

    ''' <summary>
    ''' Returns an instance for the first enumerated printer whose service object name equals the
    ''' configured name exactly, or Nothing. A failed CreateInstance moves on to the next match, and
    ''' a failure while enumerating also yields Nothing.
    ''' </summary>
    Private Function FindPrinter() As PosPrinter
        Dim ppPrinter As PosPrinter = Nothing
        Try
            Dim dicDevices As DeviceCollection = m_peExplorer.GetDevices(DeviceType.PosPrinter)
            For Each dviDevice As DeviceInfo In dicDevices
                If (dviDevice.ServiceObjectName = m_strDeviceName) Then
                    Try
                        ppPrinter = m_peExplorer.CreateInstance(dviDevice)
                        Exit For
                    Catch ex As Exception
                    End Try
                End If
            Next dviDevice
        Catch ex As Exception
        End Try
        Return ppPrinter
    End Function

    ''' <summary>
    ''' Opens, claims with a 1000 ms timeout and enables the device, then fixes the line width. If
    ''' no device is found, the printer stays Nothing. Errors from the device calls propagate to the
    ''' caller, and OnWatchdog answers them by closing.
    ''' </summary>
    Public Overrides Sub Open()
        m_ppPrinter = FindPrinter()
        If Not (m_ppPrinter Is Nothing) Then
            m_ppPrinter.Open()
            m_ppPrinter.Claim(1000)
            m_ppPrinter.DeviceEnabled = True

            ' A printer that reports no line widths gets fixed defaults of 42 characters and 576
            ' dots.
            If m_ppPrinter.RecLineCharsList.Length = 0 Then
                m_intWidthChars = 42
                m_intWidthPixels = 576
            Else
                ' Picks the narrowest supported width of at least 40 characters, with -1 marking
                ' none found yet: for widths {32, 42, 56} this gives 42.
                Dim minRecLineChars As Integer = -1
                For Each intWidth As Integer In m_ppPrinter.RecLineCharsList
                    If (intWidth >= 40) And ((intWidth < minRecLineChars) Or (minRecLineChars = -1)) Then minRecLineChars = intWidth
                Next

                ' If no width reaches 40, falls back to the widest one: {32, 35} gives 35.
                If minRecLineChars = -1 Then
                    For Each intWidth As Integer In m_ppPrinter.RecLineCharsList
                        If (intWidth > minRecLineChars) Then minRecLineChars = intWidth
                    Next
                End If

                m_intWidthChars = minRecLineChars
                m_ppPrinter.RecLineChars = minRecLineChars
                ' The dot width is read after RecLineChars has been set, so it matches the chosen
                ' character width.
                m_intWidthPixels = m_ppPrinter.RecLineWidth
            End If
        End If
    End Sub

    ''' <summary>
    ''' Releases the device only if it is claimed, then closes it and drops the reference so the
    ''' next watchdog call reopens it. Every error is swallowed so this can clean up after a partly
    ''' failed Open.
    ''' </summary>
    Public Overrides Sub Close()
        Try
            If Not (m_ppPrinter Is Nothing) Then
                If m_ppPrinter.Claimed Then
                    m_ppPrinter.DeviceEnabled = False
                    m_ppPrinter.Release()
                End If
                m_ppPrinter.Close()
                m_ppPrinter = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reopens the device only when a printer is configured and none is open, so a disconnected
    ''' printer gets another attempt before each receipt.
    ''' </summary>
    Public Overrides Sub OnWatchdog()
        SyncLock m_objSyncRoot
            Try
                If Not String.IsNullOrEmpty(Settings.DevicePrinter) Then
                    If (m_ppPrinter Is Nothing) Then
                        Try
                            Open()
                        Catch ex As Exception
                            ' Close undoes whatever part of Open succeeded and leaves the printer
                            ' Nothing for the next attempt.
                            Close()
                            m_ppPrinter = Nothing
                        End Try
                    End If
                End If
            Catch ex As Exception
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Prints only when a claimed device exists; otherwise it returns without printing and without
    ''' an error. The order is: async mode on, transaction start if supported, entities, optional
    ''' voucher, extra blank lines, cut, transaction end, async mode off.
    ''' </summary>
    Protected Overrides Sub Print(ByVal lstReceiptEntities As List(Of ReceiptEntity), _
                                  ByVal lavVoucher As LoyaltyAppVoucher, _
                                  ByVal wwWindow As IWin32Window)

        OnWatchdog()
        ' These flags record which device modes are still switched on, so the Finally block can
        ' undo them if any step throws.
        Dim blnAsyncMode As Boolean = False
        Dim blnTransaction As Boolean = False
        Try
            If Not (m_ppPrinter Is Nothing) Then
                If m_ppPrinter.Claimed Then
                    m_ppPrinter.AsyncMode = True
                    blnAsyncMode = True

                    If m_ppPrinter.CapTransaction Then
                        m_ppPrinter.TransactionPrint(PrinterStation.Receipt, PrinterTransactionControl.Transaction)
                        blnTransaction = True
                    End If

                    'Print
                    PrintEntities(lstReceiptEntities)
                    ' The voucher follows two line breaks and prints as a black-and-white bitmap
                    ' at its rendered width; it is skipped when WidthPixels is not positive.
                    If (Not lavVoucher Is Nothing) AndAlso (WidthPixels > 0) Then
                        m_ppPrinter.PrintNormal(PrinterStation.Receipt, vbCrLf + vbCrLf)
                        Using bVoucher As Bitmap = lavVoucher.RenderReceptBitmap(WidthPixels)
                            Using bmpBW As Bitmap = PrinterControlSequences.GetBitmapBlackWhite(bVoucher)
                                m_ppPrinter.PrintBitmap(PrinterStation.Receipt, SaveBitmap(bmpBW), bVoucher.Width, 0)
                            End Using
                        End Using
                    End If
                    If Settings.ExtraLinesBeforeReceiptCut > 0 Then
                        m_ppPrinter.PrintNormal(PrinterStation.Receipt, ReceiptPrinter.RepeatString(vbCrLf, Settings.ExtraLinesBeforeReceiptCut))
                    End If
                    m_ppPrinter.CutPaper(95)

                    If m_ppPrinter.CapTransaction Then m_ppPrinter.TransactionPrint(PrinterStation.Receipt, PrinterTransactionControl.Normal)
                    ' Cleared before leaving the Try block so the Finally block does not end the
                    ' transaction a second time.
                    blnTransaction = False
                    m_ppPrinter.AsyncMode = False
                    blnAsyncMode = False
                End If
            End If
        Finally
            ' Cleanup errors are swallowed so they cannot replace the original exception or stop
            ' the temp file deletion below.
            Try
                If blnTransaction Then m_ppPrinter.TransactionPrint(PrinterStation.Receipt, PrinterTransactionControl.Normal)
            Catch ex As Exception
            End Try
            Try
                If blnAsyncMode Then m_ppPrinter.AsyncMode = False
            Catch ex As Exception
            End Try

            ' Temp files are deleted only after the device has left transaction and async mode, so
            ' each file outlives every print call that named it.
            For Each strPathName As String In m_lstFilesToDelete
                File.Delete(strPathName)
            Next
            m_lstFilesToDelete.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same mode handling as Print, but prints one black-and-white bitmap followed by line
    ''' feeds up to the cutter, then cuts.
    ''' </summary>
    Public Overrides Sub PrintBitmap(ByVal bBitmap As Bitmap,
                                     ByVal wwWindow As IWin32Window)

        OnWatchdog()
        Dim blnAsyncMode As Boolean = False
        Dim blnTransaction As Boolean = False
        Try
            If Not (m_ppPrinter Is Nothing) Then
                If m_ppPrinter.Claimed Then
                    m_ppPrinter.AsyncMode = True
                    blnAsyncMode = True

                    If m_ppPrinter.CapTransaction Then
                        m_ppPrinter.TransactionPrint(PrinterStation.Receipt, PrinterTransactionControl.Transaction)
                        blnTransaction = True
                    End If

                    'Print
                    Using bmpBW As Bitmap = PrinterControlSequences.GetBitmapBlackWhite(bBitmap)
                        m_ppPrinter.PrintBitmap(PrinterStation.Receipt, SaveBitmap(bmpBW), bBitmap.Width, 0)
                    End Using

                    Dim strFooter As String = String.Empty
                    ' RecLinesToPaperCut plus the configured extra lines: 5 plus 2 gives seven
                    ' line breaks, and the loop does not run when the sum is below 1.
                    For intIndex As Integer = 1 To m_ppPrinter.RecLinesToPaperCut + Settings.ExtraLinesBeforeReceiptCut
                        strFooter += vbCrLf
                    Next
                    m_ppPrinter.PrintNormal(PrinterStation.Receipt, strFooter)

                    m_ppPrinter.CutPaper(95)

                    If m_ppPrinter.CapTransaction Then m_ppPrinter.TransactionPrint(PrinterStation.Receipt, PrinterTransactionControl.Normal)
                    blnTransaction = False
                    m_ppPrinter.AsyncMode = False
                    blnAsyncMode = False
                End If
            End If
        Finally
            Try
                If blnTransaction Then m_ppPrinter.TransactionPrint(PrinterStation.Receipt, PrinterTransactionControl.Normal)
            Catch ex As Exception
            End Try
            Try
                If blnAsyncMode Then m_ppPrinter.AsyncMode = False
            Catch ex As Exception
            End Try

            For Each strPathName As String In m_lstFilesToDelete
                File.Delete(strPathName)
            Next
            m_lstFilesToDelete.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Saves the bitmap as a BMP temp file with a compression encoder parameter and returns the
    ''' path for PosPrinter.PrintBitmap. The path is queued for deletion by the calling print
    ''' method.
    ''' </summary>
    Private Function SaveBitmap(ByVal bBitmap As Bitmap) As String
        'Specify Encoder infos
        Dim eCompressionMode As EncoderParameters = New EncoderParameters
        Dim ImageCodecInfo As ImageCodecInfo = GetEncoderInfo("image/bmp")

        eCompressionMode = New EncoderParameters(1)
        eCompressionMode.Param(0) = New EncoderParameter(Imaging.Encoder.Compression, 6L)

        'Create Temp file
        Dim strPathName As String = Path.GetTempFileName()

        'Save the new bitmap  
        bBitmap.Save(strPathName, ImageCodecInfo, eCompressionMode)

        'Add to list of files to delete when finished
        m_lstFilesToDelete.Add(strPathName)
        Return strPathName
    End Function

    ''' <summary>
    ''' Returns the first installed GDI+ encoder whose MIME type matches exactly, or Nothing.
    ''' </summary>
    Private Function GetEncoderInfo(ByVal strFormat As String) As ImageCodecInfo
        For Each iciEncoder As ImageCodecInfo In ImageCodecInfo.GetImageEncoders()
            If iciEncoder.MimeType = strFormat Then Return iciEncoder
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Collects text and control characters in one string and sends it with PrintNormal. The buffer
    ''' is flushed before each barcode or bitmap so output keeps the entity order. Barcodes and
    ''' bitmaps are dropped when the device lacks the matching capability, and unlisted entity types
    ''' are skipped.
    ''' </summary>
    Private Sub PrintEntities(ByVal lstReceiptEntities As List(Of ReceiptEntity))
        Dim strBuffer As String = String.Empty
        For Each rectEntity As ReceiptEntity In lstReceiptEntities
            Select Case rectEntity.GetType
                Case GetType(ReceiptEntityText)
                    strBuffer += CType(rectEntity, ReceiptEntityText).Text
                Case GetType(ReceiptEntityBold)
                    strBuffer += BytesToChars(m_pcsControl.Bold)
                Case GetType(ReceiptEntityUnderline)
                    strBuffer += BytesToChars(m_pcsControl.Underline)
                Case GetType(ReceiptEntityWide)
                    strBuffer += BytesToChars(m_pcsControl.Wide)
                Case GetType(ReceiptEntityNormal)
                    strBuffer += BytesToChars(m_pcsControl.Normal)
                Case GetType(ReceiptEntityBarcode)
                    If m_ppPrinter.CapRecBarCode Then
                        If Not String.IsNullOrEmpty(strBuffer) Then
                            m_ppPrinter.PrintNormal(PrinterStation.Receipt, strBuffer)
                            strBuffer = String.Empty
                        End If
                        ' Prints a Code128 barcode across the full dot width, with human-readable
                        ' text below it.
                        m_ppPrinter.PrintBarCode(PrinterStation.Receipt, CType(rectEntity, ReceiptEntityBarcode).Text, BarCodeSymbology.Code128, 100, m_intWidthPixels, -2, BarCodeTextPosition.Below)
                    End If
                Case GetType(ReceiptEntityNVLogo)
                    strBuffer += BytesToChars(m_pcsControl.NVLogo(CType(rectEntity, ReceiptEntityNVLogo).Index))
                Case GetType(ReceiptEntityBitmap)
                    Dim bBitmap As Bitmap = CType(rectEntity, ReceiptEntityBitmap).Bitmap
                    If Not (bBitmap Is Nothing) AndAlso (m_ppPrinter.CapRecBitmap) Then
                        If Not String.IsNullOrEmpty(strBuffer) Then
                            m_ppPrinter.PrintNormal(PrinterStation.Receipt, strBuffer)
                            strBuffer = String.Empty
                        End If

                        ' Uses the same full-width alignment as the stream printer, then reduces
                        ' the image to black and white and passes it through a temp file.
                        Using bAligned As Bitmap = PrinterStream.BitmapAlign(bBitmap, CType(rectEntity, ReceiptEntityBitmap).Alignment, m_intWidthPixels)
                            Using bmpBW As Bitmap = PrinterControlSequences.GetBitmapBlackWhite(bAligned)
                                m_ppPrinter.PrintBitmap(PrinterStation.Receipt, SaveBitmap(bmpBW), bmpBW.Width, -1)
                            End Using
                        End Using
                    End If
            End Select
        Next
        ' Sends whatever text remains after the last barcode or bitmap.
        If Not String.IsNullOrEmpty(strBuffer) Then
            m_ppPrinter.PrintNormal(PrinterStation.Receipt, strBuffer)
        End If
    End Sub

    ''' <summary>
    ''' Maps each byte to one character in order, so control sequences can travel inside the strings
    ''' that PrintNormal accepts.
    ''' </summary>
    Private Function BytesToChars(ByVal abytBytes() As Byte) As String
        Dim strBuilder As New System.Text.StringBuilder
        For Each bytByte As Byte In abytBytes
            strBuilder.Append(Chr(bytByte))
        Next
        Return strBuilder.ToString
    End Function

    Private Sub WriteToPrinter(ByVal abytData() As Byte)
        Dim strData As String = System.Text.Encoding.ASCII.GetString(abytData)
        m_ppPrinter.PrintImmediate(PrinterStation.Receipt, strData)
    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' Set by the first Dispose call so that later calls do nothing.
    ''' </summary>
    Private m_blnDisposed As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Close runs only when disposing is True.
        If Not Me.m_blnDisposed Then
            If disposing Then
                Me.Close()
            End If
        End If
        Me.m_blnDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region

End Class
