Public Class frmPopupProductNotFound

    Public Sub New(ByVal strBarcode As String)

        ' This call is required by the designer.
        Using New TraceObject
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            Me.lblBarcode.Text = strBarcode

        End Using
    End Sub

    Private Sub frmPopupProductNotFound_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Using New TraceObject

            g_objDisplayManager.CheckFormBounds(Me)

            ' Allows you to provide a boxlike appearance.
            ' Create rectangle.
            Dim rect As New Rectangle _
                (ClientRectangle.X, ClientRectangle.Y, _
                ClientRectangle.Width, ClientRectangle.Height)

            ' Draw rectangle to screen.
            ControlPaint.DrawBorder3D(e.Graphics, rect, Border3DStyle.Raised)

            ' Change rectangle dimensions and draw second rectangle.
            rect.Inflate(-10, -10)
            ' Inflate(-10, -10) trims 10 pixels from each side, so the 454x138 client area gives
            ' an inner 434x118 border.
            ControlPaint.DrawBorder3D(e.Graphics, rect, Border3DStyle.Etched)
        End Using
    End Sub

    ''' <summary>
    ''' Both labels cover most of the form and take their own clicks, so all three close the popup.
    ''' </summary>
    Private Sub frmPopupProductNotFound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click, lblTitle.Click, lblBarcode.Click
        Using New TraceObject
            Me.Close()
        End Using
    End Sub
End Class
