' Lets the user mark down one transaction line through a single txtAmount box, by entering a new
' line price, a new price per item or per kilo, or a percentage. The caller sets
' OriginalPricePerLineIncTax, Quantity, Weight and WeightBased before showing the form. Load seeds
' a stored value for each mode from those inputs and selects line price mode. The radio buttons
' choose which stored value txtAmount shows, and ValidateInput parses the box back into the active
' mode's value on accept. The caller then reads PricePerLineIncTax, which is computed from the
' stored values rather than from the text.
Imports System.Globalization

Public Class frmPopupMarkdownMultiMode
    ' Note: Rate markdown is not available, as the rate is not a property on transaction lines.

    ' Input from invoking controller
    Public Property OriginalPricePerLineIncTax As Decimal

    ''' <summary>
    ''' Divides the line price into the per-item price when WeightBased is False; the default of 1
    ''' makes the item price equal the line price.
    ''' </summary>
    Public Property Quantity As Decimal = 1D
    ''' <summary>
    ''' Plays the same role as Quantity for the per-kilo price when WeightBased is True; with the
    ''' default 0, the per-kilo price starts at 0.
    ''' </summary>
    Public Property Weight As Decimal = 0D
    Public Property WeightBased As Boolean = False

    ' Output to invoking controller
    Public ReadOnly Property PricePerLineIncTax As Decimal
        Get
            Dim decPriceIncTax As Decimal

            ' Reads only the stored mode values, so it reflects what was typed in txtAmount only
            ' after ValidateInput has succeeded.
            If IsLinePrice Then
                decPriceIncTax = DiscountLinePrice.RoundMoneyToWholeCents

            ElseIf IsItemPrice Then
                If WeightBased Then
                    ' The product is rounded to cents, as in the other modes, e.g. 3.00 × 0.375 =
                    ' 1.125 gives 1.13.
                    decPriceIncTax = (DiscountItemPrice * Weight).RoundMoneyToWholeCents
                Else
                    ' With quantity 3 and a line of 10.00, the unrounded item price 3.333... times
                    ' 3 gives 9.999..., which rounds back to 10.00.
                    decPriceIncTax = (DiscountItemPrice * Quantity).RoundMoneyToWholeCents
                End If

            ElseIf IsPercentage Then
                ' DiscountPercentage is the share of the original price that is kept, so 20.00
                ' with a stored 75 gives 15.00.
                decPriceIncTax = (OriginalPricePerLineIncTax * (DiscountPercentage / 100)).RoundMoneyToWholeCents

            Else ' Default to set price
                ' Reached only when no radio button is checked, and it leaves the original price
                ' unchanged.
                decPriceIncTax = OriginalPricePerLineIncTax.RoundMoneyToWholeCents
            End If

            Return decPriceIncTax
        End Get
    End Property

    ' Internal members
    Private Property IsLinePrice As Boolean
        Get
            Return rbLinePrice.Checked
        End Get
        Set(value As Boolean)
            ' Each setter writes all three buttons, so setting True leaves exactly one checked;
            ' checking a button raises its CheckedChanged handler, which refreshes txtAmount.
            rbLinePrice.Checked = value
            rbItemPrice.Checked = Not value
            rbPercentage.Checked = Not value
        End Set
    End Property

    Private Property IsItemPrice As Boolean
        Get
            Return rbItemPrice.Checked
        End Get
        Set(value As Boolean)
            rbLinePrice.Checked = Not value
            rbItemPrice.Checked = value
            rbPercentage.Checked = Not value
        End Set
    End Property

    Private Property IsPercentage As Boolean
        Get
            Return rbPercentage.Checked
        End Get
        Set(value As Boolean)
            rbLinePrice.Checked = Not value
            rbItemPrice.Checked = Not value
            rbPercentage.Checked = value
        End Set
    End Property

    Private Property DiscountLinePrice As Decimal
        Get
            Return m_decDiscountLinePrice
        End Get
        Set(value As Decimal)
            m_decDiscountLinePrice = value
            ' A value for an inactive mode is only stored, and its CheckedChanged handler shows it
            ' once that mode is selected.
            If IsLinePrice Then
                ' When multiple modes are active, use checks to limit the scope of UI changes
                txtAmount.Text = m_decDiscountLinePrice.ToString("N2")
                atmManager.SetErrorState(txtAmount, False)
            End If
        End Set
    End Property
    Dim m_decDiscountLinePrice As Decimal

    Private Property DiscountItemPrice As Decimal
        Get
            Return m_decDiscountItemPrice
        End Get
        Set(value As Decimal)
            m_decDiscountItemPrice = value
            If IsItemPrice Then
                ' When multiple modes are active, use checks to limit the scope of UI changes
                txtAmount.Text = m_decDiscountItemPrice.ToString("N2")
                atmManager.SetErrorState(txtAmount, False)
            End If
        End Set
    End Property
    Dim m_decDiscountItemPrice As Decimal

    Private Property DiscountPercentage As Decimal
        Get
            Return m_decDiscountPercentage
        End Get
        Set(value As Decimal)
            m_decDiscountPercentage = value
            If IsPercentage Then
                ' When multiple modes are active, use checks to limit the scope of UI changes
                If Config.MarkdownPercentageMethod = PercentageMarkdownTypeEnum.PercentageOff Then
                    ' Under PercentageOff the stored value is shown as it is; otherwise the box
                    ' shows 100 minus it, so a stored 75 shows 25%.
                    txtAmount.Text = m_decDiscountPercentage.ToString("0.##") & "%"
                Else
                    txtAmount.Text = (100D - m_decDiscountPercentage).ToString("0.##") & "%"
                End If
                atmManager.SetErrorState(txtAmount, False)
            End If
        End Set
    End Property
    Dim m_decDiscountPercentage As Decimal

    Private Sub rbLinePrice_CheckedChanged(sender As Object, e As EventArgs) Handles rbLinePrice.CheckedChanged
        ' The button being unchecked also raises CheckedChanged, and it is ignored here so that
        ' only the newly checked mode repaints the box.
        If rbLinePrice.Checked Then
            txtAmount.Text = DiscountLinePrice.ToString("N2")
            atmManager.SetErrorState(txtAmount, False)
            ' The box is focused and fully selected so that the next typed value replaces the
            ' shown one.
            txtAmount.Focus()
            txtAmount.SelectAll()
        End If
    End Sub

    Private Sub rbItemPrice_CheckedChanged(sender As Object, e As EventArgs) Handles rbItemPrice.CheckedChanged
        If rbItemPrice.Checked Then
            txtAmount.Text = DiscountItemPrice.ToString("N2")
            atmManager.SetErrorState(txtAmount, False)
            txtAmount.Focus()
            txtAmount.SelectAll()
        End If
    End Sub

    Private Sub rbPercentage_CheckedChanged(sender As Object, e As EventArgs) Handles rbPercentage.CheckedChanged
        If rbPercentage.Checked Then
            If Config.MarkdownPercentageMethod = PercentageMarkdownTypeEnum.PercentageOff Then
                txtAmount.Text = DiscountPercentage.ToString("0.##") & "%"
            Else
                txtAmount.Text = (100D - DiscountPercentage).ToString("0.##") & "%"
            End If
            atmManager.SetErrorState(txtAmount, False)
            txtAmount.Focus()
            txtAmount.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' The Boolean from Decimal.TryParse is returned as a Decimal, and callers test it in an If,
    ''' where a nonzero value counts as success and 0 as failure. Empty text returns 0 and fails
    ''' without parsing. Currency style with no provider accepts the current culture's currency
    ''' symbol and group separators.
    ''' </summary>
    Private Function TryParsePrice(strValue As String, ByRef decValue As Decimal) As Decimal
        If strValue.Length > 0 Then
            Return Decimal.TryParse(txtAmount.Text, NumberStyles.Currency, Nothing, decValue)
        Else
            Return 0D
        End If
    End Function

    Private Function TryParsePercentage(strValue As String, ByRef decValue As Decimal) As Decimal
        ' Only leading whitespace and trailing percent signs and spaces are stripped, so "25 %"
        ' parses as 25 while " %" becomes empty and fails.
        strValue = strValue.TrimStart().TrimEnd("%"c, " "c) ' Ignore % sign for numeric parsing
        If strValue.Length > 0 Then
            Return Decimal.TryParse(strValue, NumberStyles.Any, Nothing, decValue) ' Allow symbols e.g. %
        Else
            Return 0D
        End If
    End Function

    ''' <summary>
    ''' On success the parsed value is rounded to two places and stored through the active mode's
    ''' setter, which rewrites txtAmount in its standard format. On failure the box is flagged, a
    ''' beep sounds, and False keeps the dialog open.
    ''' </summary>
    Private Function ValidateInput() As Boolean
        Dim decParsedValue As Decimal

        If IsLinePrice Then
            If TryParsePrice(txtAmount.Text, decParsedValue) Then
                DiscountLinePrice = Math.Round(decParsedValue, 2)
                atmManager.SetErrorState(txtAmount, False)
                Return True
            Else
                atmManager.SetErrorState(txtAmount, True)
                Beep()
                Return False
            End If
        ElseIf IsItemPrice Then
            If TryParsePrice(txtAmount.Text, decParsedValue) Then
                ' The price accepted as shown keeps its unrounded value.
                If txtAmount.Text <> DiscountItemPrice.ToString("N2") Then DiscountItemPrice = Math.Round(decParsedValue, 2)
                atmManager.SetErrorState(txtAmount, False)
                Return True
            Else
                atmManager.SetErrorState(txtAmount, True)
                Beep()
                Return False
            End If
        Else
            If TryParsePercentage(txtAmount.Text, decParsedValue) Then
                If Config.MarkdownPercentageMethod = PercentageMarkdownTypeEnum.PercentageOff Then
                    DiscountPercentage = Math.Round(decParsedValue, 2)
                Else
                    ' Outside PercentageOff the typed value is converted to the kept share, so
                    ' typing 25 stores 75 and prices the line at 75% of the original.
                    DiscountPercentage = 100D - Math.Round(decParsedValue, 2)
                End If
                atmManager.SetErrorState(txtAmount, False)
                Return True
            Else
                atmManager.SetErrorState(txtAmount, True)
                Beep()
                Return False
            End If
        End If
    End Function

    Private Sub frmPopupMarkdownMultiMode_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Initialize Display
        g_objDisplayManager.CheckFormBounds(Me)

        ' This must run before the Discount setters below, since each one updates txtAmount only
        ' while its own mode is active; checking line price first makes the DiscountLinePrice
        ' setter show the original price.
        IsLinePrice = True

        ' Initialise values according to line type
        DiscountLinePrice = OriginalPricePerLineIncTax
        If WeightBased Then
            ' The item price button's caption follows the line type, while the stored item price
            ' is divided by Weight or by Quantity to match.
            rbItemPrice.Text = "Price Kilo"
            If Weight <> 0 Then
                ' The result is kept unrounded, so that accepted as shown it gives the line price
                ' back: 10.00 / 3 shows 3.33 and gives 10.00, not 9.99. A zero weight or quantity
                ' gives 0 instead of dividing by zero.
                DiscountItemPrice = (OriginalPricePerLineIncTax / Weight)
            Else
                DiscountItemPrice = 0
            End If
        Else
            rbItemPrice.Text = "Price Each"
            If Quantity <> 0 Then
                DiscountItemPrice = (OriginalPricePerLineIncTax / Quantity)
            Else
                DiscountItemPrice = 0
            End If
        End If
        DiscountPercentage = 100  ' Which is 0% of percentage markdown - due to function of radio button combined with rounding

        ' Initialise Markdown UI
        atmManager.EnrolledTextboxes.AddRange({txtAmount})
        ' txtAmount is enrolled with atmManager and made its active box, and atmManager's
        ' EnterChainEndReached event, handled below, accepts the dialog.
        atmManager.ActiveTextbox = txtAmount
        txtAmount.Focus()
        txtAmount.SelectAll()
    End Sub

    Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached
        ' Setting DialogResult on the modal form closes it; when validation fails, the form stays
        ' open for correction.
        If ValidateInput() Then
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub butAccept_Click(sender As Object, e As EventArgs) Handles butAccept.Click
        ' The button follows the same acceptance path as the enter chain, so both routes validate
        ' before the form closes.
        If ValidateInput() Then
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

End Class
