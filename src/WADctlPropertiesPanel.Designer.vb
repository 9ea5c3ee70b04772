Partial Class WADctlPropertiesPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides Dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlChildren = New System.Windows.Forms.Panel
        Me.pnlInfo = New System.Windows.Forms.Panel
        Me.lblReloading = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'pnlChildren
        '
        Me.pnlChildren.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlChildren.Location = New System.Drawing.Point(0, 0)
        Me.pnlChildren.Width = 800
        Me.pnlChildren.Height = 100
        Me.pnlChildren.Name = "pnlChildren"
        Me.pnlChildren.Size = New System.Drawing.Size(144, 288)
        Me.pnlChildren.TabIndex = 0
        '
        'pnlInfo
        '
        Me.pnlInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlInfo.Size = New System.Drawing.Size(120, 25)
        Me.pnlInfo.BackColor = System.Drawing.SystemColors.Window
        Me.pnlInfo.Controls.Add(Me.lblReloading)
        Me.pnlInfo.Location = New System.Drawing.Point(0, 0)
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.TabIndex = 0
        Me.pnlInfo.Visible = False
        '
        'lblReloading
        '
        Me.lblReloading.Location = New System.Drawing.Point(5, 10)
        Me.lblReloading.Name = "lblReloading"
        Me.lblReloading.Size = New System.Drawing.Size(135, 23)
        Me.lblReloading.TabIndex = 0
        Me.lblReloading.Text = "Reloading..."
        '
        'WADctlPropertiesPanel
        '
        Me.AutoScroll = True
        Me.Controls.Add(Me.pnlChildren)
        Me.Controls.Add(Me.pnlInfo)
        Me.Name = "WADctlPropertiesPanel"
        Me.Size = New System.Drawing.Size(144, 288)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlChildren As System.Windows.Forms.Panel
    Friend WithEvents pnlInfo As System.Windows.Forms.Panel
    Friend WithEvents lblReloading As System.Windows.Forms.Label

End Class
