Public Class frmPopupMoneyAmount

    Public Sub New(ByVal strPrompt As String, ByVal decAmount As Decimal)
        Using _tracer As New TraceObject

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            Me.lblPrompt.Text = strPrompt
            Me.txtAmount.Text = decAmount.ToString("C2")

        End Using
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Property Prompt() As String
        Get
            Return Me.lblPrompt.Text
        End Get
        Set(ByVal value As String)
            Me.lblPrompt.Text = value
        End Set
    End Property

    Public Property Value() As Decimal
        Get
            Dim decAmount As Decimal
            Dim strAmount As String = Me.txtAmount.Text
            ' Text is shown with the "C2" currency format of the current culture, so parsing must
            ' allow currency symbols and grouping. Unparseable, negative or empty text all read as
            ' 0, so check IsBlank to tell an empty entry apart.
            If Decimal.TryParse(strAmount, Globalization.NumberStyles.Currency, Nothing, decAmount) AndAlso decAmount >= 0 Then
                Return decAmount
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Decimal)
            ' For example, 12.5 shows as "$12.50" under an en-US culture.
            Me.txtAmount.Text = value.ToString("C2")
            Me.txtAmount.SelectAll()
        End Set
    End Property

    ''' <summary>
    ''' Pressing Enter on an empty box still closes with OK, so callers need this to tell "no
    ''' amount" apart from zero.
    ''' </summary>
    Public ReadOnly Property IsBlank() As Boolean
        Get
            Return (Me.txtAmount.Text.Length = 0)
        End Get
    End Property

#Region "Other"

    Private Sub frmPopupMoneyAmount_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Using _tracer As New TraceObject

            'Make sure the form is entirely visible before display
            g_objDisplayManager.CheckFormBounds(Me)

            ' Enroll the textbox with the active textbox manager
            ' so it can keep track of the text.
            Me.atmManager.EnrolledTextboxes.AddRange(New TextBox() {Me.txtAmount})
            Me.atmManager.ActiveTextbox = Me.txtAmount

            ' Select all of the text so that it will be
            ' erased as soon as the operator begins typing.
            Me.txtAmount.SelectAll()

        End Using
    End Sub

    Private Sub atmManager_EnterChainEndReached(ByVal sender As Object, ByVal e As System.EventArgs) Handles atmManager.EnterChainEndReached
        Using _tracer As New TraceObject
            If IsNumeric(Me.txtAmount.Text) OrElse (Me.txtAmount.Text.Length = 0) Then
                ' Setting DialogResult closes the modal dialog with OK.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Else
                Me.txtAmount.BackColor = System.Drawing.Color.Red
                Beep()
            End If
        End Using
    End Sub

#End Region

End Class
