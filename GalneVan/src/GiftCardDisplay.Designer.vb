<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GiftCardDisplay
    Inherits System.Windows.Forms.UserControl

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New GalneVan.RoundedTableLayoutPanel()
        Me.aslGiftCardCode = New GalneVan.AutoSizeLabel()
        Me.aslGiftCardExpiry = New GalneVan.AutoSizeLabel()
        Me.AutoSizeLabel3 = New GalneVan.AutoSizeLabel()
        Me.aslGiftCardBalance = New GalneVan.AutoSizeLabel()
        Me.pbCardBalance = New System.Windows.Forms.PictureBox()
        Me.pbCardExpiry = New System.Windows.Forms.PictureBox()
        Me.pbCardExpiryStatus = New System.Windows.Forms.PictureBox()
        Me.pbCardStatus = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblCardStatus = New System.Windows.Forms.Label()
        Me.lblCardBalance = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCardExpiry = New System.Windows.Forms.Label()
        Me.lblCardExpiryStatus = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.pbCardBalance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbCardExpiry, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbCardExpiryStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbCardStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.TableLayoutPanel1.BorderThickness = 3.0!
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.aslGiftCardCode, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.aslGiftCardExpiry, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.AutoSizeLabel3, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.aslGiftCardBalance, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 292)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(6)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Radius = 30
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 38.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 17.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(396, 207)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'aslGiftCardCode
        '
        Me.aslGiftCardCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.aslGiftCardCode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.aslGiftCardCode.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.aslGiftCardCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.aslGiftCardCode.Location = New System.Drawing.Point(6, 124)
        Me.aslGiftCardCode.Margin = New System.Windows.Forms.Padding(6)
        Me.aslGiftCardCode.Name = "aslGiftCardCode"
        Me.aslGiftCardCode.Size = New System.Drawing.Size(384, 25)
        Me.aslGiftCardCode.TabIndex = 0
        Me.aslGiftCardCode.Text = "GC1234123412341234"
        Me.aslGiftCardCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'aslGiftCardExpiry
        '
        Me.aslGiftCardExpiry.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.aslGiftCardExpiry.Dock = System.Windows.Forms.DockStyle.Fill
        Me.aslGiftCardExpiry.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.aslGiftCardExpiry.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.aslGiftCardExpiry.Location = New System.Drawing.Point(6, 179)
        Me.aslGiftCardExpiry.Margin = New System.Windows.Forms.Padding(6)
        Me.aslGiftCardExpiry.Name = "aslGiftCardExpiry"
        Me.aslGiftCardExpiry.Size = New System.Drawing.Size(384, 22)
        Me.aslGiftCardExpiry.TabIndex = 1
        Me.aslGiftCardExpiry.Text = "Expires: 01/01/0101"
        Me.aslGiftCardExpiry.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AutoSizeLabel3
        '
        Me.AutoSizeLabel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.AutoSizeLabel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AutoSizeLabel3.ForeColor = System.Drawing.Color.White
        Me.AutoSizeLabel3.Location = New System.Drawing.Point(6, 6)
        Me.AutoSizeLabel3.Margin = New System.Windows.Forms.Padding(6)
        Me.AutoSizeLabel3.Name = "AutoSizeLabel3"
        Me.AutoSizeLabel3.Size = New System.Drawing.Size(384, 59)
        Me.AutoSizeLabel3.TabIndex = 2
        Me.AutoSizeLabel3.Text = "Gift Card"
        '
        'aslGiftCardBalance
        '
        Me.aslGiftCardBalance.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.aslGiftCardBalance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.aslGiftCardBalance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.aslGiftCardBalance.ForeColor = System.Drawing.Color.White
        Me.aslGiftCardBalance.Location = New System.Drawing.Point(6, 77)
        Me.aslGiftCardBalance.Margin = New System.Windows.Forms.Padding(6)
        Me.aslGiftCardBalance.Name = "aslGiftCardBalance"
        Me.aslGiftCardBalance.Size = New System.Drawing.Size(384, 35)
        Me.aslGiftCardBalance.TabIndex = 3
        Me.aslGiftCardBalance.Text = "$100.00"
        Me.aslGiftCardBalance.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pbCardBalance
        '
        Me.pbCardBalance.Image = My.Resources.TransactionSuccess
        Me.pbCardBalance.Location = New System.Drawing.Point(0, 48)
        Me.pbCardBalance.Margin = New System.Windows.Forms.Padding(0)
        Me.pbCardBalance.Name = "pbCardBalance"
        Me.pbCardBalance.Size = New System.Drawing.Size(48, 48)
        Me.pbCardBalance.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbCardBalance.TabIndex = 6
        Me.pbCardBalance.TabStop = False
        '
        'pbCardExpiry
        '
        Me.pbCardExpiry.Image = My.Resources.TransactionSuccess
        Me.pbCardExpiry.Location = New System.Drawing.Point(0, 96)
        Me.pbCardExpiry.Margin = New System.Windows.Forms.Padding(0)
        Me.pbCardExpiry.Name = "pbCardExpiry"
        Me.pbCardExpiry.Size = New System.Drawing.Size(48, 48)
        Me.pbCardExpiry.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbCardExpiry.TabIndex = 6
        Me.pbCardExpiry.TabStop = False
        '
        'pbCardExpiryStatus
        '
        Me.pbCardExpiryStatus.Image = My.Resources.WarningIcon
        Me.pbCardExpiryStatus.Location = New System.Drawing.Point(0, 144)
        Me.pbCardExpiryStatus.Margin = New System.Windows.Forms.Padding(0)
        Me.pbCardExpiryStatus.Name = "pbCardExpiryStatus"
        Me.pbCardExpiryStatus.Size = New System.Drawing.Size(48, 48)
        Me.pbCardExpiryStatus.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbCardExpiryStatus.TabIndex = 6
        Me.pbCardExpiryStatus.TabStop = False
        '
        'pbCardStatus
        '
        Me.pbCardStatus.Image = My.Resources.TransactionSuccess
        Me.pbCardStatus.Location = New System.Drawing.Point(0, 0)
        Me.pbCardStatus.Margin = New System.Windows.Forms.Padding(0)
        Me.pbCardStatus.Name = "pbCardStatus"
        Me.pbCardStatus.Size = New System.Drawing.Size(48, 48)
        Me.pbCardStatus.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbCardStatus.TabIndex = 4
        Me.pbCardStatus.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(54, 61)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6, 13, 6, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(127, 24)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Card balance:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(54, 109)
        Me.Label3.Margin = New System.Windows.Forms.Padding(6, 13, 6, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(111, 24)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Card expiry:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(54, 157)
        Me.Label4.Margin = New System.Windows.Forms.Padding(6, 13, 6, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(123, 24)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Expiry Status:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(54, 13)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 13, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 24)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Card Status:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCardStatus
        '
        Me.lblCardStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCardStatus.Location = New System.Drawing.Point(193, 0)
        Me.lblCardStatus.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblCardStatus.Name = "lblCardStatus"
        Me.lblCardStatus.Size = New System.Drawing.Size(197, 48)
        Me.lblCardStatus.TabIndex = 7
        Me.lblCardStatus.Text = "Active"
        Me.lblCardStatus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCardBalance
        '
        Me.lblCardBalance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCardBalance.Location = New System.Drawing.Point(193, 48)
        Me.lblCardBalance.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblCardBalance.Name = "lblCardBalance"
        Me.lblCardBalance.Size = New System.Drawing.Size(197, 48)
        Me.lblCardBalance.TabIndex = 8
        Me.lblCardBalance.Text = "$100.00"
        Me.lblCardBalance.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.lblCardBalance, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblCardStatus, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label4, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.Label3, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.pbCardStatus, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.pbCardExpiryStatus, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.pbCardExpiry, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.pbCardBalance, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblCardExpiry, 2, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lblCardExpiryStatus, 2, 3)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 5
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(396, 292)
        Me.TableLayoutPanel2.TabIndex = 5
        '
        'lblCardExpiry
        '
        Me.lblCardExpiry.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCardExpiry.Location = New System.Drawing.Point(193, 96)
        Me.lblCardExpiry.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblCardExpiry.Name = "lblCardExpiry"
        Me.lblCardExpiry.Size = New System.Drawing.Size(197, 48)
        Me.lblCardExpiry.TabIndex = 9
        Me.lblCardExpiry.Text = "Wed, 13 Dec 2024"
        Me.lblCardExpiry.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCardExpiryStatus
        '
        Me.lblCardExpiryStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCardExpiryStatus.Location = New System.Drawing.Point(193, 144)
        Me.lblCardExpiryStatus.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblCardExpiryStatus.Name = "lblCardExpiryStatus"
        Me.lblCardExpiryStatus.Size = New System.Drawing.Size(197, 48)
        Me.lblCardExpiryStatus.TabIndex = 10
        Me.lblCardExpiryStatus.Text = "Expires in 123 days"
        Me.lblCardExpiryStatus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GiftCardDisplay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.Name = "GiftCardDisplay"
        Me.Size = New System.Drawing.Size(396, 499)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.pbCardBalance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbCardExpiry, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbCardExpiryStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbCardStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As RoundedTableLayoutPanel
    Friend WithEvents aslGiftCardCode As AutoSizeLabel
    Friend WithEvents aslGiftCardExpiry As AutoSizeLabel
    Friend WithEvents AutoSizeLabel3 As AutoSizeLabel
    Friend WithEvents aslGiftCardBalance As AutoSizeLabel
    Friend WithEvents pbCardBalance As PictureBox
    Friend WithEvents pbCardExpiry As PictureBox
    Friend WithEvents pbCardExpiryStatus As PictureBox
    Friend WithEvents pbCardStatus As PictureBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents lblCardStatus As Label
    Friend WithEvents lblCardBalance As Label
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents lblCardExpiry As Label
    Friend WithEvents lblCardExpiryStatus As Label
End Class
