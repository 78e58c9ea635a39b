' Receipt printer on a serial port where each operation opens its own stream from the stored port
' settings and disposes it when done. The constructor stores the settings and picks control
' sequences for the printer language. It then sends the app-start sequence straight away, so
' building the object already writes to the port. Print writes init, the parsed entities, an
' optional loyalty voucher image, extra feed lines and a cut. PrintBitmap writes only an image and
' a cut.
Imports System.IO
Imports System.IO.Ports

Public Class ReceiptPrinterSerial
    Inherits ReceiptPrinter

    Private m_strComPort As String
    Private m_intBaud As Integer
    Private m_pParity As Parity
    Private m_intDataBits As Integer
    Private m_sbStopBits As StopBits
    Private m_blnXonXoff As Boolean
    Private m_blnRtsCts As Boolean
    Private m_blnDsrDtr As Boolean
    Private m_scmCommsMethod As SerialCommsMethod
    Private m_intCutFeedDots As Integer

    ''' <summary>
    ''' Chosen once in the constructor from the printer language and used by every later print.
    ''' </summary>
    Private m_pcsControl As PrinterControlSequences

    Public Sub New(strComPort As String, intBaud As Integer, pParity As Parity, intDataBits As Integer, sbStopBits As StopBits,
                   blnXonXoff As Boolean, blnRtsCts As Boolean, blnDsrDtr As Boolean,
                   scmCommsMethod As SerialCommsMethod,
                   intWidthChars As Integer, intWidthPixels As Integer,
                   intCutFeedDots As Integer, pleLanguage As PrinterLanguageEnum)
        m_strComPort = strComPort
        m_intBaud = intBaud
        m_pParity = pParity
        m_intDataBits = intDataBits
        m_sbStopBits = sbStopBits
        m_blnXonXoff = blnXonXoff
        m_blnRtsCts = blnRtsCts
        m_blnDsrDtr = blnDsrDtr
        m_scmCommsMethod = scmCommsMethod

        m_intWidthChars = intWidthChars
        m_intWidthPixels = intWidthPixels

        m_intCutFeedDots = intCutFeedDots

        m_pcsControl = GetControlSequences(pleLanguage)

        'Initialise App Start Sequence
        Using m_ssStream As IO.Stream = GetStream()
            m_pcsControl.AppStartInit(m_ssStream)
        End Using
    End Sub

    ''' <summary>
    ''' Open and Close have nothing to do because every print opens and closes its own connection.
    ''' </summary>
    Public Overrides Sub Open()
        'We'll do this every time we connect, so we create some closeable object
    End Sub

    Public Overrides Sub Close()
        'We'll do this every time we connect, so we create some closeable object
    End Sub

    Protected Overrides Sub Print(lstReceiptEntities As List(Of ReceiptEntity), lavVoucher As LoyaltyAppVoucher, wwWindow As IWin32Window)
        Dim prsStream As PrinterStream

        Using m_ssStream As IO.Stream = GetStream()
            prsStream = New PrinterStream(m_ssStream, Me.WidthPixels, m_pcsControl)
            prsStream.Init()
            prsStream.PrintEntities(lstReceiptEntities)
            ' The voucher image is added only when a voucher was passed and the pixel width is
            ' known, after two blank lines that separate it from the receipt.
            If lavVoucher IsNot Nothing AndAlso WidthPixels > 0 Then
                prsStream.WriteString(vbNewLine & vbNewLine)
                Using bBitmap As Bitmap = lavVoucher.RenderReceptBitmap(WidthPixels)
                    prsStream.WriteBytes(m_pcsControl.Bitmap(bBitmap))
                End Using
            End If
            ' Extra blank lines come before the cut, which feeds m_intCutFeedDots as given to the
            ' constructor.
            If Settings.ExtraLinesBeforeReceiptCut > 0 Then prsStream.WriteString(RepeatString(vbNewLine, Settings.ExtraLinesBeforeReceiptCut))
            prsStream.WriteBytes(m_pcsControl.Cut(m_intCutFeedDots))
        End Using
    End Sub

    Public Overrides Sub PrintBitmap(bBitmap As Bitmap, wwWindow As IWin32Window)
        Dim prsStream As PrinterStream

        Using m_ssStream As IO.Stream = GetStream()
            prsStream = New PrinterStream(m_ssStream, Me.WidthPixels, m_pcsControl)
            ' Unlike Print, this path sends no Init sequence before the image.
            prsStream.WriteBytes(m_pcsControl.Bitmap(bBitmap))
            prsStream.WriteBytes(m_pcsControl.Cut(m_intCutFeedDots))
        End Using
    End Sub

    Private Function GetStream() As Stream
        ' Any method value other than Sync uses the normal serial stream.
        Select Case m_scmCommsMethod
            Case SerialCommsMethod.Normal : Return New SerialStreamNormal(m_strComPort, m_intBaud, m_pParity, m_intDataBits, m_sbStopBits, m_blnXonXoff, m_blnRtsCts, m_blnDsrDtr)
            Case SerialCommsMethod.Sync : Return New SerialStreamSync(m_strComPort, m_intBaud, m_pParity, m_intDataBits, m_sbStopBits, m_blnXonXoff, m_blnRtsCts, m_blnDsrDtr)
            Case Else : Return New SerialStreamNormal(m_strComPort, m_intBaud, m_pParity, m_intDataBits, m_sbStopBits, m_blnXonXoff, m_blnRtsCts, m_blnDsrDtr)
        End Select
    End Function

End Class
