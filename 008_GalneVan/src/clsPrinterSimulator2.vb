Imports System.IO

''' <summary>
''' Drives the second printer on the shared simulator form, always with ESC/P sequences. The widths
''' are read once here, so later changes on the form are not picked up.
''' </summary>
Public Class clsPrinterSimulator2
    Inherits clsPrinter
    Implements IDisposable

    Private WithEvents m_objSimulator As frmSimulator
    Private m_blnDisposed As Boolean
    Private m_pcsControl As PrinterControlSequences

    Public Sub New()
        m_objSimulator = SimulatorManager.Simulator
        m_pcsControl = New PrinterControlSequencesEscP()

        m_intWidthChars = m_objSimulator.Printer2WidthChars
        m_intWidthPixels = m_objSimulator.Printer2WidthPixels
    End Sub

    Public Overrides Sub Open()
        m_objSimulator.Printer2Open = True
    End Sub

    Public Overrides Sub Close()
        m_objSimulator.Printer2Open = False
    End Sub

    Protected Overrides Sub Print(lstReceiptEntities As List(Of ReceiptEntity), lavVoucher As LoyaltyAppVoucher)
        Dim prsStream As PrinterStream
        Dim bytReceiptData As Byte()

        Using insStream As New MemoryStream
            prsStream = New PrinterStream(insStream, Me.WidthPixels, m_pcsControl)
            prsStream.Init()
            prsStream.PrintEntities(lstReceiptEntities)
            ' The voucher is rendered to WidthPixels, so it is skipped when no pixel width is
            ' known.
            If lavVoucher IsNot Nothing AndAlso WidthPixels > 0 Then
                prsStream.WriteString(vbNewLine & vbNewLine)
                Using bBitmap As Bitmap = lavVoucher.RenderReceptBitmap(WidthPixels)
                    prsStream.WriteBytes(m_pcsControl.Bitmap(bBitmap))
                End Using
            End If
            ' This guard also skips a negative setting, which RepeatString would reject.
            If Settings.ExtraLinesBeforeReceiptCut > 0 Then prsStream.WriteString(RepeatString(vbNewLine, Settings.ExtraLinesBeforeReceiptCut))
            ' The simulator cut takes no feed distance, unlike the serial printer.
            prsStream.WriteBytes(m_pcsControl.Cut())
            bytReceiptData = insStream.ToArray()
        End Using

        ' The whole job is buffered and handed to the form in a single call.
        m_objSimulator.Print2(bytReceiptData)
    End Sub

    ''' <summary>
    ''' No Init is sent, so printer state from the previous job carries over. The caller keeps
    ''' ownership of bBitmap.
    ''' </summary>
    Public Overrides Sub PrintBitmap(bBitmap As Bitmap)
        Dim prsStream As PrinterStream
        Dim bytBitmapData As Byte()

        Using insStream As New MemoryStream
            prsStream = New PrinterStream(insStream, Me.WidthPixels, m_pcsControl)
            prsStream.WriteBytes(m_pcsControl.Bitmap(bBitmap))
            prsStream.WriteBytes(m_pcsControl.Cut())
            bytBitmapData = insStream.ToArray()
        End Using

        m_objSimulator.Print2(bytBitmapData)
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only marks Printer2 closed; the simulator form itself stays alive. Repeated calls do
        ' nothing.
        If Not Me.m_blnDisposed Then
            If disposing Then
                m_objSimulator.Printer2Open = False
            End If
        End If
        Me.m_blnDisposed = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
