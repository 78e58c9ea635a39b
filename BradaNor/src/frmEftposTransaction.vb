''' <summary>
''' The form used to take an EFTPOS sale or refund: the operator checks the amount and cash out,
''' starts the transaction on the terminal and may cancel it.
''' </summary>
Friend Class frmEftposTransaction

  'Form events
  Public Event TransactionStart(ByVal decAmount As Decimal, ByVal decCashOut As Decimal, ByVal blnIsMoto As Boolean)
  Public Event TransactionCancel()

  'Form variables
  Private m_strPrompt As String
  Private m_blnAllowAmount As Boolean
  Private m_decMaxAmount As Decimal
  Private m_blnAllowCashOut As Boolean
  Private m_decMaxCashOut As Decimal
  Private m_blnIsMoto As Boolean
  Private m_blnStateInTransaction As Boolean
  Private m_blnStateCancelEnabled As Boolean
  Private m_strStatusText As String = ""
  Private m_intStatusType As StatusType
  ''' <summary>
  ''' Cancelled until an operation completes, so a dialog closed before the start reads as cancelled.
  ''' </summary>
  Private m_trResult As TransactionResult

  Public Sub New(ByVal strPrompt As String, ByVal blnAllowAmount As Boolean, ByVal decAmount As Decimal, ByVal decMaxAmount As Decimal, ByVal blnAllowCashOut As Boolean, ByVal decMaxCashOut As Decimal, ByVal decCashOut As Decimal, ByVal blnIsMoto As Boolean)
    InitializeComponent()
    m_strPrompt = strPrompt
    m_blnAllowAmount = blnAllowAmount
    m_decMaxAmount = decMaxAmount
    m_blnAllowCashOut = blnAllowCashOut
    m_decMaxCashOut = decMaxCashOut
    m_blnIsMoto = blnIsMoto
    m_trResult = New TransactionResult(TransactionStatus.Cancelled, decAmount, decCashOut)
    Me.txtAmount.Text = decAmount.ToString("0.00")
    Me.txtCashOut.Text = decCashOut.ToString("0.00")
  End Sub

  Public Property StateInTransaction As Boolean
    Get
      Return m_blnStateInTransaction
    End Get
    Set(ByVal blnInTransaction As Boolean)
      m_blnStateInTransaction = blnInTransaction
      UpdateFormState()
    End Set
  End Property

  Public Property StateCancelEnabled As Boolean
    Get
      Return m_blnStateCancelEnabled
    End Get
    Set(ByVal blnStateCancelEnabled As Boolean)
      m_blnStateCancelEnabled = blnStateCancelEnabled
      UpdateFormState()
    End Set
  End Property

  Public Property StatusText As String
    Get
      Return m_strStatusText
    End Get
    Set(ByVal strStatusText As String)
      m_strStatusText = strStatusText
      UpdateFormState()
    End Set
  End Property

  Public Property StatusType As StatusType
    Get
      Return m_intStatusType
    End Get
    Set(intStatusType As StatusType)
      m_intStatusType = intStatusType
      UpdateFormState()
    End Set
  End Property

  Public ReadOnly Property Result As TransactionResult
    Get
      Return m_trResult
    End Get
  End Property

  Private Sub frmEftposTransaction_Load(sender As Object, e As EventArgs) Handles Me.Load
    Me.lblPrompt.Text = m_strPrompt
    UpdateFormState()
  End Sub

  ''' <summary>
  ''' Setters may run off the UI thread; the update then runs on it through Invoke.
  ''' </summary>
  Private Sub UpdateFormState()
    If lblStatus.InvokeRequired Then
      lblStatus.Invoke(Sub() UpdateFormState())
      Return
    End If

    Me.butStart.Enabled = Not m_blnStateInTransaction
    Me.butCancel.Enabled = (Not m_blnStateInTransaction) Or m_blnStateCancelEnabled
    Me.txtAmount.Enabled = m_blnAllowAmount And Not m_blnStateInTransaction
    Me.txtCashOut.Enabled = m_blnAllowCashOut And Not m_blnStateInTransaction

    Me.lblStatus.Text = m_strStatusText
    Select Case Me.m_intStatusType
      Case StatusType.Normal
        Me.lblStatus.ForeColor = Color.Black
      Case StatusType.Success
        Me.lblStatus.ForeColor = Color.DarkGreen
      Case StatusType.Fail
        Me.lblStatus.ForeColor = Color.Red
    End Select

    Me.Refresh()
    Me.lblStatus.Refresh()
  End Sub

  ''' <summary>
  ''' Stores the result of the transaction; the form stays open.
  ''' </summary>
  Public Sub CompleteOperation(ByVal trResult As TransactionResult)
    m_trResult = trResult
  End Sub

  ''' <summary>
  ''' Starts only with an amount above zero and up to the maximum, and a cash out from zero up to
  ''' its maximum.
  ''' </summary>
  Private Sub butStart_Click(sender As Object, e As EventArgs) Handles butStart.Click
    Dim decAmount, decCashOut As Decimal
    If Not Decimal.TryParse(Me.txtAmount.Text, decAmount) OrElse decAmount <= 0 OrElse decAmount > m_decMaxAmount Then
      Me.StatusType = StatusType.Fail
      Me.StatusText = "Amount must be from " & 0.01D.ToString("C") & " to " & m_decMaxAmount.ToString("C")
      Return
    End If
    If Not Decimal.TryParse(Me.txtCashOut.Text, decCashOut) OrElse decCashOut < 0 OrElse (m_blnAllowCashOut AndAlso decCashOut > m_decMaxCashOut) Then
      Me.StatusType = StatusType.Fail
      Me.StatusText = "Cash out must be from " & 0D.ToString("C") & " to " & m_decMaxCashOut.ToString("C")
      Return
    End If
    RaiseEvent TransactionStart(decAmount, decCashOut, m_blnIsMoto)
  End Sub

  Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
    RaiseEvent TransactionCancel()
  End Sub

End Class
