<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProductTypeFilterEditor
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProductTypeFilterEditor))
        Me.ilTypes = New System.Windows.Forms.ImageList(Me.components)
        Me.butOk = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.clbTypes = New System.Windows.Forms.CheckedListBox()
        Me.SuspendLayout()
        '
        'ilTypes
        '
        Me.ilTypes.ImageStream = CType(resources.GetObject("ilTypes.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilTypes.TransparentColor = System.Drawing.Color.Transparent
        Me.ilTypes.Images.SetKeyName(0, "Boolean")
        Me.ilTypes.Images.SetKeyName(1, "Decimal")
        Me.ilTypes.Images.SetKeyName(2, "Integer")
        Me.ilTypes.Images.SetKeyName(3, "String")
        '
        'butOk
        '
        Me.butOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOk.Location = New System.Drawing.Point(197, 369)
        Me.butOk.Name = "butOk"
        Me.butOk.Size = New System.Drawing.Size(75, 23)
        Me.butOk.TabIndex = 6
        Me.butOk.Text = "&OK"
        Me.butOk.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.Location = New System.Drawing.Point(278, 369)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.TabIndex = 7
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'clbTypes
        '
        Me.clbTypes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.clbTypes.CheckOnClick = True
        Me.clbTypes.FormattingEnabled = True
        Me.clbTypes.IntegralHeight = False
        Me.clbTypes.Location = New System.Drawing.Point(12, 12)
        Me.clbTypes.Name = "clbTypes"
        Me.clbTypes.Size = New System.Drawing.Size(341, 351)
        Me.clbTypes.TabIndex = 8
        '
        'frmProductTypeFilterEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(365, 404)
        Me.Controls.Add(Me.clbTypes)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProductTypeFilterEditor"
        Me.Text = "Search Screen Product Category Filter"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butOk As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents ilTypes As System.Windows.Forms.ImageList
    Friend WithEvents clbTypes As System.Windows.Forms.CheckedListBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProductCategoryFilterEditor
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProductCategoryFilterEditor))
        Me.ilTypes = New System.Windows.Forms.ImageList(Me.components)
        Me.butOk = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.clbTypes = New System.Windows.Forms.CheckedListBox()
        Me.SuspendLayout()
        '
        'ilTypes
        '
        Me.ilTypes.ImageStream = CType(resources.GetObject("ilTypes.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilTypes.TransparentColor = System.Drawing.Color.Transparent
        Me.ilTypes.Images.SetKeyName(0, "Boolean")
        Me.ilTypes.Images.SetKeyName(1, "Decimal")
        Me.ilTypes.Images.SetKeyName(2, "Integer")
        Me.ilTypes.Images.SetKeyName(3, "String")
        '
        'butOk
        '
        Me.butOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOk.Location = New System.Drawing.Point(197, 369)
        Me.butOk.Name = "butOk"
        Me.butOk.Size = New System.Drawing.Size(75, 23)
        Me.butOk.TabIndex = 6
        Me.butOk.Text = "&OK"
        Me.butOk.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.Location = New System.Drawing.Point(278, 369)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.TabIndex = 7
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'clbTypes
        '
        Me.clbTypes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.clbTypes.CheckOnClick = True
        Me.clbTypes.FormattingEnabled = True
        Me.clbTypes.IntegralHeight = False
        Me.clbTypes.Location = New System.Drawing.Point(12, 12)
        Me.clbTypes.Name = "clbTypes"
        Me.clbTypes.Size = New System.Drawing.Size(341, 351)
        Me.clbTypes.TabIndex = 8
        '
        'frmProductCategoryFilterEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(365, 404)
        Me.Controls.Add(Me.clbTypes)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProductCategoryFilterEditor"
        Me.Text = "Search Screen Product Category Filter"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butOk As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents ilTypes As System.Windows.Forms.ImageList
    Friend WithEvents clbTypes As System.Windows.Forms.CheckedListBox
End Class
