''' <summary>
''' Holds the final result of a transaction
''' </summary>
Public Class TransactionResult
#Region "Class data / variables"
  ''' <summary>
  ''' Read-only after construction, and only code in this library can create one.
  ''' </summary>
  Private _Result As TransactionStatus
  Private _ErrorText As String
  Private _Amount As Decimal
  Private _CashOut As Decimal
#End Region

#Region "Class properties"
  ''' <summary>
  ''' The result of the transaction
  ''' </summary>
  Public ReadOnly Property Result As TransactionStatus
    Get
      Return _Result
    End Get
  End Property
  ''' <summary>
  ''' Any error text
  ''' </summary>
  Public ReadOnly Property ErrorText As String
    Get
      Return _ErrorText
    End Get
  End Property
  ''' <summary>
  ''' The amount transferred in the transaction
  ''' </summary>
  Public ReadOnly Property Amount As Decimal
    Get
      Return _Amount
    End Get
  End Property
  ''' <summary>
  '''The amount of cash taken out in the transaction
  ''' </summary>
  Public ReadOnly Property CashOut As Decimal
    Get
      Return _CashOut
    End Get
  End Property
#End Region

#Region "Class constructors"
  Friend Sub New(ByVal intStatus As TransactionStatus, ByVal decAmount As Decimal, ByVal decCashOut As Decimal)
    _Result = intStatus
    ' ErrorText becomes an empty string rather than Nothing when no error text is given.
    _ErrorText = ""
    _Amount = decAmount
    _CashOut = decCashOut
  End Sub
  ''' <summary>
  ''' ErrorText is stored as passed, so it may be Nothing here.
  ''' </summary>
  Friend Sub New(ByVal intStatus As TransactionStatus, ByVal strErrorText As String, ByVal decAmount As Decimal, ByVal decCashOut As Decimal)
    _Result = intStatus
    _ErrorText = strErrorText
    _Amount = decAmount
    _CashOut = decCashOut
  End Sub
#End Region
End Class

''' <summary>
''' Represents data for the ReceiptReady event
''' </summary>
Public Class PrintReceiptEventArgs
  Inherits EventArgs
#Region "Class data / variables"
  Private _Type As ReceiptType
  Private _Receipt As String
#End Region

#Region "Class properties"
  ''' <summary>
  ''' The type of receipt / copy to be printed
  ''' </summary>
  Public ReadOnly Property Type As ReceiptType
    Get
      Return _Type
    End Get
  End Property
  ''' <summary>
  ''' The receipt contents
  ''' </summary>
  Public ReadOnly Property Receipt As String
    Get
      Return _Receipt
    End Get
  End Property
#End Region

#Region "Class constructors"
  ''' <summary>
  ''' Creates a new instance of the PrintReceiptEventArgs class
  ''' </summary>
  ''' <param name="rtType">The receipt / copy type</param>
  ''' <param name="strReceipt">The receipt contents</param>
  Friend Sub New(ByVal rtType As ReceiptType, ByVal strReceipt As String)
    _Type = rtType
    _Receipt = strReceipt
  End Sub
#End Region
End Class

''' <summary>
''' Represents data for the TransactionStart event
''' </summary>
Public Class TransactionBeginEventArgs
  Inherits EventArgs
#Region "Class data / variables"
  ''' <summary>
  ''' Amount and CashOut are stored as passed, with no range or sign check.
  ''' </summary>
  Private _Type As TransactionType
  Private _Amount As Decimal
  Private _CashOut As Decimal
#End Region

#Region "Class properties"
  ''' <summary>
  ''' Identifies the type of transaction that has started
  ''' </summary>
  Public ReadOnly Property Type As TransactionType
    Get
      Return _Type
    End Get
  End Property
  ''' <summary>
  ''' The amount to be transferred in the transaction
  ''' </summary>
  Public ReadOnly Property Amount As Decimal
    Get
      Return _Amount
    End Get
  End Property
  ''' <summary>
  '''The amount of cash to be taken out in the transaction
  ''' </summary>
  Public ReadOnly Property CashOut As Decimal
    Get
      Return _CashOut
    End Get
  End Property
#End Region

#Region "Class constructors"
  Friend Sub New(ByVal intType As TransactionType, ByVal decAmount As Decimal, ByVal decCashOut As Decimal)
    _Type = intType
    _Amount = decAmount
    _CashOut = decCashOut
  End Sub
#End Region
End Class

''' <summary>
''' Represents data for the TransactionDisplay event
''' </summary>
Public Class TransactionDisplayEventArgs
  Inherits EventArgs
#Region "Class data / variables"
  Private _Message As String()
#End Region

#Region "Class properties"
  ''' <summary>
  ''' Returns the same array that was passed to the constructor, not a copy, so a change made by one
  ''' handler is seen by the other handlers and by the sender.
  ''' </summary>
  Public ReadOnly Property Message As String()
    Get
      Return _Message
    End Get
  End Property
#End Region

#Region "Class constructors"
  Friend Sub New(ByVal astrMessage As String())
    _Message = astrMessage
  End Sub
#End Region
End Class

''' <summary>
''' Represents data for the TransactionComplete event
''' </summary>
Public Class TransactionCompleteEventArgs
  Inherits EventArgs
#Region "Class data / variables"
  Private _Type As TransactionType
  Private _Amount As Decimal
  Private _CashOut As Decimal
  ''' <summary>
  ''' Success and Result are set independently; nothing in this class keeps them consistent with
  ''' each other.
  ''' </summary>
  Private _Success As Boolean
  Private _Result As TransactionStatus
  Private _Reference As String
  Private _AuthNo As String
  ''' <summary>
  ''' Holds a Decimal amount rather than a yes/no value.
  ''' </summary>
  Private _Surcharge As Decimal
#End Region

#Region "Class properties"
  ''' <summary>
  ''' Identifies the type of transaction that has completed
  ''' </summary>
  Public ReadOnly Property Type As TransactionType
    Get
      Return _Type
    End Get
  End Property
  ''' <summary>
  ''' The amount that was to be transferred in the transaction
  ''' </summary>
  Public ReadOnly Property Amount As Decimal
    Get
      Return _Amount
    End Get
  End Property
  ''' <summary>
  ''' The amount of cash that was to be taken out in the transaction
  ''' </summary>
  Public ReadOnly Property CashOut As Decimal
    Get
      Return _CashOut
    End Get
  End Property
  ''' <summary>
  ''' Identifies the success of the operation
  ''' </summary>
  Public ReadOnly Property Success As Boolean
    Get
      Return _Success
    End Get
  End Property
  ''' <summary>
  ''' Identifies the result of the transaction
  ''' </summary>
  Public ReadOnly Property Result As TransactionStatus
    Get
      Return _Result
    End Get
  End Property
  ''' <summary>
  ''' Identifies the transaction reference
  ''' </summary>
  Public ReadOnly Property Reference As String
    Get
      Return _Reference
    End Get
  End Property
  ''' <summary>
  ''' Identifies the authorisation number for the transaction
  ''' </summary>
  Public ReadOnly Property AuthNo As String
    Get
      Return _AuthNo
    End Get
  End Property
  ''' <summary>
  ''' Surcharge was applied
  ''' </summary>
  Public ReadOnly Property Surcharge As Decimal
    Get
      Return _Surcharge
    End Get
  End Property
#End Region

#Region "Class constructors"
  ''' <summary>
  ''' Several Decimal and String parameters sit side by side, so swapping Amount and CashOut, or
  ''' Reference and AuthNo, still compiles. Keep the argument order when calling.
  ''' </summary>
  Friend Sub New(ByVal intType As TransactionType, ByVal decAmount As Decimal, ByVal decCashOut As Decimal, ByVal blnSuccess As Boolean, ByVal tsResult As TransactionStatus, ByVal strTransactionReference As String, ByVal strAuthNo As String, ByVal decSurcharge As Decimal)
    _Type = intType
    _Amount = decAmount
    _CashOut = decCashOut
    _Success = blnSuccess
    _Result = tsResult
    _Reference = strTransactionReference
    _AuthNo = strAuthNo
    _Surcharge = decSurcharge
  End Sub
#End Region
End Class

''' <summary>
''' Represents data for the TransactionError event
''' </summary>
Public Class TransactionErrorEventArgs
  Inherits EventArgs
#Region "Class data / variables"
  Private _Type As TransactionType
  Private _Amount As Decimal
  Private _CashOut As Decimal
  ''' <summary>
  ''' Unlike the first TransactionResult constructor, no empty-string default is applied here, so
  ''' ErrorText may be Nothing.
  ''' </summary>
  Private _ErrorText As String
#End Region

#Region "Class properties"
  ''' <summary>
  ''' Identifies the type of transaction being attempted
  ''' </summary>
  Public ReadOnly Property Type As TransactionType
    Get
      Return _Type
    End Get
  End Property
  ''' <summary>
  ''' The amount to be transferred in the transaction
  ''' </summary>
  Public ReadOnly Property Amount As Decimal
    Get
      Return _Amount
    End Get
  End Property
  ''' <summary>
  '''The amount of cash to be taken out in the transaction
  ''' </summary>
  Public ReadOnly Property CashOut As Decimal
    Get
      Return _CashOut
    End Get
  End Property
  ''' <summary>
  ''' Error state text
  ''' </summary>
  Public ReadOnly Property ErrorText As String
    Get
      Return _ErrorText
    End Get
  End Property
#End Region

#Region "Class constructors"
  Friend Sub New(ByVal intType As TransactionType, ByVal decAmount As Decimal, ByVal decCashOut As Decimal, ByVal strErrorText As String)
    _Type = intType
    _Amount = decAmount
    _CashOut = decCashOut
    _ErrorText = strErrorText
  End Sub
#End Region
End Class
