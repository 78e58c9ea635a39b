<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSecondaryComplete
    Inherits System.Windows.Forms.Form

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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblChange = New System.Windows.Forms.Label()
        Me.lblChangeLabel = New System.Windows.Forms.Label()
        Me.lblPaid = New System.Windows.Forms.Label()
        Me.lblPaidLabel = New System.Windows.Forms.Label()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.lblTotalLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblChange, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblChangeLabel, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPaid, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPaidLabel, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblTotal, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblTotalLabel, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 1, 6)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 8
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 88.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(984, 528)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'lblChange
        '
        Me.lblChange.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblChange.Font = New System.Drawing.Font("Microsoft Sans Serif", 48.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChange.Location = New System.Drawing.Point(495, 248)
        Me.lblChange.Margin = New System.Windows.Forms.Padding(3)
        Me.lblChange.Name = "lblChange"
        Me.lblChange.Size = New System.Drawing.Size(294, 82)
        Me.lblChange.TabIndex = 7
        Me.lblChange.Text = "$0.00"
        Me.lblChange.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblChangeLabel
        '
        Me.lblChangeLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblChangeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 48.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChangeLabel.Location = New System.Drawing.Point(195, 248)
        Me.lblChangeLabel.Margin = New System.Windows.Forms.Padding(3)
        Me.lblChangeLabel.Name = "lblChangeLabel"
        Me.lblChangeLabel.Size = New System.Drawing.Size(294, 82)
        Me.lblChangeLabel.TabIndex = 6
        Me.lblChangeLabel.Text = "Change:"
        Me.lblChangeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPaid
        '
        Me.lblPaid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPaid.Location = New System.Drawing.Point(495, 190)
        Me.lblPaid.Margin = New System.Windows.Forms.Padding(3)
        Me.lblPaid.Name = "lblPaid"
        Me.lblPaid.Size = New System.Drawing.Size(294, 42)
        Me.lblPaid.TabIndex = 3
        Me.lblPaid.Text = "$0.00"
        Me.lblPaid.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPaidLabel
        '
        Me.lblPaidLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPaidLabel.Location = New System.Drawing.Point(195, 190)
        Me.lblPaidLabel.Margin = New System.Windows.Forms.Padding(3)
        Me.lblPaidLabel.Name = "lblPaidLabel"
        Me.lblPaidLabel.Size = New System.Drawing.Size(294, 42)
        Me.lblPaidLabel.TabIndex = 2
        Me.lblPaidLabel.Text = "Paid:"
        Me.lblPaidLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTotal
        '
        Me.lblTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTotal.Location = New System.Drawing.Point(495, 142)
        Me.lblTotal.Margin = New System.Windows.Forms.Padding(3)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(294, 42)
        Me.lblTotal.TabIndex = 1
        Me.lblTotal.Text = "$0.00"
        Me.lblTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotalLabel
        '
        Me.lblTotalLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTotalLabel.Location = New System.Drawing.Point(195, 142)
        Me.lblTotalLabel.Margin = New System.Windows.Forms.Padding(3)
        Me.lblTotalLabel.Name = "lblTotalLabel"
        Me.lblTotalLabel.Size = New System.Drawing.Size(294, 42)
        Me.lblTotalLabel.TabIndex = 0
        Me.lblTotalLabel.Text = "Total:"
        Me.lblTotalLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.Label1, 2)
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(195, 353)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(594, 36)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Thank you."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmSecondaryComplete
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(984, 528)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSecondaryComplete"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents lblChange As Label
    Friend WithEvents lblChangeLabel As Label
    Friend WithEvents lblPaid As Label
    Friend WithEvents lblPaidLabel As Label
    Friend WithEvents lblTotal As Label
    Friend WithEvents lblTotalLabel As Label
    Friend WithEvents Label1 As Label
End Class
