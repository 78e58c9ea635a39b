' A base Windows form for sale screens that exposes designer-visible behaviour flags and relays
' barcode scans to listeners. The constructor creates a ScanReceiver. Its OnScanEvent is handled
' here and passed through OnScannerData to the public ScannerData event. UsesScanner stores
' nothing itself and reads and writes the receiver's Enabled flag. Destructor disposes the
' receiver and clears the reference.
Imports System.ComponentModel
Imports Valtatia.Barcoding
Imports GalneVan.modResources
Imports Valtatia.POS.ReceiptRendering

Public Class SaleFormBase
    Inherits System.Windows.Forms.Form
    Private m_blnDisposed As Boolean


#Region "Constructor/Destructor"
    Public Sub New()
        MyBase.New()
        ' The receiver is created before any property can be set, so UsesScanner has a target;
        ' assigning a WithEvents field also attaches the OnScanEvent handler.
        m_srScan = New ScanReceiver()
    End Sub

    Private Sub Destructor()
        m_srScan.Dispose()
        ' With the reference cleared, UsesScanner returns False and ignores writes instead of
        ' touching the disposed receiver.
        m_srScan = Nothing
    End Sub
#End Region


#Region "Designer Properties"
    Private m_blnPropCanScreenLock As Boolean = True
    <DefaultValue(True)>
    <Description("Specifies if this screen will allow the application to lock.")>
    <Category("Behaviour")>
    Public Property CanScreenLock() As Boolean
        Get
            Return m_blnPropCanScreenLock
        End Get
        Set(ByVal Value As Boolean)
            m_blnPropCanScreenLock = Value
        End Set
    End Property


    Private m_blnPropShowOperatorMenu As Boolean = True
    <DefaultValue(True)>
    <Description("Specifies if the Operator menu is shown.")>
    <Category("Behaviour")>
    Public Property ShowOperatorMenu() As Boolean
        Get
            Return m_blnPropShowOperatorMenu
        End Get
        Set(ByVal Value As Boolean)
            m_blnPropShowOperatorMenu = Value
        End Set
    End Property


    Private m_blnPropShowShiftMenu As Boolean = True
    <DefaultValue(True)>
    <Description("Specifies if the Shift menu is shown.")>
    <Category("Behaviour")>
    Public Property ShowShiftMenu() As Boolean
        Get
            Return m_blnPropShowShiftMenu
        End Get
        Set(ByVal Value As Boolean)
            m_blnPropShowShiftMenu = Value
        End Set
    End Property


    ''' <summary>
    ''' No backing field: the value lives in m_srScan.Enabled.
    ''' </summary>
    <DefaultValue(False)>
    <Description("Specifies if the form should receive scanner events.")>
    <Category("Behaviour")>
    Public Property UsesScanner() As Boolean
        Get
            If m_srScan IsNot Nothing Then Return m_srScan.Enabled
            Return False
        End Get
        Set(ByVal bNewValue As Boolean)
            If m_srScan IsNot Nothing Then m_srScan.Enabled = bNewValue
        End Set
    End Property


    Private m_blnPropUsesScale As Boolean = False
    <DefaultValue(False)>
    <Description("Specifies if the form should receive scale events.")>
    <Category("Behaviour")>
    Public Property UsesScale() As Boolean
        Get
            Return m_blnPropUsesScale
        End Get
        Set(ByVal Value As Boolean)
            m_blnPropUsesScale = Value
        End Set
    End Property

#End Region

#Region "Barcode Scanner"
    Private WithEvents m_srScan As ScanReceiver

    ''' <summary>
    ''' Scanner arguments are forwarded unchanged, so listeners see exactly what the receiver
    ''' reported.
    ''' </summary>
    Private Sub m_srScan_OnScanEvent(ByVal sender As Object, ByVal e As modPosEventArgs.ScannerEventArgs) Handles m_srScan.OnScanEvent
        OnScannerData(e)
    End Sub

#End Region

#Region "Events"
    Public Event ScannerData(ByVal sender As Object, ByVal e As modPosEventArgs.ScannerEventArgs)

    Protected Sub OnScannerData(ByVal e As modPosEventArgs.ScannerEventArgs)
        Try
            ' Exceptions from ScannerData handlers are swallowed here and never reach the
            ' receiver, but a throwing handler stops later handlers from running for that scan.
            RaiseEvent ScannerData(Me, e)
        Catch
        End Try
    End Sub


#End Region

End Class
