''' <summary>
''' Asks for a postcode and closes with OK only when the text is exactly four digits. When
''' IsRequired is False, empty text is also accepted. atmManager drives input and signals Enter at
''' the end of its chain, which triggers validation. Invalid input turns the box red and beeps.
''' </summary>
Public Class frmPopupPostcode

    ''' <summary>
    ''' The anchored pattern accepts "2000" but rejects "200", "20000" and any letters or spaces.
    ''' </summary>
    Dim m_rPostCodeValidate As New System.Text.RegularExpressions.Regex("^[0-9]{4}$")

    Public Property Postcode As String
        Get
            Return txtPostcode.Text
        End Get
        Set(value As String)
            txtPostcode.Text = value
            ' Selecting the text means the first keystroke replaces the preset value.
            txtPostcode.SelectAll()
        End Set
    End Property

    Public Property IsRequired As Boolean

    Private Sub frmPopupPostcode_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
        ' The textbox is enrolled and made active so that atmManager's EnterChainEndReached event
        ' reaches the handler below.
        atmManager.EnrolledTextboxes.AddRange(New TextBox() {txtPostcode})
        atmManager.ActiveTextbox = txtPostcode
        Me.ActiveControl = txtPostcode
        txtPostcode.SelectAll()
    End Sub

    Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached
        If IsRequired = True Then
            If m_rPostCodeValidate.IsMatch(txtPostcode.Text) = True Then
                Me.DialogResult = DialogResult.OK
            Else
                txtPostcode.BackColor = Color.Red
                Beep()
            End If
        ElseIf IsRequired = False Then
            If txtPostcode.Text.Length = 0 OrElse m_rPostCodeValidate.IsMatch(txtPostcode.Text) Then
                Me.DialogResult = DialogResult.OK
            Else
                txtPostcode.BackColor = Color.Red
                Beep()
            End If
        End If
    End Sub

End Class
