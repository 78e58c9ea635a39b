Imports System.Globalization

Public Class frmPopupWeightAmount
    'used to do a simple popup for the user to enter a value with a message and return.

    Public Sub New(ByVal strPrompt As String, ByVal decAmount As Decimal)
        'constructor, sets the value

        Using New TraceObject

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            lblPrompt.Text = strPrompt
            ' N3 adds group separators, which the Currency parse in Value reads back.
            txtAmount.Text = decAmount.ToString("N3")
        End Using

    End Sub

    Public Sub New(ByVal strPrompt As String)
        'constructor

        Using New TraceObject

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            lblPrompt.Text = strPrompt
            txtAmount.Text = ""

        End Using

    End Sub

    Public Property Prompt() As String
        Get
            'property to retrieve prompt
            Return lblPrompt.Text
        End Get
        Set(ByVal value As String)
            'property to set prompt
            lblPrompt.Text = value
        End Set
    End Property

    Public Property Value() As Decimal
        Get
            'property get amount
            Dim decValue As Decimal
            ' Nothing uses the current culture. Currency style allows group separators and a
            ' currency symbol, so "1,234.50" reads as 1234.50. Blank text fails TryParse and gives
            ' 0.
            If Decimal.TryParse(txtAmount.Text, NumberStyles.Currency, Nothing, decValue) AndAlso decValue >= 0 Then
                'amount should not be negative
                Return decValue
            Else
                'not well formed
                Return 0
            End If
        End Get
        Set(ByVal value As Decimal)
            'property to set amount
            txtAmount.Text = value.ToString("N3")
            Me.txtAmount.SelectAll()
        End Set
    End Property

    Public ReadOnly Property IsBlank() As Boolean
        Get
            'determine if amount field has been blank.
            Return (txtAmount.Text.Length = 0)
        End Get
    End Property

    Private Sub frmPopupWeightAmount_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        'on load, set the active textbox and make sure form is on screen.

        Using New TraceObject
            g_objDisplayManager.CheckFormBounds(Me)
            atmManager.EnrolledTextboxes.AddRange(New TextBox() {txtAmount})
            atmManager.ActiveTextbox = txtAmount
            ' Selecting all lets a new entry replace the shown amount instead of appending to it.
            Me.txtAmount.SelectAll()
        End Using
    End Sub

    Private Sub atmManager_EnterChainEndReached(ByVal sender As Object, ByVal e As EventArgs) Handles atmManager.EnterChainEndReached
        'on enter chain end event, check values and set dialog result.

        Using New TraceObject
            ' IsNumeric also accepts negatives, so "-5" closes with OK while Value then reads 0.
            ' Blank also closes with OK, so callers check IsBlank to tell blank from zero.
            If (IsNumeric(txtAmount.Text) OrElse txtAmount.Text.Length = 0) Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                txtAmount.BackColor = Color.Red
                Beep()
            End If
        End Using

    End Sub
End Class
