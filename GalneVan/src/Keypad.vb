Public Class Keypad
    Inherits KeyInputBase

    Private m_blnHighlightEnter As Boolean = False

#Region "Properties"

    ''' <summary>
    ''' Gets/sets whether the enter button is enabled.
    ''' </summary>
    <ComponentModel.DefaultValue(True)>
    Public Overrides Property EnableEnter As Boolean
        Get
            ' No separate field is kept; the button's own Enabled state is the value, and it reads
            ' False while the keypad itself is disabled.
            Return butPickAmountEnter.Enabled
        End Get
        Set(value As Boolean)
            butPickAmountEnter.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets whether the clear button is enabled.
    ''' </summary>
    <ComponentModel.DefaultValue(True)>
    Public Overrides Property EnableClear As Boolean
        Get
            Return butPickAmountClear.Enabled
        End Get
        Set(value As Boolean)
            butPickAmountClear.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets whether the backspace button is enabled.
    ''' </summary>
    <ComponentModel.DefaultValue(True)>
    Public Overrides Property EnableBackspace As Boolean
        Get
            Return butPickAmountBack.Enabled
        End Get
        Set(value As Boolean)
            butPickAmountBack.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value indicating whether the Enter button should be highlighted to encourage a user to press it once all information has been inputted.
    ''' </summary>
    <ComponentModel.DefaultValue(False)>
    Public Overrides Property HighlightEnter As Boolean
        Get
            Return m_blnHighlightEnter
        End Get
        Set(value As Boolean)
            m_blnHighlightEnter = value
            If m_blnHighlightEnter Then
                ' Setting BackColor turns off the visual style background, which lets the green
                ' show.
                Me.butPickAmountEnter.BackColor = Color.LightGreen
            Else
                ' Switching back to the visual style drops the green without resetting BackColor.
                Me.butPickAmountEnter.UseVisualStyleBackColor = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets whether the decimal button is enabled.
    ''' </summary>
    <ComponentModel.DefaultValue(True)>
    Public Property EnableDecimal As Boolean
        Get
            Return butPickAmountDecimal.Enabled
        End Get
        Set(value As Boolean)
            butPickAmountDecimal.Enabled = value
        End Set
    End Property

#End Region

    Private Sub butPickAmountEnter_Click(sender As Object, e As EventArgs) Handles butPickAmountEnter.Click
        OnInputEnter()
    End Sub

    Private Sub butPickAmountClear_Click(sender As Object, e As EventArgs) Handles butPickAmountClear.Click
        OnInputClear()
    End Sub

    Private Sub butPickAmountBack_Click(sender As Object, e As EventArgs) Handles butPickAmountBack.Click
        OnInputBackspace()
    End Sub

    ''' <summary>
    ''' One handler serves all digit, double-zero and decimal keys.
    ''' </summary>
    Private Sub butKeypad_Click(sender As Object, e As EventArgs) Handles butPickAmount0.Click, butPickAmount00.Click, butPickAmount1.Click, butPickAmount2.Click, butPickAmount3.Click, butPickAmount4.Click, butPickAmount5.Click, butPickAmount6.Click, butPickAmount7.Click, butPickAmount8.Click, butPickAmount9.Click, butPickAmountDecimal.Click
        Dim button As Button = DirectCast(sender, Button)
        ' The button's caption is the text passed on, so "00" enters two zeros in one press and
        ' "." enters the decimal point; changing a caption changes what is entered.
        OnInput(button.Text)
    End Sub
End Class
