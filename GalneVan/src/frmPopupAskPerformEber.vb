''' <summary>
''' Shows a question panel with an optional amount panel stacked above it, using 12-pixel outer
''' margins and a 6-pixel gap. The form's client size is recomputed to fit whichever panels are
''' visible. ShowAmount redoes the layout only when its value changes, and Load reapplies it so that
''' a value set before showing takes effect. Amount displays its magnitude as currency and signals
''' the sign through the label colour.
''' </summary>
Public Class frmPopupAskPerformEber

    Private m_blnShowAmount As Boolean = False
    Private m_decAmount As Decimal

    Public Property ShowAmount As Boolean
        Get
            Return m_blnShowAmount
        End Get
        Set(value As Boolean)
            ' The layout is redone only on a real change. At the default False, the designer
            ' layout stays until Load runs.
            If m_blnShowAmount <> value Then
                If value = True Then
                    pnlAsk.Top = 12 + pnlAmount.Height + 6
                    pnlAmount.Visible = True
                    ' For example, with an amount panel 40 high and an ask panel 100 high, the
                    ' height is 12+40+6+100+12 = 170.
                    Me.ClientSize = New Size(12 + pnlAsk.Width + 12, 12 + pnlAmount.Height + 6 + pnlAsk.Height + 12)
                Else
                    pnlAsk.Top = 12
                    pnlAmount.Visible = False
                    Me.ClientSize = New Size(12 + pnlAsk.Width + 12, 12 + pnlAsk.Height + 12)
                End If

            End If
            m_blnShowAmount = value
        End Set
    End Property

    Public Property Title As String
        Get
            Return lblTitle.Text
        End Get
        Set(value As String)
            lblTitle.Text = value
        End Set
    End Property

    Public Property Amount As Decimal
        Get
            Return m_decAmount
        End Get
        Set(value As Decimal)
            m_decAmount = value
            ' The sign is dropped from the text and shown by colour instead, so -5 appears as 5.00
            ' in currency format, in red.
            lblAmount.Text = Math.Abs(m_decAmount).ToString("C2")
            If m_decAmount = 0 Then
                lblAmount.ForeColor = Color.Black
            ElseIf m_decAmount > 0 Then
                lblAmount.ForeColor = Color.FromArgb(0, 192, 0)
            Else
                lblAmount.ForeColor = Color.Red
            End If
        End Set
    End Property

    Private Sub frmPopupAskPerformEber_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
        ' This repeats the ShowAmount layout because the setter skips the work when the value was
        ' left at its default.
        If m_blnShowAmount = True Then
            pnlAsk.Top = 12 + pnlAmount.Height + 6
            pnlAmount.Visible = True
            Me.ClientSize = New Size(12 + pnlAsk.Width + 12, 12 + pnlAmount.Height + 6 + pnlAsk.Height + 12)
        Else
            pnlAsk.Top = 12
            pnlAmount.Visible = False
            Me.ClientSize = New Size(12 + pnlAsk.Width + 12, 12 + pnlAsk.Height + 12)
        End If
    End Sub

    Private Sub pnlAmount_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlAmount.Paint
        ControlPaint.DrawBorder3D(e.Graphics, pnlAmount.ClientRectangle, Border3DStyle.Etched)
    End Sub

End Class
