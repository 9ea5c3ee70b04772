Partial Class WADctlPropertiesTable
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(WADctlPropertiesTable))
        Me.tltInfoToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlChildren = New System.Windows.Forms.Panel
        Me.pnlInfo = New System.Windows.Forms.Panel
        Me.pctRefreshImage = New System.Windows.Forms.PictureBox
        Me.lblReloading = New System.Windows.Forms.Label
        Me.pnlContent = New System.Windows.Forms.Panel
        Me.splSplitter = New System.Windows.Forms.Splitter
        Me.txtParamExplanation = New com.sap.bi.et.common.BExControls.BExBCReadOnlyTextBox
        Me.pnlInfo.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlChildren
        '
        Me.pnlChildren.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.pnlChildren.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlChildren.Location = New System.Drawing.Point(0, 0)
        Me.pnlChildren.Name = "pnlChildren"
        Me.pnlChildren.Size = New System.Drawing.Size(240, 320)
        Me.pnlChildren.TabIndex = 1
        '
        'pnlInfo
        '
        Me.pnlInfo.BackColor = System.Drawing.SystemColors.Window
        Me.pnlInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlInfo.Controls.Add(Me.pctRefreshImage)
        Me.pnlInfo.Controls.Add(Me.lblReloading)
        Me.pnlInfo.Location = New System.Drawing.Point(0, 0)
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.Size = New System.Drawing.Size(240, 370)
        Me.pnlInfo.TabIndex = 0
        Me.pnlInfo.Visible = False
        '
        'pctRefreshImage
        '
        Me.pctRefreshImage.Image = CType(resources.GetObject("pctRefreshImage.Image"), System.Drawing.Image)
        Me.pctRefreshImage.Location = New System.Drawing.Point(10, 10)
        Me.pctRefreshImage.Name = "pctRefreshImage"
        Me.pctRefreshImage.Size = New System.Drawing.Size(15, 15)
        Me.pctRefreshImage.TabIndex = 1
        Me.pctRefreshImage.TabStop = False
        '
        'lblReloading
        '
        Me.lblReloading.Location = New System.Drawing.Point(25, 10)
        Me.lblReloading.Name = "lblReloading"
        Me.lblReloading.Size = New System.Drawing.Size(135, 23)
        Me.lblReloading.TabIndex = 0
        Me.lblReloading.Text = "Reloading..."
        '
        'pnlContent
        '
        Me.pnlContent.AutoScroll = True
        Me.pnlContent.Controls.Add(Me.pnlChildren)
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContent.Location = New System.Drawing.Point(0, 0)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(240, 325)
        Me.pnlContent.TabIndex = 0
        Me.pnlContent.TabStop = True
        '
        'splSplitter
        '
        Me.splSplitter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splSplitter.Location = New System.Drawing.Point(0, 325)
        Me.splSplitter.Name = "splSplitter"
        Me.splSplitter.Size = New System.Drawing.Size(240, 3)
        Me.splSplitter.TabIndex = 0
        Me.splSplitter.TabStop = False
        '
        'txtParamExplanation
        '
        Me.txtParamExplanation.BackColor = System.Drawing.Color.White
        Me.txtParamExplanation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtParamExplanation.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtParamExplanation.ForeColor = System.Drawing.Color.Black
        Me.txtParamExplanation.Location = New System.Drawing.Point(0, 328)
        Me.txtParamExplanation.Multiline = True
        Me.txtParamExplanation.Name = "txtParamExplanation"
        Me.txtParamExplanation.Size = New System.Drawing.Size(240, 40)
        Me.txtParamExplanation.TabIndex = 2
        Me.txtParamExplanation.Text = ""
        '
        'WADctlPropertiesTable
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.pnlInfo)
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.splSplitter)
        Me.Controls.Add(Me.txtParamExplanation)
        Me.Name = "WADctlPropertiesTable"
        Me.Size = New System.Drawing.Size(240, 368)
        Me.pnlInfo.ResumeLayout(False)
        Me.pnlContent.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tltInfoToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents pnlChildren As System.Windows.Forms.Panel
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents splSplitter As System.Windows.Forms.Splitter
    Friend WithEvents txtParamExplanation As com.sap.bi.et.common.BExControls.BExBCReadOnlyTextBox
    Friend WithEvents pnlInfo As System.Windows.Forms.Panel
    Friend WithEvents lblReloading As System.Windows.Forms.Label
    Friend WithEvents pctRefreshImage As System.Windows.Forms.PictureBox
End Class
