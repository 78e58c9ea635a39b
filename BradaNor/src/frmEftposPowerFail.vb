''' <summary>
''' A form that lets a user start or cancel a transaction, which it reports only by raising
''' TransactionStart and TransactionCancel. The listening code drives the display by setting the
''' state properties, and stores the outcome through CompleteOperation for Result to return. Each
''' property setter stores its value and then redraws the buttons and status label from all stored
''' fields together, so setting several properties repaints once per setter.
''' </summary>
Friend Class frmEftposPowerFail

    Public Event TransactionStart()
    Public Event TransactionCancel()

    ''' <summary>
    ''' Stays at its default value until CompleteOperation stores a result.
    ''' </summary>
    Private m_trResult As TransactionResult
    Private m_blnStateInTransaction As Boolean
    Private m_blnStateCancelEnabled As Boolean
    Private m_strStatusText As String = ""
    Private m_intStatusType As StatusType

    Public Property StateInTransaction As Boolean
        Get
            Return m_blnStateInTransaction
        End Get
        Set(value As Boolean)
            m_blnStateInTransaction = value
            UpdateFormState()
        End Set
    End Property

    Public Property StateCancelEnabled As Boolean
        Get
            Return m_blnStateCancelEnabled
        End Get
        Set(value As Boolean)
            m_blnStateCancelEnabled = value
            UpdateFormState()
        End Set
    End Property

    Public Property StatusText As String
        Get
            Return m_strStatusText
        End Get
        Set(value As String)
            m_strStatusText = value
            UpdateFormState()
        End Set
    End Property

    Public Property StatusType As StatusType
        Get
            Return m_intStatusType
        End Get
        Set(value As StatusType)
            m_intStatusType = value
            UpdateFormState()
        End Set
    End Property

    Public ReadOnly Property Result As TransactionResult
        Get
            Return m_trResult
        End Get
    End Property

    ''' <summary>
    ''' Applies every stored field to the controls. When called from a thread other than the one
    ''' that owns the label, the same steps run through a synchronous Invoke, because Windows Forms
    ''' controls may only be touched on their creating thread.
    ''' </summary>
    Private Sub UpdateFormState()

        If lblStatus.InvokeRequired Then
            lblStatus.Invoke(Sub()
                                 ' Start stays disabled while a transaction is under way, so it
                                 ' cannot be pressed again until StateInTransaction is cleared.
                                 butStart.Enabled = Not m_blnStateInTransaction
                                 butCancel.Enabled = m_blnStateCancelEnabled

                                 lblStatus.Text = m_strStatusText

                                 ' The enum is qualified with its namespace because, inside this
                                 ' class, StatusType names the property. A value outside these
                                 ' three cases keeps the previous colour.
                                 Select Case m_intStatusType
                                     Case BradaNor.StatusType.Normal
                                         lblStatus.ForeColor = Color.Black
                                     Case BradaNor.StatusType.Success
                                         lblStatus.ForeColor = Color.DarkGreen
                                     Case BradaNor.StatusType.Fail
                                         lblStatus.ForeColor = Color.Red
                                 End Select

                                 ' Repaints at once rather than waiting for the message loop, so
                                 ' status changes appear straight away.
                                 Me.Refresh()
                                 lblStatus.Refresh()
                             End Sub)
        Else
            butStart.Enabled = Not m_blnStateInTransaction
            butCancel.Enabled = m_blnStateCancelEnabled

            lblStatus.Text = m_strStatusText

            Select Case m_intStatusType
                Case BradaNor.StatusType.Normal
                    lblStatus.ForeColor = Color.Black
                Case BradaNor.StatusType.Success
                    lblStatus.ForeColor = Color.DarkGreen
                Case BradaNor.StatusType.Fail
                    lblStatus.ForeColor = Color.Red
            End Select

            Me.Refresh()
            lblStatus.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Only records the result. It raises no event and does not close the form.
    ''' </summary>
    Public Sub CompleteOperation(ByVal trResult As TransactionResult)
        m_trResult = trResult
    End Sub

    Private Sub butStartClick(sender As Object, e As EventArgs) Handles butStart.Click
        RaiseEvent TransactionStart()
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        RaiseEvent TransactionCancel()
    End Sub
End Class
