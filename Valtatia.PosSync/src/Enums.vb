''' <summary>
''' Byte-sized codes for sync packets: SyncPacketType names five categories (PosRequest 0 through
''' ServerBroadcast 4, since unnumbered members take the previous value plus one), and each
''' remaining enum lists the subtypes of the category with the matching name.
''' </summary>
Friend Enum SyncPacketType As Byte
    PosRequest
    ServerResponse

    ServerRequest
    PosResponse

    ServerBroadcast
End Enum

Friend Enum SyncPacketPosRequestType As Byte
    Ping = 0

    RequestSaleOwnership
    NotifySaleCreated
    NotifySaleCompleted
    NotifySaleUnloaded
    NotifySaleInTender

    NotifyClientOnline
    NotifyClientOffline

    RequestOperatorLogOn
    NotifyOperatorLoggedOff
    NotifyOperatorUpdated

    RequestOperatorStatuses

    ''' <summary>
    ''' Being last, this is 12; inserting a member above it would renumber it.
    ''' </summary>
    NotifySaleDeleted
End Enum

''' <summary>
''' Some requests have both Okay and Failed codes, so numbers don't line up with requests:
''' NotifySaleCreatedOkay is 3, while NotifySaleCreated is 2.
''' </summary>
Friend Enum SyncPacketServerResponseType As Byte
    Pong = 0

    SaleOwnershipOkay
    SaleOwnershipFailed

    NotifySaleCreatedOkay
    NotifySaleCompletedOkay
    NotifySaleUnloadedOkay
    NotifySaleInTenderOkay
    NotifySaleInTenderFailed

    NotifyClientOnlineOkay
    NotifyClientOnlineFailed
    NotifyClientOfflineOkay

    OperatorLogOnOkay
    OperatorLogOnFailed

    NotifyOperatorLogOffOkay
    NotifyOperatorUpdatedOkay

    OperatorStatuses

    NotifySaleDeletedOkay
End Enum


Friend Enum SyncPacketServerRequestType As Byte
    Ping = 0

    RequestUnloadSale
    RequestLogOutOperator
End Enum


Friend Enum SyncPacketPosResponseType As Byte
    Pong = 0

    UnloadSaleOkay
    UnloadSaleFail

    LogOutOperatorOkay
    LogOutOperatorFail
End Enum

Friend Enum SyncPacketServerBroadcastType As Byte
    ''' <summary>
    ''' Zero is the only code defined here.
    ''' </summary>
    OperatorStatusUpdated = 0

End Enum
