<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmConfigScaleSerial
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigScaleSerial))
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.chkXonXoff = New System.Windows.Forms.CheckBox()
        Me.chkDsrDtr = New System.Windows.Forms.CheckBox()
        Me.chkRtsCts = New System.Windows.Forms.CheckBox()
        Me.lblStopBitsLabel = New System.Windows.Forms.Label()
        Me.cmbStopBits = New System.Windows.Forms.ComboBox()
        Me.lblDataBitsLabel = New System.Windows.Forms.Label()
        Me.cmbDataBits = New System.Windows.Forms.ComboBox()
        Me.lblParityLabel = New System.Windows.Forms.Label()
        Me.cmbParity = New System.Windows.Forms.ComboBox()
        Me.lblBaudLabel = New System.Windows.Forms.Label()
        Me.cmbBaud = New System.Windows.Forms.ComboBox()
        Me.lblComPortLabel = New System.Windows.Forms.Label()
        Me.cmbComPort = New System.Windows.Forms.ComboBox()
        Me.lblLeading = New System.Windows.Forms.Label()
        Me.txtLeading = New System.Windows.Forms.TextBox()
        Me.txtTrailing = New System.Windows.Forms.TextBox()
        Me.lblTrailing = New System.Windows.Forms.Label()
        Me.txtEnquire = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.butTest = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.hdPre = New GalneVan.HexDisplay()
        Me.hdHeader = New GalneVan.HexDisplay()
        Me.hdBody = New GalneVan.HexDisplay()
        Me.hdFooter = New GalneVan.HexDisplay()
        Me.lblTestWeight = New System.Windows.Forms.Label()
        Me.lblTestSamples = New System.Windows.Forms.Label()
        Me.txtInit = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtTareCommand = New System.Windows.Forms.TextBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1.SuspendLayout
        Me.TabControl1.SuspendLayout
        Me.TabPage1.SuspendLayout
        Me.TabPage2.SuspendLayout
        Me.GroupBox2.SuspendLayout
        Me.GroupBox1.SuspendLayout
        Me.TabPage3.SuspendLayout
        Me.SuspendLayout
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.butOK.Location = New System.Drawing.Point(221, 412)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(138, 40)
        Me.butOK.TabIndex = 22
        Me.butOK.Text = "&OK"
        Me.butOK.UseVisualStyleBackColor = true
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(365, 412)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(138, 40)
        Me.butCancel.TabIndex = 23
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = true
        '
        'chkXonXoff
        '
        Me.chkXonXoff.AutoSize = true
        Me.chkXonXoff.Location = New System.Drawing.Point(121, 264)
        Me.chkXonXoff.Name = "chkXonXoff"
        Me.chkXonXoff.Size = New System.Drawing.Size(111, 28)
        Me.chkXonXoff.TabIndex = 12
        Me.chkXonXoff.Text = "XOn/XOff"
        Me.chkXonXoff.UseVisualStyleBackColor = true
        '
        'chkDsrDtr
        '
        Me.chkDsrDtr.AutoSize = true
        Me.chkDsrDtr.Location = New System.Drawing.Point(121, 230)
        Me.chkDsrDtr.Name = "chkDsrDtr"
        Me.chkDsrDtr.Size = New System.Drawing.Size(110, 28)
        Me.chkDsrDtr.TabIndex = 11
        Me.chkDsrDtr.Text = "DSR/DTR"
        Me.chkDsrDtr.UseVisualStyleBackColor = true
        '
        'chkRtsCts
        '
        Me.chkRtsCts.AutoSize = true
        Me.chkRtsCts.Location = New System.Drawing.Point(121, 196)
        Me.chkRtsCts.Name = "chkRtsCts"
        Me.chkRtsCts.Size = New System.Drawing.Size(108, 28)
        Me.chkRtsCts.TabIndex = 10
        Me.chkRtsCts.Text = "RTS/CTS"
        Me.chkRtsCts.UseVisualStyleBackColor = true
        '
        'lblStopBitsLabel
        '
        Me.lblStopBitsLabel.AutoSize = true
        Me.lblStopBitsLabel.Location = New System.Drawing.Point(6, 161)
        Me.lblStopBitsLabel.Name = "lblStopBitsLabel"
        Me.lblStopBitsLabel.Size = New System.Drawing.Size(87, 24)
        Me.lblStopBitsLabel.TabIndex = 8
        Me.lblStopBitsLabel.Text = "Stop Bits:"
        '
        'cmbStopBits
        '
        Me.cmbStopBits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmbStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStopBits.FormattingEnabled = true
        Me.cmbStopBits.Items.AddRange(New Object() {"None", "One", "OnePointFive", "Two"})
        Me.cmbStopBits.Location = New System.Drawing.Point(121, 158)
        Me.cmbStopBits.Name = "cmbStopBits"
        Me.cmbStopBits.Size = New System.Drawing.Size(359, 32)
        Me.cmbStopBits.TabIndex = 9
        '
        'lblDataBitsLabel
        '
        Me.lblDataBitsLabel.AutoSize = true
        Me.lblDataBitsLabel.Location = New System.Drawing.Point(6, 123)
        Me.lblDataBitsLabel.Name = "lblDataBitsLabel"
        Me.lblDataBitsLabel.Size = New System.Drawing.Size(86, 24)
        Me.lblDataBitsLabel.TabIndex = 6
        Me.lblDataBitsLabel.Text = "Data Bits:"
        '
        'cmbDataBits
        '
        Me.cmbDataBits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmbDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataBits.FormattingEnabled = true
        Me.cmbDataBits.Items.AddRange(New Object() {"5", "6", "7", "8"})
        Me.cmbDataBits.Location = New System.Drawing.Point(121, 120)
        Me.cmbDataBits.Name = "cmbDataBits"
        Me.cmbDataBits.Size = New System.Drawing.Size(359, 32)
        Me.cmbDataBits.TabIndex = 7
        '
        'lblParityLabel
        '
        Me.lblParityLabel.AutoSize = true
        Me.lblParityLabel.Location = New System.Drawing.Point(6, 85)
        Me.lblParityLabel.Name = "lblParityLabel"
        Me.lblParityLabel.Size = New System.Drawing.Size(60, 24)
        Me.lblParityLabel.TabIndex = 4
        Me.lblParityLabel.Text = "Parity:"
        '
        'cmbParity
        '
        Me.cmbParity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmbParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbParity.FormattingEnabled = true
        Me.cmbParity.Items.AddRange(New Object() {"None", "Odd", "Even", "Mark", "Space"})
        Me.cmbParity.Location = New System.Drawing.Point(121, 82)
        Me.cmbParity.Name = "cmbParity"
        Me.cmbParity.Size = New System.Drawing.Size(359, 32)
        Me.cmbParity.TabIndex = 5
        '
        'lblBaudLabel
        '
        Me.lblBaudLabel.AutoSize = true
        Me.lblBaudLabel.Location = New System.Drawing.Point(6, 47)
        Me.lblBaudLabel.Name = "lblBaudLabel"
        Me.lblBaudLabel.Size = New System.Drawing.Size(109, 24)
        Me.lblBaudLabel.TabIndex = 2
        Me.lblBaudLabel.Text = "BAUD Rate:"
        '
        'cmbBaud
        '
        Me.cmbBaud.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmbBaud.FormattingEnabled = true
        Me.cmbBaud.Items.AddRange(New Object() {"110", "300", "600", "1200", "2400", "4800", "9600", "14400", "19200", "28800", "38400", "56000", "57600", "115200"})
        Me.cmbBaud.Location = New System.Drawing.Point(121, 44)
        Me.cmbBaud.Name = "cmbBaud"
        Me.cmbBaud.Size = New System.Drawing.Size(359, 32)
        Me.cmbBaud.TabIndex = 3
        '
        'lblComPortLabel
        '
        Me.lblComPortLabel.AutoSize = true
        Me.lblComPortLabel.Location = New System.Drawing.Point(6, 9)
        Me.lblComPortLabel.Name = "lblComPortLabel"
        Me.lblComPortLabel.Size = New System.Drawing.Size(100, 24)
        Me.lblComPortLabel.TabIndex = 0
        Me.lblComPortLabel.Text = "Serial Port:"
        '
        'cmbComPort
        '
        Me.cmbComPort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmbComPort.FormattingEnabled = true
        Me.cmbComPort.Location = New System.Drawing.Point(121, 6)
        Me.cmbComPort.Name = "cmbComPort"
        Me.cmbComPort.Size = New System.Drawing.Size(359, 32)
        Me.cmbComPort.TabIndex = 1
        '
        'lblLeading
        '
        Me.lblLeading.AutoSize = true
        Me.lblLeading.Location = New System.Drawing.Point(6, 31)
        Me.lblLeading.Name = "lblLeading"
        Me.lblLeading.Size = New System.Drawing.Size(83, 24)
        Me.lblLeading.TabIndex = 4
        Me.lblLeading.Text = "Leading:"
        '
        'txtLeading
        '
        Me.txtLeading.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.txtLeading.Location = New System.Drawing.Point(95, 28)
        Me.txtLeading.Name = "txtLeading"
        Me.txtLeading.Size = New System.Drawing.Size(370, 29)
        Me.txtLeading.TabIndex = 5
        '
        'txtTrailing
        '
        Me.txtTrailing.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.txtTrailing.Location = New System.Drawing.Point(95, 63)
        Me.txtTrailing.Name = "txtTrailing"
        Me.txtTrailing.Size = New System.Drawing.Size(370, 29)
        Me.txtTrailing.TabIndex = 7
        '
        'lblTrailing
        '
        Me.lblTrailing.AutoSize = true
        Me.lblTrailing.Location = New System.Drawing.Point(6, 66)
        Me.lblTrailing.Name = "lblTrailing"
        Me.lblTrailing.Size = New System.Drawing.Size(77, 24)
        Me.lblTrailing.TabIndex = 6
        Me.lblTrailing.Text = "Trailing:"
        '
        'txtEnquire
        '
        Me.txtEnquire.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.txtEnquire.Location = New System.Drawing.Point(95, 63)
        Me.txtEnquire.Name = "txtEnquire"
        Me.txtEnquire.Size = New System.Drawing.Size(370, 29)
        Me.txtEnquire.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(6, 66)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 24)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Enquire:"
        '
        'butTest
        '
        Me.butTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.butTest.Location = New System.Drawing.Point(342, 300)
        Me.butTest.Name = "butTest"
        Me.butTest.Size = New System.Drawing.Size(138, 40)
        Me.butTest.TabIndex = 3
        Me.butTest.Text = "Start &Test"
        Me.butTest.UseVisualStyleBackColor = true
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.hdPre, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.hdHeader, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.hdBody, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.hdFooter, 0, 7)
        Me.TableLayoutPanel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 36)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 8
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(471, 258)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label5.Location = New System.Drawing.Point(3, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(95, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Discarded Data"
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label4.Location = New System.Drawing.Point(3, 192)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Trailing"
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Leading"
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 128)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Body"
        '
        'hdPre
        '
        Me.hdPre.Dock = System.Windows.Forms.DockStyle.Fill
        Me.hdPre.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.hdPre.Location = New System.Drawing.Point(3, 16)
        Me.hdPre.Name = "hdPre"
        Me.hdPre.Size = New System.Drawing.Size(465, 45)
        Me.hdPre.TabIndex = 1
        Me.hdPre.Text = "HexDisplay1"
        '
        'hdHeader
        '
        Me.hdHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.hdHeader.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.hdHeader.Location = New System.Drawing.Point(3, 80)
        Me.hdHeader.Name = "hdHeader"
        Me.hdHeader.Size = New System.Drawing.Size(465, 45)
        Me.hdHeader.TabIndex = 3
        Me.hdHeader.Text = "HexDisplay2"
        '
        'hdBody
        '
        Me.hdBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.hdBody.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.hdBody.Location = New System.Drawing.Point(3, 144)
        Me.hdBody.Name = "hdBody"
        Me.hdBody.Size = New System.Drawing.Size(465, 45)
        Me.hdBody.TabIndex = 5
        Me.hdBody.Text = "HexDisplay3"
        '
        'hdFooter
        '
        Me.hdFooter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.hdFooter.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.hdFooter.Location = New System.Drawing.Point(3, 208)
        Me.hdFooter.Name = "hdFooter"
        Me.hdFooter.Size = New System.Drawing.Size(465, 47)
        Me.hdFooter.TabIndex = 7
        Me.hdFooter.Text = "HexDisplay4"
        '
        'lblTestWeight
        '
        Me.lblTestWeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.lblTestWeight.AutoSize = true
        Me.lblTestWeight.Location = New System.Drawing.Point(6, 308)
        Me.lblTestWeight.Name = "lblTestWeight"
        Me.lblTestWeight.Size = New System.Drawing.Size(114, 24)
        Me.lblTestWeight.TabIndex = 2
        Me.lblTestWeight.Text = "Weight: ? kg"
        '
        'lblTestSamples
        '
        Me.lblTestSamples.AutoSize = true
        Me.lblTestSamples.Location = New System.Drawing.Point(6, 3)
        Me.lblTestSamples.Name = "lblTestSamples"
        Me.lblTestSamples.Size = New System.Drawing.Size(103, 24)
        Me.lblTestSamples.TabIndex = 0
        Me.lblTestSamples.Text = "Samples: 0"
        '
        'txtInit
        '
        Me.txtInit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.txtInit.Location = New System.Drawing.Point(95, 28)
        Me.txtInit.Name = "txtInit"
        Me.txtInit.Size = New System.Drawing.Size(370, 29)
        Me.txtInit.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = true
        Me.Label6.Location = New System.Drawing.Point(6, 31)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 24)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Init:"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(491, 394)
        Me.TabControl1.TabIndex = 24
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.cmbComPort)
        Me.TabPage1.Controls.Add(Me.lblComPortLabel)
        Me.TabPage1.Controls.Add(Me.cmbBaud)
        Me.TabPage1.Controls.Add(Me.lblBaudLabel)
        Me.TabPage1.Controls.Add(Me.cmbParity)
        Me.TabPage1.Controls.Add(Me.lblParityLabel)
        Me.TabPage1.Controls.Add(Me.cmbDataBits)
        Me.TabPage1.Controls.Add(Me.lblDataBitsLabel)
        Me.TabPage1.Controls.Add(Me.cmbStopBits)
        Me.TabPage1.Controls.Add(Me.lblStopBitsLabel)
        Me.TabPage1.Controls.Add(Me.chkXonXoff)
        Me.TabPage1.Controls.Add(Me.chkRtsCts)
        Me.TabPage1.Controls.Add(Me.chkDsrDtr)
        Me.TabPage1.Location = New System.Drawing.Point(4, 33)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(483, 357)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Connection"
        Me.TabPage1.UseVisualStyleBackColor = true
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 33)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(483, 357)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Protocol"
        Me.TabPage2.UseVisualStyleBackColor = true
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.txtLeading)
        Me.GroupBox2.Controls.Add(Me.txtTrailing)
        Me.GroupBox2.Controls.Add(Me.lblTrailing)
        Me.GroupBox2.Controls.Add(Me.lblLeading)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 240)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(471, 100)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = false
        Me.GroupBox2.Text = "Data Format"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtTareCommand)
        Me.GroupBox1.Controls.Add(Me.txtInit)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtEnquire)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(471, 228)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "Commands"
        '
        'Label7
        '
        Me.Label7.AutoSize = true
        Me.Label7.Location = New System.Drawing.Point(6, 101)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 24)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Tare:"
        '
        'txtTareCommand
        '
        Me.txtTareCommand.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.txtTareCommand.Location = New System.Drawing.Point(95, 98)
        Me.txtTareCommand.Name = "txtTareCommand"
        Me.txtTareCommand.Size = New System.Drawing.Size(370, 29)
        Me.txtTareCommand.TabIndex = 5
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.TableLayoutPanel1)
        Me.TabPage3.Controls.Add(Me.lblTestSamples)
        Me.TabPage3.Controls.Add(Me.lblTestWeight)
        Me.TabPage3.Controls.Add(Me.butTest)
        Me.TabPage3.Location = New System.Drawing.Point(4, 33)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(483, 357)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Testing"
        Me.TabPage3.UseVisualStyleBackColor = true
        '
        'frmConfigScaleSerial
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(515, 464)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "frmConfigScale"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Scale Configuration"
        Me.TableLayoutPanel1.ResumeLayout(false)
        Me.TableLayoutPanel1.PerformLayout
        Me.TabControl1.ResumeLayout(false)
        Me.TabPage1.ResumeLayout(false)
        Me.TabPage1.PerformLayout
        Me.TabPage2.ResumeLayout(false)
        Me.GroupBox2.ResumeLayout(false)
        Me.GroupBox2.PerformLayout
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.TabPage3.ResumeLayout(false)
        Me.TabPage3.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents chkXonXoff As System.Windows.Forms.CheckBox
    Friend WithEvents chkDsrDtr As System.Windows.Forms.CheckBox
    Friend WithEvents chkRtsCts As System.Windows.Forms.CheckBox
    Friend WithEvents lblStopBitsLabel As System.Windows.Forms.Label
    Friend WithEvents cmbStopBits As System.Windows.Forms.ComboBox
    Friend WithEvents lblDataBitsLabel As System.Windows.Forms.Label
    Friend WithEvents cmbDataBits As System.Windows.Forms.ComboBox
    Friend WithEvents lblParityLabel As System.Windows.Forms.Label
    Friend WithEvents cmbParity As System.Windows.Forms.ComboBox
    Friend WithEvents lblBaudLabel As System.Windows.Forms.Label
    Friend WithEvents cmbBaud As System.Windows.Forms.ComboBox
    Friend WithEvents lblComPortLabel As System.Windows.Forms.Label
    Friend WithEvents cmbComPort As System.Windows.Forms.ComboBox
    Friend WithEvents lblLeading As System.Windows.Forms.Label
    Friend WithEvents txtLeading As System.Windows.Forms.TextBox
    Friend WithEvents txtTrailing As System.Windows.Forms.TextBox
    Friend WithEvents lblTrailing As System.Windows.Forms.Label
    Friend WithEvents txtEnquire As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents butTest As System.Windows.Forms.Button
    Friend WithEvents lblTestSamples As System.Windows.Forms.Label
    Friend WithEvents lblTestWeight As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents hdPre As GalneVan.HexDisplay
    Friend WithEvents hdHeader As GalneVan.HexDisplay
    Friend WithEvents hdBody As GalneVan.HexDisplay
    Friend WithEvents hdFooter As GalneVan.HexDisplay
    Friend WithEvents txtInit As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtTareCommand As System.Windows.Forms.TextBox
End Class
