Imports com.sap.bi.et.wad.wadconst

Partial Class WADctlParameterCompositeVerticalBox
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents txtLabel As System.Windows.Forms.Label
    Friend WithEvents btnExpand As com.sap.bi.et.wad.prop3.WADODQuadIconButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtLabel = New System.Windows.Forms.Label()
        Me.btnExpand = New com.sap.bi.et.wad.prop3.WADODQuadIconButton()
        Me.pnlPanelContent = New System.Windows.Forms.Panel()
        Me.pnlChildren = New com.sap.bi.et.wad.prop3.WADctlPropertiesPanel()
        Me.pnlWADODKL = New com.sap.bi.et.wad.prop3.WADODKlammer()
        Me.pnlTopLine = New System.Windows.Forms.Panel()
        Me.pnlPanelContent.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtLabel
        '
        Me.txtLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLabel.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLabel.ForeColor = System.Drawing.Color.Black
        Me.txtLabel.Location = New System.Drawing.Point(16, 1)
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.Size = New System.Drawing.Size(433, 14)
        Me.txtLabel.TabIndex = 25
        Me.txtLabel.Text = "Cgmposite Text(3) "
        '
        'btnExpand
        '
        Me.btnExpand.Color1 = System.Drawing.SystemColors.Highlight
        Me.btnExpand.Color2 = System.Drawing.SystemColors.Highlight
        Me.btnExpand.Color3 = System.Drawing.SystemColors.ActiveBorder
        Me.btnExpand.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExpand.HasFocus = False
        Me.btnExpand.Location = New System.Drawing.Point(0, 0)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(16, 16)
        Me.btnExpand.TabIndex = 1
        Me.btnExpand.Tag = "-"
        '
        'pnlPanelContent
        '
        Me.pnlPanelContent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPanelContent.Controls.Add(Me.pnlChildren)
        Me.pnlPanelContent.BackColor = System.Drawing.SystemColors.Window
        Me.pnlPanelContent.Location = New System.Drawing.Point(16, 16)
        Me.pnlPanelContent.Name = "pnlPanelContent"
        Me.pnlPanelContent.Size = New System.Drawing.Size(432, 112)
        Me.pnlPanelContent.TabIndex = 2
        '
        'pnlChildren
        '
        Me.pnlChildren.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlChildren.AutoScroll = True
        Me.pnlChildren.Height = 0
        Me.pnlChildren.Width = 432
        Me.pnlChildren.Location = New System.Drawing.Point(0, 0)
        Me.pnlChildren.Name = "pnlChildren"
        Me.pnlChildren.Size = New System.Drawing.Size(432, 112)
        Me.pnlChildren.TabIndex = 10
        '
        'pnlWADODKL
        '
        Me.pnlWADODKL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlWADODKL.Color1 = System.Drawing.SystemColors.Highlight
        Me.pnlWADODKL.Color2 = System.Drawing.SystemColors.Highlight
        Me.pnlWADODKL.DrawingType = com.sap.bi.et.wad.prop3.WADODKlammer.EnumDrawingType.Image
        Me.pnlWADODKL.HasFocus = False
        Me.pnlWADODKL.Location = New System.Drawing.Point(0, 16)
        Me.pnlWADODKL.Name = "pnlWADODKL"
        Me.pnlWADODKL.Size = New System.Drawing.Size(16, 112)
        Me.pnlWADODKL.TabIndex = 0
        '
        'pnlTopLine
        '
        Me.pnlTopLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTopLine.BackColor = com.sap.bi.et.wad.WADServices.WADPropertyGridColors.cBGColorTopline
        Me.pnlTopLine.Location = New System.Drawing.Point(2, 0)
        Me.pnlTopLine.Name = "pnlTopLine"
        Me.pnlTopLine.Visible = com.sap.bi.et.wad.WADServices.WADPropertyGridColors.cTopLineVisible
        Me.pnlTopLine.Size = New System.Drawing.Size(446, 1)
        Me.pnlTopLine.TabIndex = 2
        '
        'WADctlParameterCompositeVerticalBox
        '
        Me.Controls.Add(Me.pnlPanelContent)
        Me.Controls.Add(Me.txtLabel)
        Me.Controls.Add(Me.pnlTopLine)
        Me.Controls.Add(Me.pnlWADODKL)
        Me.Controls.Add(Me.btnExpand)
        Me.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "WADctlParameterCompositeVerticalBox"
        Me.Size = New System.Drawing.Size(448, 128)
        Me.pnlPanelContent.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlPanelContent As System.Windows.Forms.Panel
    Friend WithEvents pnlChildren As com.sap.bi.et.wad.prop3.WADctlPropertiesPanel
    Friend WithEvents pnlWADODKL As com.sap.bi.et.wad.prop3.WADODKlammer
    Friend pnlTopLine As System.Windows.Forms.Panel

End Class
