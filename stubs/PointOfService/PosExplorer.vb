' Stand-in for Microsoft.PointOfService (POS for .NET), the SDK through which the till reaches
' OPOS service objects. It can't be had here, and this machine has no such devices: PosExplorer
' finds none, so every OPOS device setting leaves the device unset. Only the members that the
' program calls stand here; the devices' methods fail as a missing device would.
Namespace Microsoft.PointOfService

    ''' <summary>Device categories, by the names that GetDevices takes.</summary>
    Public NotInheritable Class DeviceType
        Public Const Scanner As String = "Scanner"
        Public Const Scale As String = "Scale"
        Public Const PosPrinter As String = "PosPrinter"
        Public Const CashDrawer As String = "CashDrawer"
        Public Const LineDisplay As String = "LineDisplay"
    End Class

    Public Class DeviceInfo
        Public ReadOnly Property Type As String
        Public ReadOnly Property ServiceObjectName As String
        Public ReadOnly Property LogicalNames As String()
        Public ReadOnly Property Description As String

        Public Sub New(strType As String, strServiceObjectName As String, astrLogicalNames As String(), strDescription As String)
            Type = strType
            ServiceObjectName = strServiceObjectName
            LogicalNames = If(astrLogicalNames, New String() {})
            Description = strDescription
        End Sub
    End Class

    Public Class DeviceCollection
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of DeviceInfo)

        Public Sub New(lstDevices As IList(Of DeviceInfo))
            MyBase.New(lstDevices)
        End Sub
    End Class

    ''' <summary>Finds the service objects installed on this machine: here there are none.</summary>
    Public Class PosExplorer
        Private m_lstDevices As New List(Of DeviceInfo)

        Public Sub Refresh()
            m_lstDevices = New List(Of DeviceInfo)
        End Sub

        Public Function GetDevices() As DeviceCollection
            Return New DeviceCollection(m_lstDevices)
        End Function

        Public Function GetDevices(strType As String) As DeviceCollection
            Return New DeviceCollection(m_lstDevices.FindAll(Function(d) d.Type = strType))
        End Function

        Public Function CreateInstance(diDevice As DeviceInfo) As PosDevice
            ' Throws NoService for every device, unlike POS for .NET, where CreateInstance loads
            ' the service object and returns it.
            Throw New PosControlException($"No service object for {diDevice?.ServiceObjectName}.", ErrorCode.NoService)
        End Function
    End Class

    Public Enum ErrorCode
        Success = 0
        Closed = 101
        Claimed = 102
        NotClaimed = 103
        NoService = 104
        Disabled = 105
        Illegal = 106
        NoHardware = 107
        Offline = 108
        Failure = 111
        Timeout = 112
    End Enum

    Public Class PosException
        Inherits Exception

        Public ReadOnly Property ErrorCode As ErrorCode

        Public Sub New(strMessage As String, ecCode As ErrorCode)
            MyBase.New(strMessage)
            ErrorCode = ecCode
        End Sub
    End Class

    Public Class PosControlException
        Inherits PosException

        Public Sub New(strMessage As String, ecCode As ErrorCode)
            MyBase.New(strMessage, ecCode)
        End Sub
    End Class

    ''' <summary>The common life cycle of a device: open, claim, enable.</summary>
    Public MustInherit Class PosDevice
        Private m_blnOpen As Boolean
        Private m_blnClaimed As Boolean
        Private m_blnEnabled As Boolean

        Public ReadOnly Property Claimed As Boolean
            Get
                Return m_blnClaimed
            End Get
        End Property

        Public Property DeviceEnabled As Boolean
            Get
                Return m_blnEnabled
            End Get
            Set(value As Boolean)
                If Not m_blnClaimed Then Throw New PosControlException("The device is not claimed.", ErrorCode.NotClaimed)
                m_blnEnabled = value
            End Set
        End Property

        Public Overridable Sub Open()
            m_blnOpen = True
        End Sub

        Public Overridable Sub Close()
            m_blnEnabled = False
            m_blnClaimed = False
            m_blnOpen = False
        End Sub

        ''' <summary>
        ''' The timeout is ignored, and the claim succeeds at once on any open device, whereas POS
        ''' for .NET waits up to that many milliseconds for another holder to release it.
        ''' </summary>
        Public Overridable Sub Claim(intTimeout As Integer)
            If Not m_blnOpen Then Throw New PosControlException("The device is not open.", ErrorCode.Closed)
            m_blnClaimed = True
        End Sub

        Public Overridable Sub Release()
            m_blnEnabled = False
            m_blnClaimed = False
        End Sub

        Protected Sub CheckEnabled()
            If Not m_blnEnabled Then Throw New PosControlException("The device is not enabled.", ErrorCode.Disabled)
            ' An enabled device still throws ErrorCode.Offline here, so every print, cut, drawer,
            ' display and weight call ends in an exception, where a real device would carry the
            ' call out.
            Throw New PosControlException("The device is offline.", ErrorCode.Offline)
        End Sub
    End Class

    Public Class DataEventArgs
        Inherits EventArgs

        Public ReadOnly Property Status As Integer

        Public Sub New(intStatus As Integer)
            Status = intStatus
        End Sub
    End Class

    Public Delegate Sub DataEventHandler(sender As Object, e As DataEventArgs)

    Public Enum BarCodeSymbology
        Unknown = 0
        Upca = 101
        Upcb = 102
        Upce = 103
        EanJan8 = 104
        EanJan13 = 105
        Code39 = 108
        Code128 = 110
        Ean128 = 120
        Gs1DataBarExpanded = 134
        Gs1DataBarExpandedStacked = 135
        Other = 501
    End Enum

    Public MustInherit Class Scanner
        Inherits PosDevice

        Public Event DataEvent As DataEventHandler

        Public Property DataEventEnabled As Boolean
        Public Property AutoDisable As Boolean
        Public Property DecodeData As Boolean
        ''' <summary>
        ''' ScanData, ScanDataLabel and ScanDataType keep these fixed empty values, where POS for
        ''' .NET fills them from each scan.
        ''' </summary>
        Public ReadOnly Property ScanData As Byte() = New Byte() {}
        Public ReadOnly Property ScanDataLabel As Byte() = New Byte() {}
        Public ReadOnly Property ScanDataType As BarCodeSymbology = BarCodeSymbology.Unknown

        Protected Sub OnDataEvent(e As DataEventArgs)
            RaiseEvent DataEvent(Me, e)
        End Sub
    End Class

    Public Enum WeightUnit
        Gram = 1
        Kilogram = 2
        Ounce = 3
        Pound = 4
    End Enum

    Public MustInherit Class Scale
        Inherits PosDevice

        Public Property AutoDisable As Boolean
        Public ReadOnly Property WeightUnit As WeightUnit = WeightUnit.Kilogram

        Public Function ReadWeight(intTimeout As Integer) As Decimal
            CheckEnabled()
            Return 0D
        End Function
    End Class

    Public Enum PrinterStation
        None = 0
        Journal = 1
        Receipt = 2
        Slip = 4
    End Enum

    Public Enum PrinterTransactionControl
        Transaction = 11
        Normal = 12
    End Enum

    Public Enum BarCodeTextPosition
        None = -11
        Above = -12
        Below = -13
    End Enum

    Public MustInherit Class PosPrinter
        Inherits PosDevice

        Public Property AsyncMode As Boolean
        Public Property RecLineChars As Integer
        ''' <summary>
        ''' The list and the capability flags keep their defaults, empty and False, rather than the
        ''' values a real printer reports.
        ''' </summary>
        Public ReadOnly Property RecLineCharsList As Integer() = New Integer() {}
        Public ReadOnly Property RecLineWidth As Integer
        Public ReadOnly Property RecLinesToPaperCut As Integer
        Public ReadOnly Property CapTransaction As Boolean
        Public ReadOnly Property CapRecBarCode As Boolean
        Public ReadOnly Property CapRecBitmap As Boolean

        Public Sub PrintNormal(psStation As PrinterStation, strData As String)
            CheckEnabled()
        End Sub

        Public Sub PrintImmediate(psStation As PrinterStation, strData As String)
            CheckEnabled()
        End Sub

        Public Sub PrintBitmap(psStation As PrinterStation, strFileName As String, intWidth As Integer, intAlignment As Integer)
            CheckEnabled()
        End Sub

        Public Sub PrintBarCode(psStation As PrinterStation, strData As String, bcsSymbology As BarCodeSymbology, intHeight As Integer, intWidth As Integer, intAlignment As Integer, btpTextPosition As BarCodeTextPosition)
            CheckEnabled()
        End Sub

        Public Sub CutPaper(intPercentage As Integer)
            CheckEnabled()
        End Sub

        Public Sub TransactionPrint(psStation As PrinterStation, ptcControl As PrinterTransactionControl)
            CheckEnabled()
        End Sub
    End Class

    Public MustInherit Class CashDrawer
        Inherits PosDevice

        ''' <summary>
        ''' Always False here, while POS for .NET reports the drawer's actual state.
        ''' </summary>
        Public ReadOnly Property DrawerOpened As Boolean

        Public Sub OpenDrawer()
            CheckEnabled()
        End Sub
    End Class

    Public MustInherit Class LineDisplay
        Inherits PosDevice

        Public ReadOnly Property Columns As Integer
        Public ReadOnly Property Rows As Integer

        Public Sub ClearText()
            CheckEnabled()
        End Sub

        Public Sub DisplayTextAt(intRow As Integer, intColumn As Integer, strText As String)
            CheckEnabled()
        End Sub
    End Class
End Namespace
