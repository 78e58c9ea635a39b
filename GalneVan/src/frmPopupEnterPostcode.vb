' Collects a postcode in a popup: the Postcode setter fills the textbox, and both the OK button
' and atmManager's end-of-enter-chain event run DoEnter, which accepts only numeric or empty text
' and closes the dialog with OK.
Option Explicit On

Public Class frmPopupEnterPostcode
    Private m_strPostcode As String
    Private Sub frmPopupEnterPostcode_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Using New TraceObject()
            atmManager.EnrolledTextboxes.Add(txtPostcode)
            atmManager.ActiveTextbox = txtPostcode
        End Using
    End Sub
    Public Property Postcode() As String
        Get
            Return m_strPostcode
        End Get
        Set(ByVal Value As String)
            ' Both the field and the textbox are set, so the value shows when the form opens.
            m_strPostcode = Value
            txtPostcode.Text = Value
        End Set
    End Property

    Private Sub atmManager_EnterChainEndReached() Handles atmManager.EnterChainEndReached
        Using New TraceObject()
            DoEnter()
        End Using
    End Sub
    Private Sub butOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk.Click
        Using New TraceObject()
            DoEnter()
        End Using
    End Sub
    Private Sub DoEnter()
        Using New TraceObject()
            If IsNumeric(txtPostcode.Text) OrElse txtPostcode.Text.Length = 0 Then
                ' The field changes only on acceptance, so after a rejected "12A4" Postcode still
                ' returns the earlier value.
                m_strPostcode = txtPostcode.Text
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                ' On rejection, DialogResult is left unset, so the dialog stays open.
                txtPostcode.BackColor = Color.Red
                Beep()
            End If
        End Using
    End Sub
End Class
