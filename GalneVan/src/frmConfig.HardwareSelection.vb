' Fills the hardware combo boxes with OPOS devices reported by the POS library plus a disabled
' entry, fills the label printer combo with either installed Windows printers or serial port
' names, and binds the scale mode combo to an enum. Hardware choices are HardwareSelection
' objects: Match finds the saved setting by name or logical name, and Name is the value written
' back, so LoadHardware can only select items already added to a combo. Serial receipt settings
' are copied field by field between the controls and Settings in LoadSerialReceipt and
' SaveSerialReceipt, and each name must match across the two.
Imports Microsoft.PointOfService
Imports Valtatia.Logging
Imports System.Threading.Thread
Imports System.IO.Ports
Imports System.Net.Sockets

Partial Public Class frmConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Puts the disabled entry first, then one entry per device holding its service object name and
    ''' logical names; a Nothing collection leaves only the disabled entry.
    ''' </summary>
    Private Sub PopulateHardwareCombo(ByVal cmbComboBox As ComboBox, ByVal dcDevices As DeviceCollection)
        Try
            cmbComboBox.Items.Clear()

            ' Add disabled selection
            cmbComboBox.Items.Add(New DisabledHardwareSelection())

            If (dcDevices IsNot Nothing) Then
                For Each objDeviceEntry In dcDevices
                    cmbComboBox.Items.Add(New OposHardwareSelection(objDeviceEntry.ServiceObjectName, objDeviceEntry.LogicalNames))
                Next
            End If
        Catch ex As Exception
            ' Any failure disables the combo instead of propagating, and entries added before the
            ' failure stay in the list.
            cmbComboBox.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Both printer fillers replace the same combo's items, so whichever runs last decides the list
    ''' that LoadPrinters searches.
    ''' </summary>
    Private Sub PopulatePrintersWindows()
        cmbBarTenderPrinter.Items.Clear()
        cmbBarTenderPrinter.Items.Add("(default)")
        ' Holds installed Windows printer names here, or serial port names in
        ' PopulatePrintersSerial.
        For Each strPrinterName As String In Printing.PrinterSettings.InstalledPrinters
            cmbBarTenderPrinter.Items.Add(strPrinterName)
        Next

    End Sub

    Private Sub PopulatePrintersSerial()
        cmbBarTenderPrinter.Items.Clear()
        cmbBarTenderPrinter.Items.Add("(default)")
        For Each strPort In SerialPort.GetPortNames()
            cmbBarTenderPrinter.Items.Add(strPort)
        Next
    End Sub

    ''' <summary>
    ''' Pairs names with values by index, which lines up because Enum.GetNames and Enum.GetValues
    ''' both return members ordered by value.
    ''' </summary>
    Private Sub PopulateScaleModes()
        Dim lstScaleModes As New List(Of KeyValuePair(Of String, clsSettings.ScaleModeEnum))
        Dim astrScaleModeNames() As String = [Enum].GetNames(GetType(clsSettings.ScaleModeEnum))
        Dim arScaleModeValues() As clsSettings.ScaleModeEnum = [Enum].GetValues(GetType(clsSettings.ScaleModeEnum))
        For nIndex As Integer = 0 To astrScaleModeNames.Length - 1
            lstScaleModes.Add(New KeyValuePair(Of String, clsSettings.ScaleModeEnum)(astrScaleModeNames(nIndex), arScaleModeValues(nIndex)))
        Next

        ' With Key as display and Value as value member, the combo shows the enum name and
        ' SelectedValue yields the enum value.
        cmbScaleMode.DataSource = lstScaleModes
        cmbScaleMode.ValueMember = "Value"
        cmbScaleMode.DisplayMember = "Key"
    End Sub

    ''' <summary>
    ''' Uses an exact string match against the saved printer; if nothing matches, the current
    ''' selection is left as it was.
    ''' </summary>
    Private Sub LoadPrinters()
        For Each item As String In cmbBarTenderPrinter.Items
            If item = Settings.LabelPrintingPrinter Then
                cmbBarTenderPrinter.SelectedItem = item
                Exit Sub
            End If
        Next
    End Sub

    Private Sub LoadHardware()
        Using tmpTrace As New TraceObject()

            SetHardwareSelection(cmbHardwareScanner1, Settings.DeviceScanner1)
            SetHardwareSelection(cmbHardwareScanner2, Settings.DeviceScanner2)
            SetHardwareSelection(cmbHardwarePrinter1, Settings.DevicePrinter)
            SetHardwareSelection(cmbHardwarePrinter2, Settings.DevicePrinter2)
            SetHardwareSelection(cmbHardwareCashDrawer, Settings.DeviceCashDrawer)
            SetHardwareSelection(cmbHardwareLineDisplay, Settings.DeviceLineDisplay)
            SetHardwareSelection(cmbHardwareScale, Settings.DeviceScale)
        End Using
    End Sub

    ''' <summary>
    ''' Selects the first item whose Match succeeds, so each item must be a HardwareSelection or the
    ''' loop cast fails.
    ''' </summary>
    Private Sub SetHardwareSelection(ByVal cmbComboBox As ComboBox, ByVal strDeviceName As String)
        For Each item As HardwareSelection In cmbComboBox.Items
            ' Since Name is the service object name, a saved logical name such as "Scanner1"
            ' selects its device, but SaveHardware then stores the service object name instead.
            If (item.Match(strDeviceName)) Then
                cmbComboBox.SelectedItem = item
                Exit For
            End If
        Next

        ' If no selection was made, default back to disabled
        If (cmbComboBox.SelectedItem Is Nothing) Then
            For Each item As HardwareSelection In cmbComboBox.Items
                If (TypeOf item Is DisabledHardwareSelection) Then
                    cmbComboBox.SelectedItem = item
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub PopulateComPorts()
        cmbSerialReceiptComPort.Items.Clear()
        For Each strPort In SerialPort.GetPortNames()
            cmbSerialReceiptComPort.Items.Add(strPort)
        Next
    End Sub

    ''' <summary>
    ''' Stores each selection's Name, which is an empty string for the disabled entry; a combo with
    ''' no selection makes CType return Nothing and the Name access throws.
    ''' </summary>
    Private Sub SaveHardware()
        'control scan input
        Settings.DeviceScanner1 = CType(cmbHardwareScanner1.SelectedItem, HardwareSelection).Name
        Settings.DeviceScanner2 = CType(cmbHardwareScanner2.SelectedItem, HardwareSelection).Name

        'control printer
        Settings.DevicePrinter = CType(cmbHardwarePrinter1.SelectedItem, HardwareSelection).Name
        Settings.DevicePrinter2 = CType(cmbHardwarePrinter2.SelectedItem, HardwareSelection).Name

        'control drawer
        Settings.DeviceCashDrawer = CType(cmbHardwareCashDrawer.SelectedItem, HardwareSelection).Name

        'control line display
        Settings.DeviceLineDisplay = CType(cmbHardwareLineDisplay.SelectedItem, HardwareSelection).Name

        'control scale
        Settings.DeviceScale = CType(cmbHardwareScale.SelectedItem, HardwareSelection).Name
    End Sub

    Private Sub LoadSerialReceipt()
        ' Treats the saved method as a position in the combo's items; a value outside the item
        ' range throws ArgumentOutOfRangeException.
        cmbCameraReceiptMethod.SelectedIndex = Settings.SerialReceiptMethod
        chkSerialReceiptEnable.Checked = Settings.SerialReceiptEnabled
        ' Setting Text rather than SelectedItem keeps a saved port shown even when it is absent
        ' from the list PopulateComPorts built.
        cmbSerialReceiptComPort.Text = Settings.SerialReceiptComPort
        cmbSerialReceiptBaud.Text = Settings.SerialReceiptBaudRate
        ' Enum ToString gives the member name, which Enum.Parse in SaveSerialReceipt turns back
        ' into the value.
        cmbSerialReceiptParity.Text = Settings.SerialReceiptParity.ToString
        cmbSerialReceiptDataBits.Text = Settings.SerialReceiptDataBits
        cmbSerialReceiptStopBits.Text = Settings.SerialReceiptStopBits.ToString
        chkSerialReceiptRtsCts.Checked = Settings.SerialReceiptRtsCts
        chkSerialReceiptDsrDtr.Checked = Settings.SerialReceiptDsrDtr
        chkSerialReceiptXonXoff.Checked = Settings.SerialReceiptXonXoff
        txtSerialReceiptTcpHost.Text = Settings.SerialReceiptTcpHost
        ' NumericUpDown throws ArgumentOutOfRangeException if the saved port lies outside its
        ' Minimum and Maximum.
        nudSerialReceiptTcpPort.Value = Settings.SerialReceiptTcpPort
        txtSerialReceiptTcpLineStartTag.Text = Settings.SerialReceiptTcpLineStartTag
        txtSerialReceiptTcpLineBreakTag.Text = Settings.SerialReceiptTcpLineBreakTag
        txtSerialReceiptTcpLineEndTag.Text = Settings.SerialReceiptTcpLineEndTag
    End Sub

    Private Sub SaveSerialReceipt()
        Settings.SerialReceiptMethod = cmbCameraReceiptMethod.SelectedIndex
        Settings.SerialReceiptEnabled = chkSerialReceiptEnable.Checked
        Settings.SerialReceiptComPort = cmbSerialReceiptComPort.Text
        Settings.SerialReceiptBaudRate = cmbSerialReceiptBaud.Text
        ' Enum.Parse accepts a member name or a numeric string and throws ArgumentException on
        ' other text, which aborts the remaining assignments.
        Settings.SerialReceiptParity = CType([Enum].Parse(GetType(Parity), cmbSerialReceiptParity.Text), Parity)
        Settings.SerialReceiptDataBits = cmbSerialReceiptDataBits.Text
        Settings.SerialReceiptStopBits = CType([Enum].Parse(GetType(StopBits), cmbSerialReceiptStopBits.Text), StopBits)
        Settings.SerialReceiptRtsCts = chkSerialReceiptRtsCts.Checked
        Settings.SerialReceiptDsrDtr = chkSerialReceiptDsrDtr.Checked
        Settings.SerialReceiptXonXoff = chkSerialReceiptXonXoff.Checked
        Settings.SerialReceiptTcpHost = txtSerialReceiptTcpHost.Text
        Settings.SerialReceiptTcpPort = nudSerialReceiptTcpPort.Value
        Settings.SerialReceiptTcpLineStartTag = txtSerialReceiptTcpLineStartTag.Text
        Settings.SerialReceiptTcpLineBreakTag = txtSerialReceiptTcpLineBreakTag.Text
        Settings.SerialReceiptTcpLineEndTag = txtSerialReceiptTcpLineEndTag.Text
    End Sub

    ''' <summary>
    ''' Couples the value saved in Settings (Name) with the text the combo shows (ToString) and the
    ''' lookup used when loading (Match).
    ''' </summary>
    Private MustInherit Class HardwareSelection
        Private ReadOnly m_strBaseName As String
        Private ReadOnly m_lstLogicalNames As New List(Of String)

        Public Sub New(ByVal strBaseName As String, ByVal astrLogicalNames As String())
            Using tmpTrace As New TraceObject()
                m_strBaseName = strBaseName
                ' AddRange throws ArgumentNullException if the array is Nothing, so subclasses
                ' pass an empty array when there are no logical names.
                m_lstLogicalNames.AddRange(astrLogicalNames)
            End Using
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_strBaseName
            End Get
        End Property

        Public Function Match(ByVal strName As String) As Boolean
            Using tmpTrace As New TraceObject()
                ' In Visual Basic, comparing a string with "=" treats Nothing as equal to an empty
                ' string, so the disabled entry's empty name also matches a missing setting;
                ' logical names are checked with List.Contains, which is case-sensitive.
                Return m_strBaseName = strName OrElse m_lstLogicalNames.Contains(strName)
            End Using
        End Function

        Public Overrides Function ToString() As String
            Using tmpTrace As New TraceObject()
                If (m_lstLogicalNames.Count > 0) Then
                    ' A device named "SO" with logical names "A" and "B" is shown as "SO (A, B)".
                    Return m_strBaseName & " (" & String.Join(", ", m_lstLogicalNames.ToArray()) & ")"
                Else
                    Return m_strBaseName
                End If
            End Using
        End Function
    End Class

    ''' <summary>
    ''' An empty name makes saving write an empty string, which Match maps back to this entry on the
    ''' next load.
    ''' </summary>
    Private Class DisabledHardwareSelection
        Inherits HardwareSelection
        Public Sub New()
            MyBase.New("", New String() {})
        End Sub

        Public Overrides Function ToString() As String
            Return "(disabled)"
        End Function
    End Class

    Private Class OposHardwareSelection
        Inherits HardwareSelection
        Public Sub New(ByVal strBaseName As String, ByVal astrLogicalNames As String())
            MyBase.New(strBaseName, astrLogicalNames)
        End Sub
    End Class

    ''' <summary>
    ''' Fixed entries like this have no logical names, so Match succeeds only on their exact name,
    ''' and that name is also what the combo shows.
    ''' </summary>
    Private Class InternalHardwareSelection
        Inherits HardwareSelection
        Public Sub New()
            MyBase.New("Internal Serial Driver", New String() {})
        End Sub

        Public Overrides Function ToString() As String
            Return "Internal Serial Driver"
        End Function
    End Class

    Private Class EvvazoIclHardwareSelection
        Inherits HardwareSelection
        Public Sub New()
            MyBase.New("Evvazo ICL", New String() {})
        End Sub

        Public Overrides Function ToString() As String
            Return "Evvazo ICL"
        End Function
    End Class

    Private Class EvvazoRM5800HardwareSelection
        Inherits HardwareSelection
        Public Sub New()
            MyBase.New("Evvazo RM5800", New String() {})
        End Sub

        Public Overrides Function ToString() As String
            Return "Evvazo RM5800"
        End Function
    End Class

    Private Class EvvazoRM5800OverlayHardwareSelection
        Inherits HardwareSelection
        Public Sub New()
            MyBase.New("Evvazo RM5800 Overlay", New String() {})
        End Sub

        Public Overrides Function ToString() As String
            Return "Evvazo RM5800 Overlay"
        End Function
    End Class

    Private Class ValtatiaHardwareInterfaceHardwareSelection
        Inherits HardwareSelection
        Public Sub New()
            MyBase.New("Valtatia Hardware Interface", New String() {})
        End Sub

        Public Overrides Function ToString() As String
            Return "Valtatia Hardware Interface"
        End Function
    End Class

    Private Class WindowsRawHardwareSelection
        Inherits HardwareSelection
        Public Sub New()
            MyBase.New("Windows Printer Raw", New String() {})
        End Sub

        Public Overrides Function ToString() As String
            Return "Windows Printer Raw"
        End Function
    End Class

    Private Class SimulatorSelection
        Inherits HardwareSelection
        Public Sub New()
            MyBase.New("Simulator", New String() {})
        End Sub
        ''' <summary>
        ''' Allows a simulator entry under any name, shown exactly as that name.
        ''' </summary>
        Public Sub New(strName As String)
            MyBase.New(strName, New String() {})

        End Sub
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

End Class
