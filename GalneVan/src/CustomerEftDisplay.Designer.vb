<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomerEftDisplay
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
    Me.AutoSizeLabel1 = New GalneVan.AutoSizeLabel()
    Me.aslMessage = New GalneVan.AutoSizeLabel()
    Me.AutoSizeLabel2 = New GalneVan.AutoSizeLabel()
    Me.AutoSizeLabel3 = New GalneVan.AutoSizeLabel()
    Me.aslSaleTotal = New GalneVan.AutoSizeLabel()
    Me.aslCashOut = New GalneVan.AutoSizeLabel()
    Me.TableLayoutPanel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'TableLayoutPanel1
    '
    Me.TableLayoutPanel1.ColumnCount = 2
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel1.Controls.Add(Me.AutoSizeLabel1, 0, 0)
    Me.TableLayoutPanel1.Controls.Add(Me.aslMessage, 0, 3)
    Me.TableLayoutPanel1.Controls.Add(Me.AutoSizeLabel2, 0, 1)
    Me.TableLayoutPanel1.Controls.Add(Me.AutoSizeLabel3, 0, 2)
    Me.TableLayoutPanel1.Controls.Add(Me.aslSaleTotal, 1, 1)
    Me.TableLayoutPanel1.Controls.Add(Me.aslCashOut, 1, 2)
    Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    Me.TableLayoutPanel1.RowCount = 4
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
    Me.TableLayoutPanel1.Size = New System.Drawing.Size(790, 473)
    Me.TableLayoutPanel1.TabIndex = 0
    '
    'AutoSizeLabel1
    '
    Me.TableLayoutPanel1.SetColumnSpan(Me.AutoSizeLabel1, 2)
    Me.AutoSizeLabel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.AutoSizeLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.AutoSizeLabel1.Location = New System.Drawing.Point(3, 3)
    Me.AutoSizeLabel1.Name = "AutoSizeLabel1"
    Me.AutoSizeLabel1.Size = New System.Drawing.Size(784, 88)
    Me.AutoSizeLabel1.TabIndex = 0
    Me.AutoSizeLabel1.Text = "EFTPOS"
    '
    'aslMessage
    '
    Me.TableLayoutPanel1.SetColumnSpan(Me.aslMessage, 2)
    Me.aslMessage.Dock = System.Windows.Forms.DockStyle.Fill
    Me.aslMessage.Location = New System.Drawing.Point(3, 285)
    Me.aslMessage.Name = "aslMessage"
    Me.aslMessage.Size = New System.Drawing.Size(784, 185)
    Me.aslMessage.TabIndex = 1
    Me.aslMessage.Text = "EFT Message"
    '
    'AutoSizeLabel2
    '
    Me.AutoSizeLabel2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.AutoSizeLabel2.Location = New System.Drawing.Point(3, 97)
    Me.AutoSizeLabel2.Name = "AutoSizeLabel2"
    Me.AutoSizeLabel2.Size = New System.Drawing.Size(389, 88)
    Me.AutoSizeLabel2.TabIndex = 2
    Me.AutoSizeLabel2.Text = "EFT Amount:"
    Me.AutoSizeLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'AutoSizeLabel3
    '
    Me.AutoSizeLabel3.Dock = System.Windows.Forms.DockStyle.Fill
    Me.AutoSizeLabel3.Location = New System.Drawing.Point(3, 191)
    Me.AutoSizeLabel3.Name = "AutoSizeLabel3"
    Me.AutoSizeLabel3.Size = New System.Drawing.Size(389, 88)
    Me.AutoSizeLabel3.TabIndex = 3
    Me.AutoSizeLabel3.Text = "Cash Out:"
    Me.AutoSizeLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'aslSaleTotal
    '
    Me.aslSaleTotal.Dock = System.Windows.Forms.DockStyle.Fill
    Me.aslSaleTotal.Location = New System.Drawing.Point(398, 97)
    Me.aslSaleTotal.Name = "aslSaleTotal"
    Me.aslSaleTotal.Size = New System.Drawing.Size(389, 88)
    Me.aslSaleTotal.TabIndex = 4
    Me.aslSaleTotal.Text = "$0.00"
    Me.aslSaleTotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'aslCashOut
    '
    Me.aslCashOut.Dock = System.Windows.Forms.DockStyle.Fill
    Me.aslCashOut.Location = New System.Drawing.Point(398, 191)
    Me.aslCashOut.Name = "aslCashOut"
    Me.aslCashOut.Size = New System.Drawing.Size(389, 88)
    Me.aslCashOut.TabIndex = 5
    Me.aslCashOut.Text = "$0.00"
    Me.aslCashOut.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'CustomerEftDisplay
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Controls.Add(Me.TableLayoutPanel1)
    Me.Name = "CustomerEftDisplay"
    Me.Size = New System.Drawing.Size(790, 473)
    Me.TableLayoutPanel1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents AutoSizeLabel1 As GalneVan.AutoSizeLabel
  Friend WithEvents aslMessage As GalneVan.AutoSizeLabel
  Friend WithEvents AutoSizeLabel2 As GalneVan.AutoSizeLabel
  Friend WithEvents AutoSizeLabel3 As GalneVan.AutoSizeLabel
  Friend WithEvents aslSaleTotal As GalneVan.AutoSizeLabel
  Friend WithEvents aslCashOut As GalneVan.AutoSizeLabel

End Class
