' Shows a post-sale popup where the operator prints or e-mails receipts, and in cash-out use it
' also shows a title and an amount. On load it picks the visible button panel from configuration,
' enables second-printer buttons only when that printer exists, and stacks the controls with the
' nested layout engine. It then prints a serial receipt if enabled and starts an auto-close timer.
' Every print button goes through PrintReceipt, which picks a width and template, loads the sale
' on its own SQL connection, renders the lines and sends them to the chosen printer. Reprint is
' shared state: once a customer copy goes to a numbered printer, it becomes True for later copies.
Imports Valtatia.Logging
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports Valtatia.POS.ReceiptRendering
Imports GalneVan.LoyaltyApi

Public Class frmPopupReceipt

    ''' <summary>
    ''' Selects the receipt template: Serial uses the camera layout, Customer the customer layout,
    ''' Kitchen the kitchen layout.
    ''' </summary>
    Public Enum ReceiptFormatEnum
        Serial
        Customer
        Kitchen
    End Enum

    ''' <summary>
    ''' Selects the output device and, in PrintReceipt, where the line width comes from.
    ''' </summary>
    Private Enum ReceiptPrinterEnum
        Serial
        Printer1
        Printer2
    End Enum

    ''' <summary>
    ''' The sale is reloaded from the database by this ID on every print, and the ID is also passed
    ''' to the e-mail send.
    ''' </summary>
    Public Property SaleID As Long
    Public Property Title As String = String.Empty
    ''' <summary>
    ''' Only the sign picks the colour; the label always shows the magnitude.
    ''' </summary>
    Public Property Amount As Decimal = 0
    ''' <summary>
    ''' The caller sets the starting value; PrintReceipt sets it True after the first customer copy
    ''' to Printer1 or Printer2.
    ''' </summary>
    Public Property Reprint As Boolean = False

    ''' <summary>
    ''' Goes only to the numbered printers and to the e-mail send, never to the serial printer.
    ''' </summary>
    Public Property LoyaltyVoucher As LoyaltyAppVoucher
    ''' <summary>
    ''' Nothing means no gift card was used; PrintReceipt passes "has value" as a flag and the
    ''' value, or 0, as the balance.
    ''' </summary>
    Public Property GiftCardAmountRemaining As Decimal?

    ' The e-mail address to offer for receipt
    Public Property Email As String


    ''' <summary>
    ''' Builds the engine lazily on first use; the order of AddControlToStack calls is the
    ''' top-to-bottom order on screen, Fixed controls keep their height and Spring controls share
    ''' what is left.
    ''' </summary>
    Private ReadOnly Property MyLayout As VerticalLayoutEngine
        Get
            If m_vleLayout Is Nothing Then
                m_vleLayout = New VerticalLayoutEngine(Me)
                With m_vleLayout
                    .AddControlToStack(lblTitle, VerticalLayoutEngine.LayoutModeEnum.Fixed)
                    .AddControlToStack(lblAmount, VerticalLayoutEngine.LayoutModeEnum.Fixed)
                    .AddControlToStack(tlpReceipt1, VerticalLayoutEngine.LayoutModeEnum.Spring)
                    .AddControlToStack(tlpReceipt2, VerticalLayoutEngine.LayoutModeEnum.Spring)
                    .AddControlToStack(tlpReceipt3, VerticalLayoutEngine.LayoutModeEnum.Spring)
                    .AddControlToStack(butEmail, VerticalLayoutEngine.LayoutModeEnum.Spring)
                    .AddControlToStack(butClose, VerticalLayoutEngine.LayoutModeEnum.Fixed)
                End With
            End If
            Return m_vleLayout
        End Get
    End Property
    Private m_vleLayout As VerticalLayoutEngine




    Private Sub frmPopupReceipt_Load(sender As Object, e As EventArgs) Handles Me.Load
        g_objDisplayManager.CheckFormBounds(Me)

        ' An empty Title gives the plain print popup; any text switches to cash-out mode with the
        ' title label shown.
        If String.IsNullOrEmpty(Title) Then
            ' Standard usage
            Text = "Print Receipt"

            lblTitle.Visible = False
            lblAmount.Visible = False
        Else
            ' Cash Out
            Text = "Complete Sale"

            lblTitle.Visible = True
            lblTitle.Text = Title
            ' Zero hides the amount, positive shows it green, negative shows it red; for example
            ' -12.5 appears as 12.50 in currency format, in red.
            If Amount = 0 Then
                lblAmount.Visible = False
            ElseIf Amount > 0 Then
                lblAmount.Visible = True
                lblAmount.ForeColor = Color.FromArgb(0, 192, 0)
                lblAmount.Text = Math.Abs(Amount).ToString("C2")
            Else
                lblAmount.Visible = True
                lblAmount.ForeColor = Color.Red
                lblAmount.Text = Math.Abs(Amount).ToString("C2")
            End If
        End If

        ' Operator-choose mode shows the two multi-button panels and hides the single-button
        ' panel, and the other mode does the reverse.
        If Config.ReceiptLayoutOperatorChoose Then
            tlpReceipt1.Visible = False
            tlpReceipt2.Visible = True
            tlpReceipt3.Visible = True
        Else
            tlpReceipt1.Visible = True
            tlpReceipt2.Visible = False
            tlpReceipt3.Visible = False
        End If

        ' The e-mail button needs both the feature enabled and a non-empty address.
        butEmail.Visible = Config.EmailReceiptEnable AndAlso Not String.IsNullOrEmpty(Email)

        ' Without a second printer, the buttons that target Printer2 (Receipt1Print2,
        ' Receipt2Print2, Receipt2Print4) are disabled.
        If PosHardware.ReceiptPrinter2Available Then
            butReceipt1Print1.Enabled = True
            butReceipt1Print2.Enabled = True
            butReceipt2Print1.Enabled = True
            butReceipt2Print2.Enabled = True
            butReceipt2Print3.Enabled = True
            butReceipt2Print4.Enabled = True
        Else
            butReceipt1Print1.Enabled = True
            butReceipt1Print2.Enabled = False
            butReceipt2Print1.Enabled = True
            butReceipt2Print2.Enabled = False
            butReceipt2Print3.Enabled = True
            butReceipt2Print4.Enabled = False
        End If
        ' Must run after all visibility is set, because the engine skips hidden controls and they
        ' take no space.
        MyLayout.PerformLayout()

        ' Prints on every load with no button press, before the timeout starts.
        If Settings.SerialReceiptEnabled Then
            ' Print serial receipt
            PrintReceipt(ReceiptFormatEnum.Serial, ReceiptPrinterEnum.Serial)
        End If

        ' The setting is in seconds, so 5 gives 5000 ms; zero or less leaves the timer off and the
        ' popup stays until Close is pressed.
        If Config.ChangeDisplayTimeout > 0 Then
            timTimeout.Interval = Config.ChangeDisplayTimeout * 1000
            timTimeout.Enabled = True
        End If

        ' Add button text
        butReceipt1Print1.Text = Config.RecptButtonReceipt1Print1Text
        butReceipt1Print2.Text = Config.RecptButtonReceipt1Print2Text

        butReceipt2Print1.Text = Config.RecptButtonReceipt2Print1Text
        butReceipt2Print2.Text = Config.RecptButtonReceipt2Print2Text
        butReceipt2Print3.Text = Config.RecptButtonReceipt2Print3Text
        butReceipt2Print4.Text = Config.RecptButtonReceipt2Print4Text
    End Sub

    Private Sub frmPopupReceipt_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Re-stacks on every resize so the Spring panels fill the new height.
        MyLayout.PerformLayout()
    End Sub

    Private Sub butReceipt1Print1_Click(sender As Object, e As EventArgs) Handles butReceipt1Print1.Click
        ' Print customer copy on Receipt 1
        PrintReceipt(ReceiptFormatEnum.Customer, ReceiptPrinterEnum.Printer1)

        'Change button color to indicate reprint: even if ReceiptLayoutOperatorChoose is set FALSE ( single button )
        butReceipt1Print1.UseVisualStyleBackColor = False
        ' Visual styles would hide BackColor, so they are turned off first; the green only marks
        ' the button as already used.
        butReceipt1Print1.BackColor = Color.Green
    End Sub

    Private Sub butReceipt1Print2_Click(sender As Object, e As EventArgs) Handles butReceipt1Print2.Click
        ' Print Kitchen copy on Receipt 2
        PrintReceipt(ReceiptFormatEnum.Kitchen, ReceiptPrinterEnum.Printer2)

        'Change button color to indicate reprint
        butReceipt1Print2.UseVisualStyleBackColor = False
        butReceipt1Print2.BackColor = Color.Green
    End Sub

    Private Sub butReceipt2Print1_Click(sender As Object, e As EventArgs) Handles butReceipt2Print1.Click
        ' Print customer copy on Receipt 1
        PrintReceipt(ReceiptFormatEnum.Customer, ReceiptPrinterEnum.Printer1)

        'Change button color to indicate reprint
        butReceipt2Print1.UseVisualStyleBackColor = False
        butReceipt2Print1.BackColor = Color.Green
    End Sub

    Private Sub butReceipt2Print2_Click(sender As Object, e As EventArgs) Handles butReceipt2Print2.Click
        ' Print customer copy on Receipt 2
        PrintReceipt(ReceiptFormatEnum.Customer, ReceiptPrinterEnum.Printer2)

        'Change button color to indicate reprint
        butReceipt2Print2.UseVisualStyleBackColor = False
        butReceipt2Print2.BackColor = Color.Green
    End Sub

    Private Sub butReceipt2Print3_Click(sender As Object, e As EventArgs) Handles butReceipt2Print3.Click
        ' Print Kitchen copy on Receipt 1
        PrintReceipt(ReceiptFormatEnum.Kitchen, ReceiptPrinterEnum.Printer1)

        'Change button color to indicate reprint
        butReceipt2Print3.UseVisualStyleBackColor = False
        butReceipt2Print3.BackColor = Color.Green
    End Sub

    Private Sub butReceipt2Print4_Click(sender As Object, e As EventArgs) Handles butReceipt2Print4.Click
        ' Print Kitchen copy on Receipt 2
        PrintReceipt(ReceiptFormatEnum.Kitchen, ReceiptPrinterEnum.Printer2)

        'Change button color to indicate reprint
        butReceipt2Print4.UseVisualStyleBackColor = False
        butReceipt2Print4.BackColor = Color.Green
    End Sub

    ''' <summary>
    ''' The third argument is True until the button has turned green, so the first send passes True
    ''' and every later send passes False.
    ''' </summary>
    Private Sub butEmail_Click(sender As Object, e As EventArgs) Handles butEmail.Click
        ' Send E-Mail receipt
        BusinessLogic.EmailReceipt(SaleID, Email, (butEmail.BackColor <> Color.Green), LoyaltyVoucher, GiftCardAmountRemaining)

        ' Change button color to indicate reprint
        butEmail.UseVisualStyleBackColor = False
        ' This colour is also the state that the next click reads to decide the third argument
        ' above.
        butEmail.BackColor = Color.Green
    End Sub

    Private Sub butClose_Click(sender As Object, e As EventArgs) Handles butClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes the popup when the configured timeout elapses, whether or not anything was printed.
    ''' </summary>
    Private Sub timTimeout_Tick(sender As Object, e As EventArgs) Handles timTimeout.Tick
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shared by the automatic serial print and every print button; it returns without printing if
    ''' either enum value is unmatched.
    ''' </summary>
    Private Sub PrintReceipt(intTemplate As ReceiptFormatEnum, intPrinter As ReceiptPrinterEnum)
        Dim intWidth As Integer
        ' Width is in characters and comes from the target device, so the same template wraps
        ' differently on each printer.
        Select Case intPrinter
            Case ReceiptPrinterEnum.Serial
                intWidth = Settings.SerialReceiptWidth
            Case ReceiptPrinterEnum.Printer1
                intWidth = PosHardware.PrinterWidthChars1
            Case ReceiptPrinterEnum.Printer2
                intWidth = PosHardware.PrinterWidthChars2
            Case Else
                Exit Sub
        End Select

        Dim blnReprint As Boolean
        Dim strTemplate As String
        Select Case intTemplate
            Case ReceiptFormatEnum.Serial
                strTemplate = Config.ReceiptLayoutCamera
            Case ReceiptFormatEnum.Customer
                strTemplate = Config.ReceiptLayoutCustomer
                ' Only customer copies to numbered printers read and then set Reprint: with
                ' Reprint False, the first click renders an original, Reprint becomes True, and a
                ' second click renders a reprint. Serial and kitchen copies keep blnReprint False.
                If intPrinter <> ReceiptPrinterEnum.Serial Then
                    blnReprint = Reprint
                    Reprint = True
                End If
            Case ReceiptFormatEnum.Kitchen
                strTemplate = Config.ReceiptLayoutKitchen
            Case Else
                Exit Sub
        End Select

        Dim myLines As List(Of String)
        ' Each print opens its own connection and loads the sale fresh; Using disposes it even if
        ' loading or rendering throws, and nothing here catches that exception.
        Using sqlCon As New SqlConnection(g_strConnectionString)
            sqlCon.Open()
            ' The gift card flag and balance come from GiftCardAmountRemaining, so Nothing gives
            ' False and 0.
            Dim objS As Sale = Sale.Load(SaleID, sqlCon, Nothing)

            myLines = ReceiptProcessor.Process(
                New SaleReceiptData(sqlCon, objS, strTemplate, GiftCardAmountRemaining IsNot Nothing, GiftCardAmountRemaining.GetValueOrDefault()), sqlCon, strTemplate, intWidth, Config.WeightDecimalPlaces, blnReprint)
            sqlCon.Close()
        End Using

        ' Only the numbered printers get the loyalty voucher and this form as owner.
        Select Case intPrinter
            Case ReceiptPrinterEnum.Serial
                Call PosHardware.SerialReceiptPrint(myLines)
            Case ReceiptPrinterEnum.Printer1
                Call PosHardware.ReceiptPrint1(myLines, LoyaltyVoucher, Me)
            Case ReceiptPrinterEnum.Printer2
                Call PosHardware.ReceiptPrint2(myLines, LoyaltyVoucher, Me)
            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Stacks registered controls vertically in registration order, skipping hidden ones; Fixed
    ''' controls keep their height and visible Spring controls split the remaining height equally.
    ''' </summary>
    Private Class VerticalLayoutEngine

        Public Enum LayoutModeEnum
            Fixed
            Spring
        End Enum

        ''' <summary>
        ''' Applied once at the top and once at the bottom of the client area.
        ''' </summary>
        Private Const FORM_MARGIN As Integer = 9

        ''' <summary>
        ''' Tuples of control and mode; list order is stacking order.
        ''' </summary>
        Private m_lstControlStack As New List(Of (Control, LayoutModeEnum))
        Private m_fContainer As Form

        Public Sub New(fContainer As Form)
            m_fContainer = fContainer
        End Sub

        Public Sub AddControlToStack(cControl As Control, lmeMode As LayoutModeEnum)
            m_lstControlStack.Add((cControl, lmeMode))
        End Sub

        Public Sub PerformLayout()
            ' Example: client height 400 gives 382 available; if visible Fixed controls with
            ' margins total 120, two visible Springs get (382-120)/2 = 131 each, and a Spring with
            ' a vertical margin of 6 becomes 125 high.
            Dim intAvailableHeight As Integer = m_fContainer.ClientSize.Height - FORM_MARGIN * 2
            Dim intMinHeight As Integer = GetMinHeight()
            Dim intSpringCount As Integer = CountSpringControls()
            Dim sngSpringHeight As Single

            ' With no visible Spring controls the share stays 0.
            If intSpringCount > 0 Then
                sngSpringHeight = CSng((intAvailableHeight - intMinHeight) / intSpringCount)
            End If

            ' The running top is kept as Single and rounded only when assigned, so fractional
            ' Spring shares do not add up rounding drift.
            Dim sngTop As Single = FORM_MARGIN
            For Each cs In m_lstControlStack
                ' Hidden controls neither move nor advance the running top.
                If cs.Item1.Visible Then
                    Select Case cs.Item2
                        Case LayoutModeEnum.Fixed
                            cs.Item1.Top = CInt(Math.Round(sngTop) + cs.Item1.Margin.Top)
                            sngTop += cs.Item1.Height + cs.Item1.Margin.Vertical
                        Case LayoutModeEnum.Spring
                            cs.Item1.Top = CInt(Math.Round(sngTop) + cs.Item1.Margin.Top)
                            cs.Item1.Height = CInt(Math.Round(sngSpringHeight) - cs.Item1.Margin.Vertical)
                            sngTop += sngSpringHeight
                    End Select
                End If
            Next
        End Sub

        ''' <summary>
        ''' Counts height plus vertical margin, matching how far the Fixed case advances the running
        ''' top.
        ''' </summary>
        Private Function GetMinHeight() As Integer
            Return m_lstControlStack.Where(Function(cs) cs.Item1.Visible AndAlso cs.Item2 = LayoutModeEnum.Fixed).Sum(Function(cs) cs.Item1.Height + cs.Item1.Margin.Vertical)
        End Function

        Private Function CountSpringControls() As Integer
            ' Only visible Spring controls share the height, so hiding a panel gives its share to
            ' the others.
            Return m_lstControlStack.Where(Function(cs) cs.Item1.Visible AndAlso cs.Item2 = LayoutModeEnum.Spring).Count()
        End Function

    End Class

End Class
