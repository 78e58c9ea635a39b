' Edits the stored settings of one of two receipt printers, picked by PrinterIndex before the
' dialog is shown. On load the form fills the COM port list from the serial ports the system
' reports and binds the font size choices. It then copies that printer's saved settings into the
' controls. OK writes the controls back to the same settings slot and closes the dialog with an OK
' result. A PrinterIndex other than 0 or 1 matches no case, so no settings are read or written.
Imports System.IO.Ports
Imports Valtatia.POS.ReceiptRendering

Public Class frmConfigPrinterEvvazoRM5800

    ''' <summary>
    ''' Pairs a FontSize with the label shown in the font combo. The combo binds to the property
    ''' names "Value" and "Text", so renaming either property breaks the binding in
    ''' PopulateFontSizes.
    ''' </summary>
    Public Class FontSizeDisplay
        Private _Value As FontSize
        Private _Text As String

        Public ReadOnly Property Value As FontSize
            Get
                Return _Value
            End Get
        End Property

        Public ReadOnly Property Text As String
            Get
                Return _Text
            End Get
        End Property

        Public Sub New(ByVal fsValue As FontSize, ByVal strText As String)

            _Value = fsValue
            _Text = strText

        End Sub
    End Class

    ''' <summary>
    ''' Selects the settings slot: 0 is the first printer and 1 the second. It must be set before
    ''' the form loads, because the Load handler reads it.
    ''' </summary>
    Public Property PrinterIndex As Integer
    Private Sub frmConfigPrinterEvvazoRM5800_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
        ' Both lists are filled before LoadPrinter runs, because LoadPrinter sets the selections
        ' against what the combos already contain.
        PopulateComPorts()
        PopulateFontSizes()
        LoadPrinter()
    End Sub

    ''' <summary>
    ''' Settings are saved before DialogResult is set, because setting DialogResult on a modal form
    ''' closes it.
    ''' </summary>
    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        SavePrinter()
        Me.DialogResult = DialogResult.OK
    End Sub


    ''' <summary>
    ''' Clears the list first, so a repeated call adds no duplicates; the list stays empty when no
    ''' serial ports are present.
    ''' </summary>
    Private Sub PopulateComPorts()

        Dim strNames() As String
        strNames = SerialPort.GetPortNames()
        cmbComPort.Items.Clear()

        For Each strName As String In strNames
            cmbComPort.Items.Add(strName)
        Next

    End Sub

    Private Sub PopulateFontSizes()
        ' Each item's Value is the FontSize that gets stored, while Text is only what the user
        ' sees.
        Dim lstFontSizes As New System.ComponentModel.BindingList(Of FontSizeDisplay) From {
            New FontSizeDisplay(FontSize.Small, "Small (8 x 16)"),
            New FontSizeDisplay(FontSize.Medium, "Medium (12 x 24)"),
            New FontSizeDisplay(FontSize.Large, "Large (16 x 32)"),
            New FontSizeDisplay(FontSize.Huge, "Huge (24 x 48)"),
            New FontSizeDisplay(FontSize.Massive, "Massive (32 x 64)")
        }

        ' The member names are set before DataSource so the binding uses them from the start, and
        ' SelectedValue then yields a FontSize.
        cmbFontSize.ValueMember = "Value"
        cmbFontSize.DisplayMember = "Text"
        cmbFontSize.DataSource = lstFontSizes
    End Sub
    ''' <summary>
    ''' Copies one printer's saved values into the controls. A stored number outside a
    ''' NumericUpDown's Minimum to Maximum range makes the Value assignment throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub LoadPrinter()
        Select Case PrinterIndex
            Case 0
                cmbComPort.Text = Settings.PrinterRM5800Printer1ComPort
                nudCutDots.Value = Settings.PrinterRM5800Printer1CutDots
                nudWidthPixels.Value = Settings.PrinterRM5800Printer1WidthPixels
                nudLeftMarginPixels.Value = Settings.PrinterRM5800Printer1LeftMarginPixels
                nudRightMarginPixels.Value = Settings.PrinterRM5800Printer1RightMarginPixels
                nudCutDots.Value = Settings.PrinterRM5800Printer1CutDots
                cmbFontSize.SelectedValue = Settings.PrinterRM5800Printer1FontSize
                chkIgnorePaperType.Checked = Settings.PrinterRM5800Printer1IgnorePaperType
                chkEnableCutter.Checked = Settings.PrinterRM5800Printer1EnableCutter
            Case 1
                cmbComPort.Text = Settings.PrinterRM5800Printer2ComPort
                nudCutDots.Value = Settings.PrinterRM5800Printer2CutDots
                nudWidthPixels.Value = Settings.PrinterRM5800Printer2WidthPixels
                nudLeftMarginPixels.Value = Settings.PrinterRM5800Printer2LeftMarginPixels
                nudRightMarginPixels.Value = Settings.PrinterRM5800Printer2RightMarginPixels
                nudCutDots.Value = Settings.PrinterRM5800Printer2CutDots
                cmbFontSize.SelectedValue = Settings.PrinterRM5800Printer2FontSize
                chkIgnorePaperType.Checked = Settings.PrinterRM5800Printer2IgnorePaperType
                chkEnableCutter.Checked = Settings.PrinterRM5800Printer2EnableCutter
        End Select

    End Sub

    ''' <summary>
    ''' Mirrors LoadPrinter for the same slot. NumericUpDown values are Decimal and SelectedValue is
    ''' Object, so each is converted to the setting's type on assignment.
    ''' </summary>
    Private Sub SavePrinter()
        Select Case PrinterIndex
            Case 0
                Settings.PrinterRM5800Printer1ComPort = cmbComPort.Text
                Settings.PrinterRM5800Printer1CutDots = nudCutDots.Value
                Settings.PrinterRM5800Printer1WidthPixels = nudWidthPixels.Value
                Settings.PrinterRM5800Printer1LeftMarginPixels = nudLeftMarginPixels.Value
                Settings.PrinterRM5800Printer1RightMarginPixels = nudRightMarginPixels.Value
                Settings.PrinterRM5800Printer1CutDots = nudCutDots.Value
                Settings.PrinterRM5800Printer1FontSize = cmbFontSize.SelectedValue
                Settings.PrinterRM5800Printer1IgnorePaperType = chkIgnorePaperType.Checked
                Settings.PrinterRM5800Printer1EnableCutter = chkEnableCutter.Checked
            Case 1
                Settings.PrinterRM5800Printer2ComPort = cmbComPort.Text
                Settings.PrinterRM5800Printer2CutDots = nudCutDots.Value
                Settings.PrinterRM5800Printer2WidthPixels = nudWidthPixels.Value
                Settings.PrinterRM5800Printer2LeftMarginPixels = nudLeftMarginPixels.Value
                Settings.PrinterRM5800Printer2RightMarginPixels = nudRightMarginPixels.Value
                Settings.PrinterRM5800Printer2CutDots = nudCutDots.Value
                Settings.PrinterRM5800Printer2FontSize = cmbFontSize.SelectedValue
                Settings.PrinterRM5800Printer2IgnorePaperType = chkIgnorePaperType.Checked
                Settings.PrinterRM5800Printer2EnableCutter = chkEnableCutter.Checked
        End Select

    End Sub
End Class
