Imports System.IO

''' <summary>
''' Drives the first printer on the shared simulator form, as receipt entities. The widths
''' are read once here, so later changes on the form are not picked up.
''' </summary>
Public Class ReceiptPrinterSimulator1
    Inherits ReceiptPrinter
    Implements IDisposable

    Private WithEvents m_objSimulator As frmSimulator
    Private m_blnDisposed As Boolean

    Public Sub New()
        m_objSimulator = SimulatorManager.Simulator

        m_intWidthChars = m_objSimulator.Printer1WidthChars
        m_intWidthPixels = m_objSimulator.Printer1WidthPixels
    End Sub

    Public Overrides Sub Open()
        m_objSimulator.Printer1Open = True
    End Sub

    Public Overrides Sub Close()
        m_objSimulator.Printer1Open = False
    End Sub

    Protected Overrides Sub Print(lstReceiptEntities As List(Of ReceiptEntity), lavVoucher As LoyaltyAppVoucher, wwWindow As IWin32Window)
        Dim lstJob As New List(Of ReceiptEntity)(lstReceiptEntities)

        ' The voucher is rendered to WidthPixels, so it is skipped when no pixel width is
        ' known.
        If lavVoucher IsNot Nothing AndAlso WidthPixels > 0 Then
            lstJob.Add(New ReceiptEntityText(vbNewLine & vbNewLine))
            lstJob.Add(New ReceiptEntityBitmap(lavVoucher.RenderReceptBitmap(WidthPixels), HorizontalAlignment.Center))
        End If
        ' This guard also skips a negative setting, which RepeatString would reject.
        If Settings.ExtraLinesBeforeReceiptCut > 0 Then lstJob.Add(New ReceiptEntityText(RepeatString(vbNewLine, Settings.ExtraLinesBeforeReceiptCut)))

        ' The whole job is handed to the form in a single call, which renders it at once.
        m_objSimulator.Print1(lstJob)
    End Sub

    ''' <summary>
    ''' The caller keeps ownership of bBitmap.
    ''' </summary>
    Public Overrides Sub PrintBitmap(bBitmap As Bitmap, wwWindow As IWin32Window)
        m_objSimulator.Print1(New List(Of ReceiptEntity) From {New ReceiptEntityBitmap(bBitmap, HorizontalAlignment.Center)})
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only marks Printer1 closed; the simulator form itself stays alive. Repeated calls do
        ' nothing.
        If Not Me.m_blnDisposed Then
            If disposing Then
                m_objSimulator.Printer1Open = False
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
