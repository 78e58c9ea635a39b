' Adapts a PCEFTPOS terminal, driven through a hidden frmPCEFTPOS form, to the IEftposProvider
' interface. Each Perform* call sets m_intTransactionType, creates the matching modal dialog
' (sale/refund, settle or power-fail) and blocks in ShowDialog. The dialog's start event calls
' into frmPCEFTPOS, whose events come back to the handlers here. Those handlers update the open
' dialog, re-raise interface events, and on completion call CompleteOperation and set
' DialogResult, which ends ShowDialog and hands the result back to the Perform* call. Routing in
' most handlers depends on m_intTransactionType, so it must be set before the dialog opens.
' Terminal questions open a separate question form whose answer is sent back to the terminal.
Option Strict On

Imports Tyro
Imports System.Threading
Imports Valtatia.Logging

Public Class clsEftposProviderPCEFTPOS : Implements IEftposProvider, IDisposable

    ''' <summary>
    ''' Created in the constructor and released last in Destructor. Every terminal request goes
    ''' through it, and its events arrive at the handlers below.
    ''' </summary>
    Private WithEvents m_objPCEFTPOS As frmPCEFTPOS

#Region "Events"
    Public Event PrintReceipt(ByVal sender As Object, ByVal e As PrintReceiptEventArgs) Implements IEftposProvider.PrintReceipt
    Public Event TransactionBegin(ByVal sender As Object, ByVal e As TransactionBeginEventArgs) Implements IEftposProvider.TransactionBegin
    Public Event TransactionDisplay(ByVal sender As Object, ByVal e As TransactionDisplayEventArgs) Implements IEftposProvider.TransactionDisplay
    Public Event TransactionComplete(ByVal sender As Object, ByVal e As TransactionCompleteEventArgs) Implements IEftposProvider.TransactionComplete
    Public Event TransactionError(ByVal sender As Object, ByVal e As TransactionErrorEventArgs) Implements IEftposProvider.TransactionError
#End Region

#Region "MEMBER VARIABLES"
    Dim m_blnAllowAmount As Boolean
    Dim m_decMaxAmount As Decimal
    ''' <summary>
    ''' Set from the dialog's entered amount when a sale or refund starts. It is then overwritten by
    ''' the amount the terminal reports on completion.
    ''' </summary>
    Dim m_decAmount As Decimal
    Dim m_blnAllowCashOut As Boolean
    Dim m_decMaxCashOut As Decimal
    ''' <summary>
    ''' Filled like m_decAmount: first from the dialog, then from the terminal's completion event.
    ''' </summary>
    Dim m_decCashOut As Decimal
    ''' <summary>
    ''' Passed to every new transaction dialog. PerformSettlement overwrites it with "Please
    ''' wait...", so later sales and refunds show that text unless Prompt is set again.
    ''' </summary>
    Dim m_strPrompt As String
    ''' <summary>
    ''' Cleared when a transaction begins and when a settlement starts, and filled on completion.
    ''' PerformPowerFail seeds it with the caller's reference so the power-fail check can send it to
    ''' the terminal.
    ''' </summary>
    Dim m_strTransactionReference As String
    Dim m_strTransactionAuthNo As String
    Dim m_decSurcharge As Decimal
    ''' <summary>
    ''' Chooses which dialog the handlers update. The Perform* methods set it, and
    ''' TransactionComplete replaces it with the type the terminal reports.
    ''' </summary>
    Dim m_intTransactionType As TransactionType
    ''' <summary>
    ''' Each dialog field is non-Nothing only while its Perform* call is inside ShowDialog. Handlers
    ''' use these fields without checking for Nothing, so terminal events for a type must arrive
    ''' only while that dialog exists.
    ''' </summary>
    Dim WithEvents m_frmTransaction As frmEftposTransaction
    Dim WithEvents m_frmSettle As frmEftposSettle
    ''' <summary>
    ''' Holds the currently open terminal question. It is set when a question arrives and cleared
    ''' once it is answered or the provider is disposed.
    ''' </summary>
    Dim WithEvents m_frmQuestion As frmEftposQuestion
    Dim WithEvents m_frmPowerFail As frmEftposPowerFail

    ' Dispose pattern attributes
    Private m_blnDisposed As Boolean
#End Region

#Region "PROPERTY GETS AND SETS"
    Public Property AllowAmount() As Boolean Implements IEftposProvider.AllowAmount
        Get
            AllowAmount = m_blnAllowAmount
        End Get
        Set(ByVal blnNewValue As Boolean)
            m_blnAllowAmount = blnNewValue
        End Set
    End Property

    ''' <summary>
    ''' Passed to each transaction dialog as the upper limit for the amount. The constructor leaves
    ''' it at zero.
    ''' </summary>
    Public Property MaxAmount() As Decimal Implements IEftposProvider.MaxAmount
        Get
            MaxAmount = m_decMaxAmount
        End Get
        Set(ByVal decNewValue As Decimal)
            ' Only negative values are rejected; zero is accepted.
            If decNewValue < 0 Then
                Throw New ArgumentOutOfRangeException("MaxAmount", decNewValue, "MaxAmount must be a positive value.")
            End If
            m_decMaxAmount = decNewValue
        End Set
    End Property

    Public ReadOnly Property Amount() As Decimal Implements IEftposProvider.Amount
        Get
            Amount = m_decAmount
        End Get
    End Property

    Public Property AllowCashOut() As Boolean Implements IEftposProvider.AllowCashOut
        Get
            AllowCashOut = m_blnAllowCashOut
        End Get
        Set(ByVal blnNewValue As Boolean)
            m_blnAllowCashOut = blnNewValue
        End Set
    End Property

    ''' <summary>
    ''' Passed to each transaction dialog as the cash-out limit. The constructor sets it to 1000.
    ''' </summary>
    Public Property MaxCashOut() As Decimal Implements IEftposProvider.MaxCashOut
        Get
            MaxCashOut = m_decMaxCashOut
        End Get
        Set(ByVal decNewValue As Decimal)
            ' Only negative values are rejected; zero is accepted.
            If decNewValue < 0 Then
                Throw New ArgumentOutOfRangeException("MaxCashOut must be a positive value.")
            End If
            m_decMaxCashOut = decNewValue
        End Set
    End Property

    Public ReadOnly Property CashOut() As Decimal Implements IEftposProvider.CashOut
        Get
            CashOut = m_decCashOut
        End Get
    End Property

    Public Property Prompt() As String Implements IEftposProvider.Prompt
        Get
            Prompt = m_strPrompt
        End Get
        Set(ByVal strNewValue As String)
            ' Nothing is rejected, but an empty string is stored as given.
            If strNewValue Is Nothing Then
                Throw New ArgumentNullException("Prompt")
            End If
            m_strPrompt = strNewValue
        End Set
    End Property

    Public ReadOnly Property TransactionReference() As String Implements IEftposProvider.TransactionReference
        Get
            TransactionReference = m_strTransactionReference
        End Get
    End Property

    Public ReadOnly Property TransactionAuth() As String Implements IEftposProvider.TransactionAuth
        Get
            TransactionAuth = m_strTransactionAuthNo
        End Get
    End Property

    Public ReadOnly Property Surcharge() As Decimal Implements IEftposProvider.Surcharge
        Get
            Surcharge = m_decSurcharge
        End Get
    End Property

    ''' <summary>
    ''' After a completion, this holds the type the terminal reported. Before one, it holds the type
    ''' set by the last Perform* call.
    ''' </summary>
    Public ReadOnly Property LastTransactionType() As TransactionType Implements IEftposProvider.LastTransactionType
        Get
            LastTransactionType = m_intTransactionType
        End Get
    End Property
#End Region

#Region " IDISPOSABLE SUPPORT "

    ''' <summary>
    ''' Dispose(blnDisposing As Boolean) executes in two distinct scenarios.
    ''' If blnDisposing equals true, the method has been called directly
    ''' or indirectly by a user's code. Managed and unmanaged resources
    ''' can be disposed.
    ''' If blnDisposing equals false, the method has been called by the
    ''' runtime from inside the finalizer and you should not reference
    ''' other objects. Only unmanaged resources can be disposed.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal blnDisposing As Boolean)
        ' Both values of blnDisposing run the same teardown. The flag is set before Destructor
        ' runs, so a second call does nothing even if the first one threw.
        If Not m_blnDisposed Then
            m_blnDisposed = True
            Destructor()
        End If
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Teardown has already happened, so the finalizer is not needed for this object.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "CONSTRUCTOR"
    ''' <summary>
    ''' Defaults: the amount is editable, cash out is off with a 1000 limit, and the reference and
    ''' auth number are empty strings rather than Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        m_blnAllowAmount = True
        m_blnAllowCashOut = False
        m_decMaxCashOut = 1000
        m_strTransactionReference = ""
        m_strTransactionAuthNo = ""

        Log.LogDebug("Creating PCEFTPOS form")

        m_objPCEFTPOS = New frmPCEFTPOS()
        ' The terminal form is created but never shown by this class. CreateControl prepares it
        ' before the first Perform* call uses it.
        m_objPCEFTPOS.CreateControl()
    End Sub
#End Region

    ''' <summary>
    ''' Closes and disposes every form still open: the question form first and the terminal form
    ''' last. Each is in its own Try, so one failure does not stop the rest. A field is set to
    ''' Nothing only when its Close and Dispose both succeed.
    ''' </summary>
    Private Sub Destructor()
        Log.LogDebug("Destroying PCEFTPOS form")

        If m_frmQuestion IsNot Nothing Then
            Try
                m_frmQuestion.Close()
                m_frmQuestion.Dispose()
                m_frmQuestion = Nothing
            Catch
            End Try
        End If

        If m_frmTransaction IsNot Nothing Then
            Try
                m_frmTransaction.Close()
                m_frmTransaction.Dispose()
                m_frmTransaction = Nothing
            Catch
            End Try
        End If

        If m_frmSettle IsNot Nothing Then
            Try
                m_frmSettle.Close()
                m_frmSettle.Dispose()
                m_frmSettle = Nothing
            Catch
            End Try
        End If


        If m_frmPowerFail IsNot Nothing Then
            Try
                m_frmPowerFail.Close()
                m_frmPowerFail.Dispose()
                m_frmPowerFail = Nothing
            Catch
            End Try
        End If

        If m_objPCEFTPOS IsNot Nothing Then
            Try
                m_objPCEFTPOS.Close()
                m_objPCEFTPOS.Dispose()
                m_objPCEFTPOS = Nothing
            Catch
            End Try
        End If
    End Sub

#Region "ACTIVEX CONTROL EVENT HANDLERS"
    ''' <summary>
    ''' Forwards the terminal's receipt arguments unchanged, with this provider as the sender.
    ''' </summary>
    Private Sub m_objPCEFTPOS_PrintReceipt(ByVal sender As Object, ByVal e As PrintReceiptEventArgs) Handles m_objPCEFTPOS.PrintReceipt
        Log.LogDebug("PrintReceipt(" & e.Type.ToString & ") in PCEFTPOS provider")

        RaiseEvent PrintReceipt(Me, e)

        Log.LogDebug("PrintReceipt(" & e.Type.ToString & ") in PCEFTPOS provider done")
    End Sub

    ''' <summary>
    ''' Clears the reference, auth number and surcharge so values from an earlier transaction cannot
    ''' be read during this one. Unlike most handlers, it routes on e.Type.
    ''' </summary>
    Private Sub m_objPCEFTPOS_TransactionBegin(ByVal sender As Object, ByVal e As TransactionBeginEventArgs) Handles m_objPCEFTPOS.TransactionBegin
        Log.LogDebug("m_objPCEFTPOS.TransactionBegin")

        Me.m_strTransactionReference = ""
        Me.m_strTransactionAuthNo = ""
        Me.m_decSurcharge = 0

        Select Case e.Type
            Case TransactionType.Sale, TransactionType.Refund
                m_frmTransaction.StateInTransaction = True
                m_frmTransaction.StateCancelEnabled = True
            Case TransactionType.Settlement
                m_frmSettle.StateInTransaction = True
                m_frmSettle.StateCancelEnabled = True
            ' A terminal test uses the settle dialog, just like a settlement.
            Case TransactionType.TestTerminal
                m_frmSettle.StateInTransaction = True
                m_frmSettle.StateCancelEnabled = True
        End Select

        Log.LogDebug("TransactionBegin(" & e.Type.ToString & ")")
        RaiseEvent TransactionBegin(Me, e)
    End Sub

    ''' <summary>
    ''' Stores the terminal's figures first so subscribers and the dialog see final values. It
    ''' routes on m_intTransactionType as set by the Perform* call, then replaces that value with
    ''' e.Type in each branch.
    ''' </summary>
    Private Sub m_objPCEFTPOS_TransactionComplete(ByVal sender As Object, ByVal e As TransactionCompleteEventArgs) Handles m_objPCEFTPOS.TransactionComplete
        Log.LogDebug("m_objPCEFTPOS.TransactionComplete")

        m_decAmount = e.Amount
        m_decCashOut = e.CashOut

        m_strTransactionReference = e.Reference
        m_strTransactionAuthNo = e.AuthNo
        m_decSurcharge = e.Surcharge

        Select Case m_intTransactionType
            Case TransactionType.Sale, TransactionType.Refund
                m_intTransactionType = e.Type
                ' On approval the event is raised first and the 1-second pause keeps the status
                ' visible. Then CompleteOperation and DialogResult OK close the modal dialog and
                ' end ShowDialog in PerformSale or PerformRefund. Example: CashOut 20 gives
                ' "Approved ($20.00 cash out)" under a dollar culture, because "C" uses the
                ' current culture.
                If e.Success Then
                    If e.CashOut > 0 Then
                        m_frmTransaction.StatusText = "Approved (" & m_decCashOut.ToString("C") & " cash out)"
                        m_frmTransaction.StatusType = StatusType.Success
                    Else
                        m_frmTransaction.StatusText = "Approved"
                        m_frmTransaction.StatusType = StatusType.Success
                    End If
                    m_frmTransaction.StateInTransaction = False
                    m_frmTransaction.StateCancelEnabled = False

                    Log.LogDebug("TransactionComplete(" & e.Type.ToString & ", " & e.Success.ToString & ")")
                    RaiseEvent TransactionComplete(Me, e)

                    System.Threading.Thread.Sleep(1000)
                    m_frmTransaction.CompleteOperation(New TransactionResult(TransactionStatus.Approved, m_decAmount, m_decCashOut))
                    m_frmTransaction.DialogResult = DialogResult.OK
                Else
                    m_frmTransaction.StatusType = StatusType.Fail
                    m_frmTransaction.StateInTransaction = False
                    m_frmTransaction.StateCancelEnabled = True
                    m_frmTransaction.CompleteOperation(New TransactionResult(TransactionStatus.Declined, m_decAmount, m_decCashOut))

                    Log.LogDebug("TransactionComplete(" & e.Type.ToString & ", " & e.Success.ToString & ")")
                    RaiseEvent TransactionComplete(Me, e)
                End If

            Case TransactionType.Settlement
                m_intTransactionType = e.Type
                ' Same approve-then-close sequence as a sale, but on the settle dialog and without
                ' status text.
                If e.Success Then
                    m_frmSettle.StatusType = StatusType.Success
                    m_frmSettle.StateInTransaction = False
                    m_frmSettle.StateCancelEnabled = False

                    Log.LogDebug("TransactionComplete(" & e.Type.ToString & ", " & e.Success.ToString & ")")
                    RaiseEvent TransactionComplete(Me, e)

                    System.Threading.Thread.Sleep(1000)
                    m_frmSettle.CompleteOperation(New TransactionResult(TransactionStatus.Approved, m_decAmount, m_decCashOut))
                    m_frmSettle.DialogResult = DialogResult.OK
                Else
                    m_frmSettle.StatusType = StatusType.Fail
                    m_frmSettle.StateInTransaction = False
                    m_frmSettle.StateCancelEnabled = True
                    m_frmSettle.CompleteOperation(New TransactionResult(TransactionStatus.Declined, m_decAmount, m_decCashOut))

                    Log.LogDebug("TransactionComplete(" & e.Type.ToString & ", " & e.Success.ToString & ")")
                    RaiseEvent TransactionComplete(Me, e)
                End If

            Case TransactionType.TestTerminal
                m_intTransactionType = e.Type
                ' A successful test only updates the settle dialog's state. No event is raised and
                ' the dialog is not closed, so PerformSettlement stays in ShowDialog until the
                ' dialog is completed another way.
                If e.Success Then
                    m_frmSettle.StatusType = StatusType.Success
                    m_frmSettle.StateInTransaction = False
                    m_frmSettle.StateCancelEnabled = False

                    Log.LogDebug("TransactionComplete(" & e.Type.ToString & ", " & e.Success.ToString & ")")
                Else
                    m_frmSettle.StatusType = StatusType.Fail
                    m_frmSettle.StateInTransaction = False
                    m_frmSettle.StateCancelEnabled = True
                    m_frmSettle.CompleteOperation(New TransactionResult(TransactionStatus.Declined, m_decAmount, m_decCashOut))

                    Log.LogDebug("TransactionComplete(" & e.Type.ToString & ", " & e.Success.ToString & ")")
                    RaiseEvent TransactionComplete(Me, e)
                End If

            Case TransactionType.PowerFail
                m_intTransactionType = e.Type

                ' Both outcomes close the power-fail dialog after the 1-second pause: OK when
                ' approved, Cancel when declined. The result's status records which outcome it
                ' was.
                If e.Success Then
                    If e.CashOut > 0 Then
                        m_frmPowerFail.StatusText = "Approved (" & m_decCashOut.ToString("C") & " cash out)"
                        m_frmPowerFail.StatusType = StatusType.Success
                    Else
                        m_frmPowerFail.StatusText = "Approved"
                        m_frmPowerFail.StatusType = StatusType.Success
                    End If

                    Log.LogDebug("TransactionComplete(" & e.Type.ToString & ", " & e.Success.ToString & ")")
                    RaiseEvent TransactionComplete(Me, e)

                    System.Threading.Thread.Sleep(1000)
                    m_frmPowerFail.CompleteOperation(New TransactionResult(TransactionStatus.Approved, m_decAmount, m_decCashOut))
                    m_frmPowerFail.DialogResult = DialogResult.OK
                Else
                    m_frmPowerFail.StatusText = "Declined"
                    m_frmPowerFail.StatusType = StatusType.Fail

                    Log.LogDebug("TransactionComplete(" & e.Type.ToString & ", " & e.Success.ToString & ")")
                    RaiseEvent TransactionComplete(Me, e)

                    System.Threading.Thread.Sleep(1000)
                    m_frmPowerFail.CompleteOperation(New TransactionResult(TransactionStatus.Declined, m_decAmount, m_decCashOut))
                    m_frmPowerFail.DialogResult = DialogResult.Cancel
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Unlike completion, this routes on e.Type. For sale, refund, settlement and test, the dialog
    ''' shows the error, stays open with cancel enabled, and records a TransactionError result.
    ''' </summary>
    Private Sub m_objPCEFTPOS_TransactionError(ByVal sender As Object, ByVal e As TransactionErrorEventArgs) Handles m_objPCEFTPOS.TransactionError
        Log.LogDebug("m_objPCEFTPOS.TransactionError")

        Select Case e.Type
            Case TransactionType.Sale, TransactionType.Refund
                m_frmTransaction.StatusText = e.ErrorText
                m_frmTransaction.StatusType = StatusType.Fail
                m_frmTransaction.StateInTransaction = False
                m_frmTransaction.StateCancelEnabled = True
                m_frmTransaction.CompleteOperation(New TransactionResult(TransactionStatus.TransactionError, e.ErrorText, m_decAmount, m_decCashOut))

                Log.LogDebug("TransactionError(" & e.Type.ToString & ", " & Null(e.ErrorText) & ")")
                RaiseEvent TransactionError(Me, e)

            Case TransactionType.Settlement
                m_frmSettle.StatusText = e.ErrorText
                m_frmSettle.StatusType = StatusType.Fail
                m_frmSettle.StateInTransaction = False
                m_frmSettle.StateCancelEnabled = True
                m_frmSettle.CompleteOperation(New TransactionResult(TransactionStatus.TransactionError, e.ErrorText, m_decAmount, m_decCashOut))

                Log.LogDebug("TransactionError(" & e.Type.ToString & ", " & Null(e.ErrorText) & ")")
                RaiseEvent TransactionError(Me, e)

            Case TransactionType.TestTerminal
                ' The fallback text is used only for display. The result still carries
                ' e.ErrorText, even when it is empty or Nothing.
                If String.IsNullOrEmpty(e.ErrorText) Then
                    m_frmSettle.StatusText = "Terminal test failed"
                Else
                    m_frmSettle.StatusText = e.ErrorText
                End If
                m_frmSettle.StatusType = StatusType.Fail
                m_frmSettle.StateInTransaction = False
                m_frmSettle.StateCancelEnabled = True
                m_frmSettle.CompleteOperation(New TransactionResult(TransactionStatus.TransactionError, e.ErrorText, m_decAmount, m_decCashOut))

                Log.LogDebug("TransactionError(" & e.Type.ToString & ", " & Null(e.ErrorText) & ")")
                RaiseEvent TransactionError(Me, e)

            ' For a power-fail check the dialog is only updated. No result is recorded and no
            ' event is raised, so the dialog stays open until the user cancels.
            Case TransactionType.PowerFail
                m_frmPowerFail.StateInTransaction = False
                m_frmPowerFail.StateCancelEnabled = True
                m_frmPowerFail.StatusText = e.ErrorText
                m_frmPowerFail.StatusType = StatusType.Fail
        End Select
    End Sub

    ''' <summary>
    ''' Each terminal message is raised as a one-line display and also shown as the status of the
    ''' dialog for the current type. If the type matches no branch, only the event is raised.
    ''' </summary>
    Private Sub m_objPCEFTPOS_MessageUpdated(ByVal sender As Object, ByVal e As MessageUpdatedEventArgs) Handles m_objPCEFTPOS.MessageUpdated
        Log.LogDebug("m_objPCEFTPOS.MessageUpdated " & Null(e.Message))

        RaiseEvent TransactionDisplay(Me, New TransactionDisplayEventArgs(New String() {e.Message}))

        Select Case m_intTransactionType
            Case TransactionType.Sale, TransactionType.Refund
                m_frmTransaction.StatusText = e.Message
            Case TransactionType.Settlement
                m_frmSettle.StatusText = e.Message
            Case TransactionType.TestTerminal
                m_frmSettle.StatusText = e.Message
            Case TransactionType.PowerFail
                m_frmPowerFail.StatusText = e.Message
        End Select
    End Sub

    ''' <summary>
    ''' A terminal question is raised as a two-line display: the question text, then the joined
    ''' responses.
    ''' </summary>
    Private Sub m_objPCEFTPOS_QuestionAsked(ByVal sender As Object, ByVal e As QuestionAskedEventArgs) Handles m_objPCEFTPOS.QuestionAsked
        Log.LogDebug("m_objPCEFTPOS.QuestionAsked " & Null(e.Question))

        ' Responses are joined with comma, space: {"YES","NO"} becomes YES, NO.
        RaiseEvent TransactionDisplay(Me, New TransactionDisplayEventArgs(New String() {e.Question, String.Join(", ", e.Responses)}))

        m_frmQuestion = New frmEftposQuestion(e.Question, e.Responses)
        m_frmQuestion.StartPosition = FormStartPosition.Manual
        ' The question is centred over the first open dialog, checked in this order: transaction,
        ' settle, power-fail. Example: parent X 100 and width 800, question width 460 gives X =
        ' 100 + (800 - 460) / 2 = 270. CInt rounds any half value to even.
        Dim frmParent As Form = m_frmTransaction
        If frmParent Is Nothing Then frmParent = m_frmSettle
        If frmParent Is Nothing Then frmParent = m_frmPowerFail
        If frmParent IsNot Nothing Then
            m_frmQuestion.Location = New Point(CInt(frmParent.Location.X + (frmParent.Size.Width - m_frmQuestion.Size.Width) / 2), CInt(frmParent.Location.Y + (frmParent.Size.Height - m_frmQuestion.Size.Height) / 2))
        End If
        ' The client size is set after positioning, so the centring above uses the form's size
        ' before this change.
        m_frmQuestion.ClientSize = New Size(442, 166)

        ' The owner is chosen by m_intTransactionType. With no matching type, the question is
        ' shown without an owner. Show does not block, so this handler returns while the question
        ' is still open.
        Select Case m_intTransactionType
            Case TransactionType.Sale, TransactionType.Refund
                m_frmQuestion.Show(m_frmTransaction)
            Case TransactionType.Settlement
                m_frmQuestion.Show(m_frmSettle)
            Case TransactionType.TestTerminal
                m_frmQuestion.Show(m_frmSettle)
            Case TransactionType.PowerFail
                m_frmQuestion.Show(m_frmPowerFail)
            Case Else
                m_frmQuestion.Show()
        End Select
    End Sub

    ''' <summary>
    ''' Clearing StateInTransaction means a cancel on the settle dialog now closes it instead of
    ''' asking the terminal to cancel.
    ''' </summary>
    Private Sub m_objPCEFTPOS_SettlementReady() Handles m_objPCEFTPOS.SettlementReady
        m_frmSettle.StateInTransaction = False
        m_frmSettle.StatusText = "Ready to settle"
    End Sub
#End Region

#Region "FORM EVENT HANDLERS"
    ''' <summary>
    ''' The answer goes to the terminal before the form is closed. The field is cleared outside the
    ''' Try, so it ends up Nothing even if Close or Dispose throws.
    ''' </summary>
    Private Sub m_frmQuestion_QuestionAnswered(ByVal sender As Object, ByVal e As frmEftposQuestion.EftposQuestionResponseEventArgs) Handles m_frmQuestion.QuestionAnswered
        Log.LogDebug("m_frmQuestion.QuestionAnswered " & Null(e.Response))

        m_objPCEFTPOS.AnswerQuestion(e.Response)

        Try
            m_frmQuestion.Close()
            m_frmQuestion.Dispose()
        Catch
        End Try
        m_frmQuestion = Nothing
    End Sub

    ''' <summary>
    ''' Cancel has two meanings. During a transaction it asks the terminal to cancel and records a
    ''' Cancelled result, but leaves the dialog open for the terminal's follow-up events. Otherwise
    ''' it closes the dialog with DialogResult Cancel.
    ''' </summary>
    Private Sub m_frmTransaction_TransactionCancel() Handles m_frmTransaction.TransactionCancel
        Log.LogDebug("m_frmTransaction.TransactionCancel")

        If m_frmTransaction.StateInTransaction Then
            m_objPCEFTPOS.CancelTransaction()
            m_frmTransaction.CompleteOperation(New TransactionResult(TransactionStatus.Cancelled, m_decAmount, m_decCashOut))
        Else
            m_frmTransaction.DialogResult = DialogResult.Cancel
        End If
    End Sub

    ''' <summary>
    ''' Stores the entered figures so later results and cancellations report them. It also clears
    ''' any status left by a previous declined attempt in the same dialog.
    ''' </summary>
    Private Sub m_frmTransaction_TransactionStart(ByVal decAmount As Decimal, ByVal decCashOut As Decimal, blnIsMoto As Boolean) Handles m_frmTransaction.TransactionStart
        Log.LogDebug("m_frmTransaction.TransactionStart")

        m_decAmount = decAmount
        m_decCashOut = decCashOut

        m_frmTransaction.StatusText = ""
        m_frmTransaction.StatusType = StatusType.Normal

        Select Case m_intTransactionType
            Case TransactionType.Sale
                m_frmTransaction.StateInTransaction = True
                m_frmTransaction.StateCancelEnabled = True
                ' Only a sale passes the MOTO flag to the terminal. A refund ignores blnIsMoto,
                ' and any other type sends nothing.
                m_objPCEFTPOS.BeginSale(decAmount, decCashOut, blnIsMoto)
            Case TransactionType.Refund
                m_frmTransaction.StateInTransaction = True
                m_frmTransaction.StateCancelEnabled = True
                m_objPCEFTPOS.BeginRefund(m_decAmount, m_decCashOut)
        End Select
    End Sub

    ''' <summary>
    ''' Same two-way behaviour as the transaction dialog's cancel.
    ''' </summary>
    Private Sub m_frmSettle_TransactionCancel() Handles m_frmSettle.TransactionCancel
        If m_frmSettle.StateInTransaction Then
            m_objPCEFTPOS.CancelTransaction()
            m_frmSettle.CompleteOperation(New TransactionResult(TransactionStatus.Cancelled, m_decAmount, m_decCashOut))
        Else
            m_frmSettle.DialogResult = DialogResult.Cancel
        End If
    End Sub

    ''' <summary>
    ''' Marks the dialog busy before the request. Cancel is enabled later by the begin handler, and
    ''' only if the terminal raises TransactionBegin.
    ''' </summary>
    Private Sub m_frmSettle_TransactionStart() Handles m_frmSettle.TransactionStart
        m_frmSettle.StateInTransaction = True
        m_objPCEFTPOS.DoSettlement("S")
    End Sub

    ''' <summary>
    ''' Sets the type so the terminal's events route to the power-fail dialog. Cancel stays disabled
    ''' while the terminal checks the reference stored by PerformPowerFail.
    ''' </summary>
    Private Sub m_frmPowerFail_TransactionStart() Handles m_frmPowerFail.TransactionStart
        Log.LogDebug("m_frmPowerFail.TransactionStart")

        m_intTransactionType = TransactionType.PowerFail

        m_frmPowerFail.StateInTransaction = True
        m_frmPowerFail.StateCancelEnabled = False
        m_frmPowerFail.StatusText = "Checking last transaction..."
        m_frmPowerFail.StatusType = StatusType.Normal

        m_objPCEFTPOS.CheckPowerFail(m_strTransactionReference)
    End Sub

    ''' <summary>
    ''' Closes the dialog with a Cancelled result without sending the terminal a cancel request.
    ''' </summary>
    Private Sub m_frmPowerFail_TransactionCancel() Handles m_frmPowerFail.TransactionCancel
        Log.LogDebug("m_frmPowerFail.TransactionCancel")

        m_frmPowerFail.CompleteOperation(New TransactionResult(TransactionStatus.Cancelled, m_decAmount, m_decCashOut))
        m_frmPowerFail.DialogResult = DialogResult.Cancel
    End Sub
#End Region

#Region "PUBLIC FUNCTIONS"
    ''' <summary>
    ''' Blocks until a handler or cancel sets DialogResult. The result is read before the dialog is
    ''' closed and disposed, and the field is cleared so later handlers see no open transaction
    ''' dialog.
    ''' </summary>
    Public Function PerformRefund(owner As IWin32Window, decRefundAmount As Decimal, decCashIn As Decimal, blnIsMoto As Boolean) As TransactionResult Implements IEftposProvider.PerformRefund

        Log.LogDebug("PerformRefund")

        Dim objResult As TransactionResult
        m_intTransactionType = TransactionType.Refund

        ' The refund amount is the starting amount and MaxAmount its limit. The cash value comes
        ' from decCashIn.
        m_frmTransaction = New frmEftposTransaction(m_strPrompt, m_blnAllowAmount, decRefundAmount, m_decMaxAmount, m_blnAllowCashOut, m_decMaxCashOut, decCashIn, blnIsMoto)
        m_frmTransaction.ShowDialog(owner)
        objResult = m_frmTransaction.Result

        m_frmTransaction.Close()
        m_frmTransaction.Dispose()
        m_frmTransaction = Nothing

        Log.LogDebug("PerformRefund(" & objResult.Result.ToString & ") done")

        Return objResult
    End Function

    ''' <summary>
    ''' Same flow as PerformRefund. The dialog starts with the sale amount and cash out, limited by
    ''' MaxAmount and MaxCashOut.
    ''' </summary>
    Public Function PerformSale(owner As IWin32Window, decSaleAmount As Decimal, decCashOut As Decimal, blnIsMoto As Boolean) As TransactionResult Implements IEftposProvider.PerformSale
        Log.LogDebug("PerformSale")

        Dim objResult As TransactionResult

        m_intTransactionType = TransactionType.Sale

        ' The sale amount is the starting amount and MaxAmount its limit.
        m_frmTransaction = New frmEftposTransaction(m_strPrompt, m_blnAllowAmount, decSaleAmount, m_decMaxAmount, m_blnAllowCashOut, m_decMaxCashOut, decCashOut, blnIsMoto)

        m_frmTransaction.ShowDialog(owner)

        m_frmTransaction.Close()
        objResult = m_frmTransaction.Result
        m_frmTransaction.Dispose()
        m_frmTransaction = Nothing

        Log.LogDebug("PerformSale(" & objResult.Result.ToString & ") done")

        Return objResult
    End Function

    ''' <summary>
    ''' The reference, auth number and surcharge are cleared here, since a settlement does not start
    ''' through the begin handler's clearing first.
    ''' </summary>
    Public Function PerformSettlement(owner As IWin32Window) As TransactionResult Implements IEftposProvider.PerformSettlement
        Log.LogDebug("PerformSettlement")

        Dim objResult As TransactionResult

        m_intTransactionType = TransactionType.Settlement
        m_strTransactionReference = ""
        m_strTransactionAuthNo = ""
        m_decSurcharge = 0

        m_strPrompt = "Please wait..."

        Log.LogDebug("New frmEftposSettle")
        m_frmSettle = New frmEftposSettle(m_strPrompt)
        ' The dialog is created and marked busy before TestTerminal. Terminal events raised before
        ' ShowDialog therefore already find m_frmSettle set.
        m_frmSettle.StateInTransaction = True
        Log.LogDebug("TestTerminal")
        m_objPCEFTPOS.TestTerminal()
        Log.LogDebug("ShowDialog")
        m_frmSettle.ShowDialog(owner)
        objResult = m_frmSettle.Result
        m_frmSettle.Close()
        m_frmSettle.Dispose()
        m_frmSettle = Nothing

        ' The settle dialog can end without a result, for example when it is closed directly. That
        ' case is logged and Nothing is returned to the caller unchanged.
        If objResult IsNot Nothing Then
            Log.LogDebug("PerformSettlement(" & objResult.Result.ToString & ") done")
        Else
            Log.LogDebug("PerformSettlement(<parent_null>) done")
        End If

        Return objResult

    End Function

    ''' <summary>
    ''' The caller's reference is stored before the dialog opens, so the dialog's start handler can
    ''' send it to the terminal.
    ''' </summary>
    Public Function PerformPowerFail(owner As IWin32Window, strLastTransactionRef As String) As TransactionResult Implements IEftposProvider.PerformPowerFail
        Log.LogDebug("PerformPowerFail")

        Dim objResult As TransactionResult

        m_intTransactionType = TransactionType.PowerFail
        m_strTransactionReference = strLastTransactionRef
        m_frmPowerFail = New frmEftposPowerFail

        m_frmPowerFail.ShowDialog(owner)

        objResult = m_frmPowerFail.Result

        m_frmPowerFail.Close()
        m_frmPowerFail.Dispose()
        m_frmPowerFail = Nothing

        Log.LogDebug("PerformPowerFail(" & objResult.Result.ToString & ") done")

        Return objResult
    End Function

    ''' <summary>
    ''' Delegates to the terminal form; the owner argument is not passed on.
    ''' </summary>
    Public Sub ShowControlPanel(owner As IWin32Window) Implements IEftposProvider.ShowControlPanel
        Log.LogDebug("ShowControlPanel")

        m_objPCEFTPOS.ShowControlPanel()
    End Sub
#End Region

End Class
