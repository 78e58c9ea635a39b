''' <summary>
''' Popup that collects a refund reason, held only in txtReason and exposed through the Reason
''' property; reaching the end of atmManager's enter chain submits it by clicking butRefund.
''' </summary>
Public Class frmPopupRefund
    Public Property Reason As String
        Get
            Return Me.txtReason.Text
        End Get

        Set(ByVal value As String)
            Me.txtReason.Text = value
        End Set
    End Property

    Private Sub frmPopupRefund_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Using New TraceObject
            g_objDisplayManager.CheckFormBounds(Me)
            ' txtReason is the only textbox enrolled with atmManager, and it starts as the active
            ' one.
            Me.atmManager.EnrolledTextboxes.AddRange(New TextBox() {Me.txtReason})
            Me.atmManager.ActiveTextbox = Me.txtReason
        End Using
    End Sub

    Private Sub atmManager_EnterChainEndReached(sender As Object, e As System.EventArgs) Handles atmManager.EnterChainEndReached
        Using New TraceObject
            Me.butRefund.PerformClick()
        End Using
    End Sub
End Class
