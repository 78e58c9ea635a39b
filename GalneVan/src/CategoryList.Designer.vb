<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CategoryList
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
        flpContainer = New FlowLayoutPanel()
        SuspendLayout()
        ' 
        ' flpContainer
        ' 
        flpContainer.AutoScroll = True
        flpContainer.Dock = DockStyle.Fill
        flpContainer.Location = New Point(0, 0)
        flpContainer.Name = "flpContainer"
        flpContainer.Size = New Size(476, 449)
        flpContainer.TabIndex = 0
        ' 
        ' CategoryList
        ' 
        AutoScaleMode = AutoScaleMode.Inherit
        Controls.Add(flpContainer)
        Name = "CategoryList"
        Size = New Size(476, 449)
        ResumeLayout(False)
    End Sub

    Private WithEvents flpContainer As FlowLayoutPanel
End Class
