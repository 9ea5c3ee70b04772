Imports com.sap.bi.et.wad.WADServices
Imports com.sap.bi.et.wad.wadconst

Partial Public Class WADctlParameterLine

#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ctlTSDD As com.sap.bi.et.wad.prop3.WADctlTSDDComboBox
    Friend WithEvents ctlColField As com.sap.bi.et.wad.prop3.CtlColorField
    Friend WithEvents ctlText As com.sap.bi.et.wad.prop3.WADctlQSTextBox
    Friend WithEvents ctlCheck As com.sap.bi.et.wad.prop3.WADctlQSCheckBox

    Friend WithEvents btnMoreFH As System.Windows.Forms.Button
    Friend WithEvents ctlLabel As System.Windows.Forms.Label
    Friend WithEvents ctlPanelHead As System.Windows.Forms.Panel
    Friend WithEvents ctlPanel As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnMoreFH = New System.Windows.Forms.Button()
        Me.ctlText = New WADctlQSTextBox()
        Me.ctlLabel = New System.Windows.Forms.Label()
        Me.ctlCheck = New WADctlQSCheckBox()
        Me.ctlPanel = New System.Windows.Forms.Panel()
        Me.ctlPanelHead = New System.Windows.Forms.Panel()
        Me.ctlPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnMoreFH
        '
        Me.btnMoreFH.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoreFH.BackColor = WADPropertyGridColors.cBGMoreButtonFill
        Me.btnMoreFH.FlatStyle = WADPropertyGridColors.cBGMoreButtonFlatStyle
        Me.btnMoreFH.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMoreFH.Location = New System.Drawing.Point(128, 0)
        Me.btnMoreFH.Name = "btnMoreFH"
        Me.btnMoreFH.Size = New System.Drawing.Size(15, 15)
        Me.btnMoreFH.TabIndex = 32
        Me.btnMoreFH.Text = "."
        Me.btnMoreFH.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ctlText
        '
        Me.ctlText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.ctlText.BackColor = WADPropertyGridColors.cBGColorEntry
        Me.ctlText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ctlText.Charlist = Nothing
        Me.ctlText.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!, System.Drawing.FontStyle.Bold)
        Me.ctlText.ForeColor = System.Drawing.Color.Black
        Me.ctlText.Indetermined = False
        Me.ctlText.InitReg = ""
        Me.ctlText.Location = New System.Drawing.Point(3, 0)
        Me.ctlText.Name = "ctlText"
        Me.ctlText.RegKeyAppKey = ""
        Me.ctlText.RegKeyValueKey = ""
        Me.ctlText.RegMode = com.sap.bi.et.common.BExControls.BExControlsConst.EnumRegMode.none
        Me.ctlText.RestrictionMode = com.sap.bi.et.common.BExControls.IBExBCRestriction.BExBCRestrictionMode.off
        Me.ctlText.Size = New System.Drawing.Size(144, 13)
        Me.ctlText.TabIndex = 20
        Me.ctlText.Text = "<initializing>"
        '
        'ctlLabel
        '
        Me.ctlLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.ctlLabel.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlLabel.Location = New System.Drawing.Point(0, 1)
        Me.ctlLabel.Name = "ctlLabel"
        Me.ctlLabel.Size = New System.Drawing.Size(104, 15)
        Me.ctlLabel.TabIndex = 24
        Me.ctlLabel.Text = " Propertyname"
        '
        'ctlCheck
        '
        Me.ctlCheck.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.ctlCheck.AutoCheck = False
        Me.ctlCheck.BackColor = WADPropertyGridColors.cBGColorEntry
        Me.ctlCheck.Checked = True
        Me.ctlCheck.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.ctlCheck.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ctlCheck.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!)
        Me.ctlCheck.ForeColor = System.Drawing.Color.Gray
        Me.ctlCheck.Indetermined = True
        Me.ctlCheck.Location = New System.Drawing.Point(3, -1)
        Me.ctlCheck.Name = "ctlCheck"
        Me.ctlCheck.OrgChecked = False
        Me.ctlCheck.Size = New System.Drawing.Size(144, 16)
        Me.ctlCheck.TabIndex = 25
        Me.ctlCheck.Text = "XXX"
        '
        'ctlPanel
        '
        Me.ctlPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.ctlPanel.BackColor = WADPropertyGridColors.cBGColorCollectionPanel
        Me.ctlPanel.Controls.Add(Me.btnMoreFH)
        Me.ctlPanel.Controls.Add(Me.ctlCheck)
        Me.ctlPanel.Controls.Add(Me.ctlText)
        Me.ctlPanel.Location = New System.Drawing.Point(112, 1)
        Me.ctlPanel.Name = "ctlPanel"
        Me.ctlPanel.Size = New System.Drawing.Size(144, 15)
        Me.ctlPanel.TabIndex = 12
        '
        'ctlPanelHead
        '
        Me.ctlPanelHead.Location = New System.Drawing.Point(0, 0)
        Me.ctlPanelHead.BackColor = System.Drawing.Color.Turquoise
        Me.ctlPanelHead.Name = "PanelHead"
        Me.ctlPanelHead.Size = New System.Drawing.Size(16, 16)
        Me.ctlPanelHead.TabIndex = 27
        '
        'CtlParameterLine
        '
        Me.Controls.Add(Me.ctlPanel)
        Me.Controls.Add(Me.ctlPanelHead)
        Me.Controls.Add(Me.ctlLabel)
        Me.Name = "CtlParameterLine"
        Me.Size = New System.Drawing.Size(264, 16)
        Me.ctlPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
