' A modal question popup with two buttons. Ask creates the form, sets the question and both
' captions, shows it modally and returns the result. Setting the question resizes the form
' vertically to fit the wrapped text. Each button sets its DialogResult and closes the form.
Option Strict On
Option Explicit On

Public Class frmPopupAsk

    Public Property QuestionText As String
        Get
            Return lblQuestion.Text
        End Get
        Set
            lblQuestion.Text = Value
            ' Resizing on every set keeps the form height matched to the current text.
            ResizeForm()
        End Set
    End Property

    Public Property AnswerOkText As String
        Get
            Return butOk.Text
        End Get
        Set
            butOk.Text = Value
        End Set
    End Property

    Public Property AnswerCancelText As String
        Get
            Return butCancel.Text
        End Get
        Set
            butCancel.Text = Value
        End Set
    End Property

    Private Sub frmPopupAsk_Load(sender As Object, e As EventArgs) Handles Me.Load
        g_objDisplayManager.CheckFormBounds(Me)
    End Sub

    Private Sub butOk_Click(sender As Object, e As EventArgs) Handles butOk.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Measures the question wrapped at the label's client width minus its padding, then changes
    ''' the form's client height by the difference from the label's current height, keeping the
    ''' width. A 40-pixel label needing 75.2 pixels turns a 200-pixel client height into 236.
    ''' </summary>
    Private Sub ResizeForm()
        Dim sizAdjust As SizeF
        Using gGraphics As Graphics = lblQuestion.CreateGraphics
            Using sf As New StringFormat
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Near
                sizAdjust = gGraphics.MeasureString(lblQuestion.Text, lblQuestion.Font, lblQuestion.ClientRectangle.Width - lblQuestion.Padding.Horizontal, sf)
            End Using
        End Using
        Me.ClientSize = New Size(Me.ClientSize.Width, CInt(Me.ClientSize.Height - lblQuestion.Height + Math.Ceiling(sizAdjust.Height)))
    End Sub

    ''' <summary>
    ''' The Using block disposes the form once the dialog closes; closing it from the title bar
    ''' returns Cancel.
    ''' </summary>
    Public Shared Function Ask(fOWner As IWin32Window, strQuestionText As String,
                               strAnswerOkText As String, strAnswerCancelText As String) As DialogResult
        Using frmAsk As New frmPopupAsk
            frmAsk.QuestionText = strQuestionText
            frmAsk.AnswerOkText = strAnswerOkText
            frmAsk.AnswerCancelText = strAnswerCancelText
            Return frmAsk.ShowDialog(fOWner)
        End Using
    End Function
End Class
