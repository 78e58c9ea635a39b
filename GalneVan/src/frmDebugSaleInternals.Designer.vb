<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDebugSaleInternals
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
        Me.scSplit = New System.Windows.Forms.SplitContainer()
        Me.pgSale = New System.Windows.Forms.PropertyGrid()
        Me.dgvLines = New System.Windows.Forms.DataGridView()
        CType(Me.scSplit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scSplit.Panel1.SuspendLayout()
        Me.scSplit.Panel2.SuspendLayout()
        Me.scSplit.SuspendLayout()
        CType(Me.dgvLines, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'scSplit
        '
        Me.scSplit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scSplit.Location = New System.Drawing.Point(0, 0)
        Me.scSplit.Name = "scSplit"
        Me.scSplit.Panel1.Controls.Add(Me.pgSale)
        Me.scSplit.Panel2.Controls.Add(Me.dgvLines)
        Me.scSplit.Size = New System.Drawing.Size(984, 561)
        Me.scSplit.SplitterDistance = 328
        Me.scSplit.TabIndex = 0
        '
        'pgSale
        '
        Me.pgSale.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgSale.Location = New System.Drawing.Point(0, 0)
        Me.pgSale.Name = "pgSale"
        Me.pgSale.Size = New System.Drawing.Size(328, 561)
        Me.pgSale.TabIndex = 0
        '
        'dgvLines
        '
        Me.dgvLines.AllowUserToAddRows = False
        Me.dgvLines.AllowUserToDeleteRows = False
        Me.dgvLines.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvLines.Location = New System.Drawing.Point(0, 0)
        Me.dgvLines.Name = "dgvLines"
        Me.dgvLines.ReadOnly = True
        Me.dgvLines.Size = New System.Drawing.Size(652, 561)
        Me.dgvLines.TabIndex = 0
        '
        'frmDebugSaleInternals
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(984, 561)
        Me.Controls.Add(Me.scSplit)
        Me.Name = "frmDebugSaleInternals"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sale Internals"
        Me.scSplit.Panel1.ResumeLayout(False)
        Me.scSplit.Panel2.ResumeLayout(False)
        CType(Me.scSplit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scSplit.ResumeLayout(False)
        CType(Me.dgvLines, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents scSplit As SplitContainer
    Friend WithEvents pgSale As PropertyGrid
    Friend WithEvents dgvLines As DataGridView
End Class
