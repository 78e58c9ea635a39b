<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSecondary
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSecondary))
        Me.wbAdvertBrowser = New System.Windows.Forms.WebBrowser()
        Me.tlpBorder = New System.Windows.Forms.TableLayoutPanel()
        Me.pbBorderBottomRight = New System.Windows.Forms.PictureBox()
        Me.pbBorderBottom = New System.Windows.Forms.PictureBox()
        Me.pbBorderBottomLeft = New System.Windows.Forms.PictureBox()
        Me.pbBorderRight = New System.Windows.Forms.PictureBox()
        Me.pbBorderLeft = New System.Windows.Forms.PictureBox()
        Me.pbBorderTopRight = New System.Windows.Forms.PictureBox()
        Me.pbBorderTop = New System.Windows.Forms.PictureBox()
        Me.pbBorderTopLeft = New System.Windows.Forms.PictureBox()
        Me.pnlFormContainer = New System.Windows.Forms.Panel()
        Me.timAdvertTimer = New System.Windows.Forms.Timer(Me.components)
        Me.tlpPageContainer = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlAdvert = New System.Windows.Forms.Panel()
        Me.vcVideo = New GalneVan.VideoControl()
        Me.iaAdvertImage = New GalneVan.ImageAnimation()
        Me.tlpBorder.SuspendLayout()
        CType(Me.pbBorderBottomRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBorderBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBorderBottomLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBorderRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBorderLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBorderTopRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBorderTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBorderTopLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpPageContainer.SuspendLayout()
        Me.pnlAdvert.SuspendLayout()
        Me.SuspendLayout()
        '
        'wbAdvertBrowser
        '
        Me.wbAdvertBrowser.IsWebBrowserContextMenuEnabled = False
        Me.wbAdvertBrowser.Location = New System.Drawing.Point(20, 29)
        Me.wbAdvertBrowser.Margin = New System.Windows.Forms.Padding(0)
        Me.wbAdvertBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbAdvertBrowser.Name = "wbAdvertBrowser"
        Me.wbAdvertBrowser.ScriptErrorsSuppressed = True
        Me.wbAdvertBrowser.ScrollBarsEnabled = False
        Me.wbAdvertBrowser.Size = New System.Drawing.Size(155, 62)
        Me.wbAdvertBrowser.TabIndex = 0
        Me.wbAdvertBrowser.WebBrowserShortcutsEnabled = False
        '
        'tlpBorder
        '
        Me.tlpBorder.ColumnCount = 3
        Me.tlpBorder.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpBorder.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpBorder.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpBorder.Controls.Add(Me.pbBorderBottomRight, 2, 2)
        Me.tlpBorder.Controls.Add(Me.pbBorderBottom, 1, 2)
        Me.tlpBorder.Controls.Add(Me.pbBorderBottomLeft, 0, 2)
        Me.tlpBorder.Controls.Add(Me.pbBorderRight, 2, 1)
        Me.tlpBorder.Controls.Add(Me.pbBorderLeft, 0, 1)
        Me.tlpBorder.Controls.Add(Me.pbBorderTopRight, 2, 0)
        Me.tlpBorder.Controls.Add(Me.pbBorderTop, 1, 0)
        Me.tlpBorder.Controls.Add(Me.pbBorderTopLeft, 0, 0)
        Me.tlpBorder.Controls.Add(Me.pnlFormContainer, 1, 1)
        Me.tlpBorder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpBorder.Location = New System.Drawing.Point(0, 0)
        Me.tlpBorder.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpBorder.Name = "tlpBorder"
        Me.tlpBorder.RowCount = 3
        Me.tlpBorder.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpBorder.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpBorder.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpBorder.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpBorder.Size = New System.Drawing.Size(800, 400)
        Me.tlpBorder.TabIndex = 1
        '
        'pbBorderBottomRight
        '
        Me.pbBorderBottomRight.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBorderBottomRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbBorderBottomRight.Location = New System.Drawing.Point(780, 380)
        Me.pbBorderBottomRight.Margin = New System.Windows.Forms.Padding(0)
        Me.pbBorderBottomRight.Name = "pbBorderBottomRight"
        Me.pbBorderBottomRight.Size = New System.Drawing.Size(20, 20)
        Me.pbBorderBottomRight.TabIndex = 11
        Me.pbBorderBottomRight.TabStop = False
        '
        'pbBorderBottom
        '
        Me.pbBorderBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbBorderBottom.Location = New System.Drawing.Point(20, 380)
        Me.pbBorderBottom.Margin = New System.Windows.Forms.Padding(0)
        Me.pbBorderBottom.Name = "pbBorderBottom"
        Me.pbBorderBottom.Size = New System.Drawing.Size(760, 20)
        Me.pbBorderBottom.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbBorderBottom.TabIndex = 10
        Me.pbBorderBottom.TabStop = False
        '
        'pbBorderBottomLeft
        '
        Me.pbBorderBottomLeft.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBorderBottomLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbBorderBottomLeft.Location = New System.Drawing.Point(0, 380)
        Me.pbBorderBottomLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.pbBorderBottomLeft.Name = "pbBorderBottomLeft"
        Me.pbBorderBottomLeft.Size = New System.Drawing.Size(20, 20)
        Me.pbBorderBottomLeft.TabIndex = 9
        Me.pbBorderBottomLeft.TabStop = False
        '
        'pbBorderRight
        '
        Me.pbBorderRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbBorderRight.Location = New System.Drawing.Point(780, 20)
        Me.pbBorderRight.Margin = New System.Windows.Forms.Padding(0)
        Me.pbBorderRight.Name = "pbBorderRight"
        Me.pbBorderRight.Size = New System.Drawing.Size(20, 360)
        Me.pbBorderRight.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbBorderRight.TabIndex = 6
        Me.pbBorderRight.TabStop = False
        '
        'pbBorderLeft
        '
        Me.pbBorderLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbBorderLeft.Location = New System.Drawing.Point(0, 20)
        Me.pbBorderLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.pbBorderLeft.Name = "pbBorderLeft"
        Me.pbBorderLeft.Size = New System.Drawing.Size(20, 360)
        Me.pbBorderLeft.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbBorderLeft.TabIndex = 4
        Me.pbBorderLeft.TabStop = False
        '
        'pbBorderTopRight
        '
        Me.pbBorderTopRight.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBorderTopRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbBorderTopRight.Location = New System.Drawing.Point(780, 0)
        Me.pbBorderTopRight.Margin = New System.Windows.Forms.Padding(0)
        Me.pbBorderTopRight.Name = "pbBorderTopRight"
        Me.pbBorderTopRight.Size = New System.Drawing.Size(20, 20)
        Me.pbBorderTopRight.TabIndex = 3
        Me.pbBorderTopRight.TabStop = False
        '
        'pbBorderTop
        '
        Me.pbBorderTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbBorderTop.Location = New System.Drawing.Point(20, 0)
        Me.pbBorderTop.Margin = New System.Windows.Forms.Padding(0)
        Me.pbBorderTop.Name = "pbBorderTop"
        Me.pbBorderTop.Size = New System.Drawing.Size(760, 20)
        Me.pbBorderTop.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbBorderTop.TabIndex = 2
        Me.pbBorderTop.TabStop = False
        '
        'pbBorderTopLeft
        '
        Me.pbBorderTopLeft.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbBorderTopLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbBorderTopLeft.Location = New System.Drawing.Point(0, 0)
        Me.pbBorderTopLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.pbBorderTopLeft.Name = "pbBorderTopLeft"
        Me.pbBorderTopLeft.Size = New System.Drawing.Size(20, 20)
        Me.pbBorderTopLeft.TabIndex = 1
        Me.pbBorderTopLeft.TabStop = False
        '
        'pnlFormContainer
        '
        Me.pnlFormContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFormContainer.Location = New System.Drawing.Point(20, 20)
        Me.pnlFormContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlFormContainer.Name = "pnlFormContainer"
        Me.pnlFormContainer.Size = New System.Drawing.Size(760, 360)
        Me.pnlFormContainer.TabIndex = 12
        '
        'timAdvertTimer
        '
        Me.timAdvertTimer.Enabled = True
        Me.timAdvertTimer.Interval = 10000
        '
        'tlpPageContainer
        '
        Me.tlpPageContainer.ColumnCount = 1
        Me.tlpPageContainer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpPageContainer.Controls.Add(Me.tlpBorder, 0, 0)
        Me.tlpPageContainer.Controls.Add(Me.pnlAdvert, 0, 1)
        Me.tlpPageContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpPageContainer.Location = New System.Drawing.Point(0, 0)
        Me.tlpPageContainer.Name = "tlpPageContainer"
        Me.tlpPageContainer.RowCount = 2
        Me.tlpPageContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpPageContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.tlpPageContainer.Size = New System.Drawing.Size(800, 600)
        Me.tlpPageContainer.TabIndex = 2
        '
        'pnlAdvert
        '
        Me.pnlAdvert.Controls.Add(Me.vcVideo)
        Me.pnlAdvert.Controls.Add(Me.iaAdvertImage)
        Me.pnlAdvert.Controls.Add(Me.wbAdvertBrowser)
        Me.pnlAdvert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAdvert.Location = New System.Drawing.Point(0, 400)
        Me.pnlAdvert.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlAdvert.Name = "pnlAdvert"
        Me.pnlAdvert.Size = New System.Drawing.Size(800, 200)
        Me.pnlAdvert.TabIndex = 2
        '
        'vcVideo
        '
        Me.vcVideo.Location = New System.Drawing.Point(575, 61)
        Me.vcVideo.Name = "vcVideo"
        Me.vcVideo.Size = New System.Drawing.Size(75, 23)
        Me.vcVideo.TabIndex = 3
        Me.vcVideo.Text = "VideoControl1"
        '
        'iaAdvertImage
        '
        Me.iaAdvertImage.Location = New System.Drawing.Point(194, 118)
        Me.iaAdvertImage.Name = "iaAdvertImage"
        Me.iaAdvertImage.Size = New System.Drawing.Size(75, 23)
        Me.iaAdvertImage.TabIndex = 2
        Me.iaAdvertImage.Text = "ImageAnimation1"
        '
        'frmSecondary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.tlpPageContainer)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = False
        Me.Location = New System.Drawing.Point(1040, 0)
        Me.MaximizeBox = False
        Me.Name = "frmSecondary"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Secondary"
        Me.tlpBorder.ResumeLayout(False)
        CType(Me.pbBorderBottomRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBorderBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBorderBottomLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBorderRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBorderLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBorderTopRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBorderTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBorderTopLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpPageContainer.ResumeLayout(False)
        Me.pnlAdvert.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents wbAdvertBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents tlpBorder As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pbBorderBottomRight As System.Windows.Forms.PictureBox
    Friend WithEvents pbBorderBottom As System.Windows.Forms.PictureBox
    Friend WithEvents pbBorderBottomLeft As System.Windows.Forms.PictureBox
    Friend WithEvents pbBorderRight As System.Windows.Forms.PictureBox
    Friend WithEvents pbBorderLeft As System.Windows.Forms.PictureBox
    Friend WithEvents pbBorderTopRight As System.Windows.Forms.PictureBox
    Friend WithEvents pbBorderTop As System.Windows.Forms.PictureBox
    Friend WithEvents pbBorderTopLeft As System.Windows.Forms.PictureBox
    Friend WithEvents tlpPageContainer As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlFormContainer As System.Windows.Forms.Panel
    Friend WithEvents pnlAdvert As Panel
    Private WithEvents timAdvertTimer As Timer
    Friend WithEvents iaAdvertImage As ImageAnimation
    Friend WithEvents vcVideo As VideoControl
End Class
