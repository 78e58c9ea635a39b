''' <summary>
''' The form used to trigger an EFTPOS settlement
''' </summary>
Friend Class frmEftposSettle

  'Form events
  Public Event TransactionStart()
  Public Event TransactionCancel()

  'Form variables
  Private m_strPrompt As String
  ''' <summary>
  ''' While this is True, Start is disabled, and Cancel is enabled only if StateCancelEnabled is
  ''' also True.
  ''' </summary>
  Private m_blnStateInTransaction As Boolean
  Private m_blnStateCancelEnabled As Boolean
  Private m_strStatusText As String = ""
  Private m_intStatusType As StatusType
  Private m_trResult As TransactionResult

  ''' <summary>
  ''' Creates a new instance of the settlement form
  ''' </summary>
  ''' <param name="strPrompt">The settlement instruction to be displayed</param>
  Public Sub New(ByVal strPrompt As String)
    InitializeComponent()
    m_strPrompt = strPrompt
  End Sub

  ''' <summary>
  ''' Gets or sets the transaction state of the form (controlling enabled buttons)
  ''' </summary>
  Public Property StateInTransaction As Boolean
    Get
      Return m_blnStateInTransaction
    End Get
    Set(ByVal blnInTransaction As Boolean)
      m_blnStateInTransaction = blnInTransaction
      UpdateFormState()
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets whether cancel is enabled (useful for when the transaction is ongoing but ready to accept a cancel event)
  ''' </summary>
  Public Property StateCancelEnabled As Boolean
    Get
      Return m_blnStateCancelEnabled
    End Get
    Set(ByVal blnStateCancelEnabled As Boolean)
      m_blnStateCancelEnabled = blnStateCancelEnabled
      UpdateFormState()
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the status display text
  ''' </summary>
  Public Property StatusText As String
    Get
      Return m_strStatusText
    End Get
    Set(ByVal strStatusText As String)
      m_strStatusText = strStatusText
      UpdateFormState()
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the display colour
  ''' </summary>
  Public Property StatusType As StatusType
    Get
      Return m_intStatusType
    End Get
    Set(intStatusType As StatusType)
      m_intStatusType = intStatusType
      UpdateFormState()
    End Set
  End Property

  ''' <summary>
  ''' Gets the result of the operation
  ''' </summary>
  Public ReadOnly Property Result As TransactionResult
    Get
      Return m_trResult
    End Get
  End Property

  Private Sub frmEftposSettle_Load(sender As Object, e As EventArgs) Handles Me.Load

    'Initialise form
    Me.lblStatus.Text = m_strPrompt

  End Sub

  ''' <summary>
  ''' Every property setter calls this, possibly from a thread other than the UI thread. Invoke runs
  ''' the update on the UI thread and blocks the caller until it finishes. Each call rewrites the
  ''' label with StatusText, so the prompt from Load stays only until the first property is set
  ''' after Load, even one other than StatusText.
  ''' </summary>
  Private Sub UpdateFormState()

    'Check if invoke required
    If lblStatus.InvokeRequired Then

      'Invoke required - run Sub on UI thread
      lblStatus.Invoke(Sub()

                         'Set button state
                         Me.butStart.Enabled = Not m_blnStateInTransaction
                         ' When idle, Start and Cancel are both enabled. In a transaction with
                         ' cancel allowed, only Cancel is enabled; without it, neither is. The
                         ' branch below must keep the same rules.
                         Me.butCancel.Enabled = (Not m_blnStateInTransaction) Or m_blnStateCancelEnabled

                         'Update display
                         Me.lblStatus.Text = m_strStatusText
                         ' A StatusType not listed here leaves the previous colour in place.
                         Select Case Me.m_intStatusType
                           Case StatusType.Normal
                             Me.lblStatus.ForeColor = Color.Black
                           Case StatusType.Success
                             Me.lblStatus.ForeColor = Color.DarkGreen
                           Case StatusType.Fail
                             Me.lblStatus.ForeColor = Color.Red
                         End Select

                         'Refresh display
                         Me.Refresh()
                         Me.lblStatus.Refresh()

                       End Sub)

    Else

      'Set button state
      Me.butStart.Enabled = Not m_blnStateInTransaction
      Me.butCancel.Enabled = (Not m_blnStateInTransaction) Or m_blnStateCancelEnabled

      'Update display
      Me.lblStatus.Text = m_strStatusText
      Select Case Me.m_intStatusType
        Case StatusType.Normal
          Me.lblStatus.ForeColor = Color.Black
        Case StatusType.Success
          Me.lblStatus.ForeColor = Color.DarkGreen
        Case StatusType.Fail
          Me.lblStatus.ForeColor = Color.Red
      End Select

      'Refresh display
      Me.Refresh()
      ' Repaints at once instead of waiting for the message loop, so the status shows even while
      ' the caller is holding the UI thread.
      Me.lblStatus.Refresh()

    End If

  End Sub

  ''' <summary>
  ''' Completes the operation - stores the result of the settlement
  ''' </summary>
  ''' <param name="trResult">The transaction result codes</param>
  Public Sub CompleteOperation(ByVal trResult As TransactionResult)
    ' This only stores the result; the form is neither closed nor redrawn. Result stays Nothing
    ' until this is called.
    m_trResult = trResult
  End Sub

  ''' <summary>
  ''' Raises the event without changing any state, so the handler must set StateInTransaction to
  ''' lock the buttons. A disabled button raises no Click.
  ''' </summary>
  Private Sub butStart_Click(sender As Object, e As EventArgs) Handles butStart.Click
    RaiseEvent TransactionStart()
  End Sub

  Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
    RaiseEvent TransactionCancel()
  End Sub

End Class
