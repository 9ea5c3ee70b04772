Partial Class ctlOrderedCollectionBox
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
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
    Friend WithEvents btnMoveRowDown As com.sap.bi.et.wad.prop3.WADODQuadIconButton
    Friend WithEvents btnMoveRowUp As com.sap.bi.et.wad.prop3.WADODQuadIconButton
    Friend WithEvents txtLabel As System.Windows.Forms.Label
    Friend WithEvents btnExpand As com.sap.bi.et.wad.prop3.WADODQuadIconButton
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtLabel = New System.Windows.Forms.Label
        Me.btnMoveRowDown = New com.sap.bi.et.wad.prop3.WADODQuadIconButton
        Me.btnMoveRowUp = New com.sap.bi.et.wad.prop3.WADODQuadIconButton
        Me.btnNewRow = New com.sap.bi.et.wad.prop3.WADODQuadIconButton
        Me.btnDeleteRow = New com.sap.bi.et.wad.prop3.WADODQuadIconButton
        Me.btnExpand = New com.sap.bi.et.wad.prop3.WADODQuadIconButton
        Me.pnlPanelContent = New System.Windows.Forms.Panel
        Me.pnlLeftClipper = New com.sap.bi.et.wad.prop3.WADODKlammer
        Me.pnlTopline = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'txtLabel
        '
        Me.txtLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLabel.Font = New System.Drawing.Font(com.sap.bi.et.wad.wadconst.GlobalConst.Fonts.EnhancedFontFamily, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLabel.ForeColor = System.Drawing.Color.Black
        Me.txtLabel.Location = New System.Drawing.Point(16, 1)
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.Size = New System.Drawing.Size(433, 15)
        Me.txtLabel.TabIndex = 25
        Me.txtLabel.Text = "Target Data Providers (3) "
        '
        'btnMoveRowDown
        '
        Me.btnMoveRowDown.Color1 = System.Drawing.SystemColors.Highlight
        Me.btnMoveRowDown.Color2 = System.Drawing.SystemColors.Highlight
        Me.btnMoveRowDown.Color3 = System.Drawing.SystemColors.ActiveBorder
        Me.btnMoveRowDown.Font = New System.Drawing.Font("Symbol", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnMoveRowDown.HasFocus = False
        Me.btnMoveRowDown.Location = New System.Drawing.Point(0, 64)
        Me.btnMoveRowDown.Name = "btnMoveRowDown"
        Me.btnMoveRowDown.Size = New System.Drawing.Size(16, 16)
        Me.btnMoveRowDown.TabIndex = 5
        '
        'btnMoveRowUp
        '
        Me.btnMoveRowUp.Color1 = System.Drawing.SystemColors.Highlight
        Me.btnMoveRowUp.Color2 = System.Drawing.SystemColors.Highlight
        Me.btnMoveRowUp.Color3 = System.Drawing.SystemColors.ActiveBorder
        Me.btnMoveRowUp.Font = New System.Drawing.Font("Symbol", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnMoveRowUp.HasFocus = False
        Me.btnMoveRowUp.Location = New System.Drawing.Point(0, 48)
        Me.btnMoveRowUp.Name = "btnMoveRowUp"
        Me.btnMoveRowUp.Size = New System.Drawing.Size(16, 16)
        Me.btnMoveRowUp.TabIndex = 4
        '
        'btnNewRow
        '
        Me.btnNewRow.BackColor = System.Drawing.Color.DarkKhaki
        Me.btnNewRow.Color1 = System.Drawing.SystemColors.Highlight
        Me.btnNewRow.Color2 = System.Drawing.SystemColors.Highlight
        Me.btnNewRow.Color3 = System.Drawing.SystemColors.ActiveBorder
        Me.btnNewRow.Font = New System.Drawing.Font(com.sap.bi.et.wad.wadconst.GlobalConst.Fonts.EnhancedFontFamily, 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNewRow.HasFocus = False
        Me.btnNewRow.Location = New System.Drawing.Point(0, 16)
        Me.btnNewRow.Name = "btnNewRow"
        Me.btnNewRow.Size = New System.Drawing.Size(16, 16)
        Me.btnNewRow.TabIndex = 2
        '
        'btnDeleteRow
        '
        Me.btnDeleteRow.BackColor = System.Drawing.Color.RosyBrown
        Me.btnDeleteRow.Color1 = System.Drawing.SystemColors.Highlight
        Me.btnDeleteRow.Color2 = System.Drawing.SystemColors.Highlight
        Me.btnDeleteRow.Color3 = System.Drawing.SystemColors.ActiveBorder
        Me.btnDeleteRow.Font = New System.Drawing.Font(com.sap.bi.et.wad.wadconst.GlobalConst.Fonts.EnhancedFontFamily, 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteRow.HasFocus = False
        Me.btnDeleteRow.Location = New System.Drawing.Point(0, 32)
        Me.btnDeleteRow.Name = "btnDeleteRow"
        Me.btnDeleteRow.Size = New System.Drawing.Size(16, 16)
        Me.btnDeleteRow.TabIndex = 3
        '
        'btnExpand
        '
        Me.btnExpand.Color1 = System.Drawing.SystemColors.Highlight
        Me.btnExpand.Color2 = System.Drawing.SystemColors.Highlight
        Me.btnExpand.Color3 = System.Drawing.SystemColors.ActiveBorder
        Me.btnExpand.Font = New System.Drawing.Font(com.sap.bi.et.wad.wadconst.GlobalConst.Fonts.EnhancedFontFamily, 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.pnlPanelContent.Location = New System.Drawing.Point(16, 16)
        Me.pnlPanelContent.Name = "pnlPanelContent"
        Me.pnlPanelContent.Size = New System.Drawing.Size(432, 112)
        Me.pnlPanelContent.TabIndex = 10
        Me.pnlPanelContent.AutoScroll = False
        '
        'pnlLeftClipper
        '
        Me.pnlLeftClipper.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlLeftClipper.Color1 = System.Drawing.SystemColors.Highlight
        Me.pnlLeftClipper.Color2 = System.Drawing.SystemColors.Highlight
        Me.pnlLeftClipper.DrawingType = com.sap.bi.et.wad.prop3.WADODKlammer.EnumDrawingType.Image
        Me.pnlLeftClipper.HasFocus = False
        Me.pnlLeftClipper.Location = New System.Drawing.Point(0, 80)
        Me.pnlLeftClipper.Name = "pnlLeftClipper"
        Me.pnlLeftClipper.Size = New System.Drawing.Size(16, 47)
        Me.pnlLeftClipper.TabIndex = 0
        '
        'pnlTopline
        '
        Me.pnlTopline.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTopline.BackColor = com.sap.bi.et.wad.WADServices.WADPropertyGridColors.cBGColorTopline
        Me.pnlTopline.Location = New System.Drawing.Point(2, 0)
        Me.pnlTopline.Name = "pnlTopLine"
        Me.pnlTopline.Visible = com.sap.bi.et.wad.WADServices.WADPropertyGridColors.cTopLineVisible
        Me.pnlTopline.Size = New System.Drawing.Size(446, 1)
        Me.pnlTopline.TabIndex = 2
        '
        'ctlOrderedCollectionBox
        '
        Me.Controls.Add(Me.pnlPanelContent)
        Me.Controls.Add(Me.pnlTopline)
        Me.Controls.Add(Me.btnMoveRowDown)
        Me.Controls.Add(Me.btnMoveRowUp)
        Me.Controls.Add(Me.btnDeleteRow)
        Me.Controls.Add(Me.btnNewRow)
        Me.Controls.Add(Me.txtLabel)
        Me.Controls.Add(Me.pnlLeftClipper)
        Me.Controls.Add(Me.btnExpand)
        Me.Font = New System.Drawing.Font(com.sap.bi.et.wad.wadconst.GlobalConst.Fonts.EnhancedFontFamily, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlOrderedCollectionBox"
        Me.Size = New System.Drawing.Size(448, 128)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlPanelContent As System.Windows.Forms.Panel
    Friend WithEvents pnlLeftClipper As WADODKlammer
    Friend WithEvents btnDeleteRow As com.sap.bi.et.wad.prop3.WADODQuadIconButton
    Friend WithEvents btnNewRow As com.sap.bi.et.wad.prop3.WADODQuadIconButton
    Friend pnlTopline As System.Windows.Forms.Panel
End Class
