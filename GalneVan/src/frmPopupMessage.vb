' Shows a message, and setting IsError shows the icon panel and moves the message label to 6
' pixels below it, or hides the panel and moves the label up to the panel's top. Either way the
' label stretches to 6 pixels above the close button. Loading passes the form to the display
' manager's bounds check.
Partial Public Class frmPopupMessage
    Public Property IsError As Boolean
        Get
            Return (tlpIcon.Visible)
        End Get
        Set(value As Boolean)
            tlpIcon.Visible = value
            If value Then
                lblMessage.Top = tlpIcon.Bottom + 6
                lblMessage.Height = (butClose.Top - 6) - (tlpIcon.Bottom + 6)
            Else
                lblMessage.Top = tlpIcon.Top
                lblMessage.Height = (butClose.Top - 6) - (tlpIcon.Top)
            End If
        End Set
    End Property
    Public Property Message As String
        Get
            Return (lblMessage.Text)
        End Get
        Set(value As String)
            lblMessage.Text = value
        End Set
    End Property

    Private Sub frmPopupMessage_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
    End Sub
End Class
