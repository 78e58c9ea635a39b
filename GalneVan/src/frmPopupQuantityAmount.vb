' A prompt-and-amount dialog whose label and textbox are seeded by the constructor or the Prompt
' and Value setters. It closes with OK when atmManager reports the end of its enter chain and the
' text is blank or numeric. Callers then read Value as a non-negative integer and check IsBlank to
' tell empty input from zero.
Imports System.Globalization

Public Class frmPopupQuantityAmount

    Public Sub New(ByVal strPrompt As String, ByVal intAmount As Integer)

        Using New modPerformance.TraceObject

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            lblPrompt.Text = strPrompt
            txtAmount.Text = intAmount

        End Using
    End Sub

    Public Property Prompt() As String

        Get
            Return lblPrompt.Text
        End Get
        Set(ByVal strPrompt As String)
            lblPrompt.Text = strPrompt
        End Set

    End Property

    Public Property Value() As Integer

        Get
            Dim strAmount As String = txtAmount.Text
            Const intStyle As Integer = (NumberStyles.AllowCurrencySymbol Or NumberStyles.AllowDecimalPoint Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowLeadingWhite Or NumberStyles.AllowParentheses Or NumberStyles.AllowThousands Or NumberStyles.AllowTrailingSign Or NumberStyles.AllowTrailingWhite)
            Dim intAmount As Integer
            Dim decAmount As Decimal

            ' The current culture's separators and currency symbol apply, so "(5)" parses as -5
            ' and returns 0. Decimal.Round and Convert.ToInt32 both round halves to even, so "2.5"
            ' gives 2 and "3.5" gives 4, and the bound check rules out an overflow in the
            ' conversion.
            If Decimal.TryParse(strAmount, CType(intStyle, NumberStyles), Nothing, decAmount) AndAlso decAmount >= 0 AndAlso Decimal.Round(decAmount) <= Integer.MaxValue Then
                intAmount = Convert.ToInt32(decAmount)
                If intAmount >= 0 Then
                    Return intAmount
                End If
            End If

            ' Blank, unreadable, negative and too-large text all give 0, so callers need IsBlank to tell
            ' blank from zero.
            Return 0

        End Get
        Set(ByVal intAmount As Integer)
            txtAmount.Text = intAmount
            ' Selecting the text lets the next typed digits replace the value.
            txtAmount.SelectAll()
        End Set

    End Property

    Public ReadOnly Property IsBlank As Boolean
        Get
            Return txtAmount.Text.Length = 0
        End Get
    End Property

    Private Sub frmPopupQuantityAmount_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)

        ' atmManager handles input for this textbox and starts with it active.
        atmManager.EnrolledTextboxes.AddRange(New TextBox() {txtAmount})
        atmManager.ActiveTextbox = txtAmount
        txtAmount.SelectAll()
    End Sub

    Private Sub atmManager_EnterChainEndReached(ByVal sender As Object, ByVal e As System.EventArgs) Handles atmManager.EnterChainEndReached
        ' A negative number passes this check, yet Value still returns 0 for it.
        If IsNumeric(txtAmount.Text) OrElse txtAmount.Text.Length = 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            txtAmount.BackColor = Color.Red
            Beep()
        End If
    End Sub
End Class
