''' <summary>
''' Base of the server's event arguments: the terminal that sent the packet.
''' </summary>
Public MustInherit Class PosDeviceEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' The constructor is Protected, so only subclasses can build this, and Device cannot change
    ''' once it is set.
    ''' </summary>
    Protected Sub New(ByVal pdDevice As PosDevice)
        Me.Device = pdDevice
    End Sub

    Public ReadOnly Property Device As PosDevice
End Class

''' <summary>
''' A request that a handler may refuse by setting RequestDenied; the server answers the terminal
''' with the matching Failed response.
''' </summary>
Public MustInherit Class PosDeviceRequestEventArgs
    Inherits PosDeviceEventArgs

    Protected Sub New(ByVal pdDevice As PosDevice)
        MyBase.New(pdDevice)
    End Sub

    ''' <summary>
    ''' Defaults to False, so a request is granted unless a handler sets it; with several handlers,
    ''' the last value written stands.
    ''' </summary>
    Public Property RequestDenied As Boolean
End Class

''' <summary>
''' A sale named by the terminal that sent the packet.
''' </summary>
Public MustInherit Class PosDeviceSaleEventArgs
    Inherits PosDeviceRequestEventArgs

    ''' <summary>
    ''' SaleID is a plain Long here, so every sale event names a sale, unlike the nullable SaleID on
    ''' the operator events.
    ''' </summary>
    Protected Sub New(ByVal pdDevice As PosDevice, ByVal lngSaleID As Long)
        MyBase.New(pdDevice)
        Me.SaleID = lngSaleID
    End Sub

    Public ReadOnly Property SaleID As Long
End Class

''' <summary>
''' This is the only client notice built on the request base, so a handler can refuse a terminal
''' that comes online.
''' </summary>
Public Class PosNotifyClientOnlineEventArgs
    Inherits PosDeviceRequestEventArgs

    Public Sub New(ByVal pdDevice As PosDevice)
        MyBase.New(pdDevice)
    End Sub
End Class

''' <summary>
''' Built on PosDeviceEventArgs, so it has no RequestDenied and cannot be refused; the same holds
''' for PosDeviceLostEventArgs.
''' </summary>
Public Class PosNotifyClientOfflineEventArgs
    Inherits PosDeviceEventArgs

    Public Sub New(ByVal pdDevice As PosDevice)
        MyBase.New(pdDevice)
    End Sub
End Class

Public Class PosDeviceLostEventArgs
    Inherits PosDeviceEventArgs

    Public Sub New(ByVal pdDevice As PosDevice)
        MyBase.New(pdDevice)
    End Sub
End Class

''' <summary>
''' Every sale event inherits RequestDenied through PosDeviceSaleEventArgs, so notices of created,
''' completed, unloaded, deleted or in-tender sales can be refused, as well as ownership requests.
''' </summary>
Public Class PosRequestSaleOwnershipEventArgs
    Inherits PosDeviceSaleEventArgs

    Public Sub New(ByVal pdDevice As PosDevice, ByVal lngSaleID As Long)
        MyBase.New(pdDevice, lngSaleID)
    End Sub
End Class

Public Class PosNotifySaleCreatedEventArgs
    Inherits PosDeviceSaleEventArgs

    Public Sub New(ByVal pdDevice As PosDevice, ByVal lngSaleID As Long)
        MyBase.New(pdDevice, lngSaleID)
    End Sub
End Class

Public Class PosNotifySaleCompletedEventArgs
    Inherits PosDeviceSaleEventArgs

    Public Sub New(ByVal pdDevice As PosDevice, ByVal lngSaleID As Long)
        MyBase.New(pdDevice, lngSaleID)
    End Sub
End Class

Public Class PosNotifySaleUnloadedEventArgs
    Inherits PosDeviceSaleEventArgs

    Public Sub New(ByVal pdDevice As PosDevice, ByVal lngSaleID As Long)
        MyBase.New(pdDevice, lngSaleID)
    End Sub
End Class

Public Class PosNotifySaleDeletedEventArgs
    Inherits PosDeviceSaleEventArgs

    Public Sub New(ByVal pdDevice As PosDevice, ByVal lngSaleID As Long)
        MyBase.New(pdDevice, lngSaleID)
    End Sub
End Class

Public Class PosNotifySaleInTenderEventArgs
    Inherits PosDeviceSaleEventArgs

    ''' <summary>
    ''' InTender is a plain Boolean, so every such event gives the sale's tender state as True or
    ''' False.
    ''' </summary>
    Public Sub New(ByVal pdDevice As PosDevice, ByVal lngSaleID As Long, ByVal blnInTender As Boolean)
        MyBase.New(pdDevice, lngSaleID)
        Me.InTender = blnInTender
    End Sub

    Public ReadOnly Property InTender As Boolean
End Class

Public Class PosRequestOperatorLogOnEventArgs
    Inherits PosDeviceRequestEventArgs

    ''' <summary>
    ''' OperatorCode is fixed at construction; SaleID starts as Nothing, so a granted log-on brings
    ''' no sale unless a handler sets one.
    ''' </summary>
    Public Sub New(ByVal pdDevice As PosDevice, ByVal intOperatorCode As Integer)
        MyBase.New(pdDevice)
        Me.OperatorCode = intOperatorCode
    End Sub

    Public ReadOnly Property OperatorCode As Integer

    ''' <summary>
    ''' The sale the operator takes with them to this terminal; Nothing for none.
    ''' </summary>
    Public Property SaleID As Long?
End Class

''' <summary>
''' There is no RequestDenied here, so a log-off is only reported and cannot be refused.
''' </summary>
Public Class PosNotifyOperatorLoggedOffEventArgs
    Inherits PosDeviceEventArgs

    Public Sub New(ByVal pdDevice As PosDevice, ByVal intOperatorCode As Integer)
        MyBase.New(pdDevice)
        Me.OperatorCode = intOperatorCode
    End Sub

    Public ReadOnly Property OperatorCode As Integer
End Class

Public Class PosNotifyOperatorUpdatedEventArgs
    Inherits PosDeviceEventArgs

    ''' <summary>
    ''' These are the same fields as OperatorStatus, with Nothing for an absent field; this event
    ''' cannot be refused.
    ''' </summary>
    Public Sub New(ByVal pdDevice As PosDevice, _
                   ByVal intOperatorCode As Integer, _
                   ByVal strTerminal As String, _
                   ByVal lngSaleID As Long?, _
                   ByVal decTotal As Decimal?, _
                   ByVal blnInTender As Boolean?)
        MyBase.New(pdDevice)
        Me.OperatorCode = intOperatorCode
        Me.Terminal = strTerminal
        Me.SaleID = lngSaleID
        Me.Total = decTotal
        Me.InTender = blnInTender
    End Sub

    Public ReadOnly Property OperatorCode As Integer
    Public ReadOnly Property Terminal As String
    Public ReadOnly Property SaleID As Long?
    Public ReadOnly Property Total As Decimal?
    Public ReadOnly Property InTender As Boolean?
End Class

''' <summary>
''' This event cannot be refused; the handler answers by filling OperatorStatuses instead of by
''' denial.
''' </summary>
Public Class PosRequestOperatorStatusesEventArgs
    Inherits PosDeviceEventArgs

    ''' <summary>
    ''' Each instance gets its own list from the property initializer, so two events never share
    ''' statuses.
    ''' </summary>
    Public Sub New(ByVal pdDevice As PosDevice)
        MyBase.New(pdDevice)
    End Sub

    ''' <summary>
    ''' Filled by the handler; sent back as it stands, so it starts empty.
    ''' </summary>
    Public Property OperatorStatuses As New List(Of OperatorStatus)
End Class
