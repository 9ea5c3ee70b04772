Imports com.sap.bi.et.wad.WADServices
Imports com.sap.bi.et.wad.wadconst

Partial Class WADctlParameterField
    Inherits System.Windows.Forms.Panel

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnMoreFH As System.Windows.Forms.Button
    Friend WithEvents ctlTSDD As WADctlTSDDComboBox

    Friend WithEvents ctlColField As CtlColorField
    Friend WithEvents ctlText As WADctlQSTextBox
    Friend WithEvents ctlCheck As WADctlQSCheckBox
    Friend WithEvents ctlPanel As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it by hand using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnMoreFH = New System.Windows.Forms.Button()
        Me.ctlText = New WADctlQSTextBox()
        Me.ctlCheck = New WADctlQSCheckBox()
        Me.ctlPanel = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        Me.ctlPanel.SuspendLayout()
        ' 
        ' btnMoreFH
        ' 
        Me.btnMoreFH.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnMoreFH.BackColor = WADPropertyGridColors.cBGMoreButtonFill
        Me.btnMoreFH.FlatStyle = WADPropertyGridColors.cBGMoreButtonFlatStyle
        Me.btnMoreFH.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 6, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMoreFH.Location = New System.Drawing.Point(127, 0)
        Me.btnMoreFH.Name = "btnMore"
        Me.btnMoreFH.Size = New System.Drawing.Size(16, 15)
        Me.btnMoreFH.TabIndex = 5
        Me.btnMoreFH.Text = "."
        Me.btnMoreFH.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        ' 
        ' ctlText
        ' 
        Me.ctlText.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.ctlText.BackColor = WADPropertyGridColors.cBGColorEntry
        Me.ctlText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ctlText.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlText.ForeColor = System.Drawing.Color.Black
        Me.ctlText.Indetermined = False
        Me.ctlText.InitReg = ""
        Me.ctlText.Location = New System.Drawing.Point(3, 0)
        Me.ctlText.Name = "ctlText"
        Me.ctlText.RegKeyAppKey = ""
        Me.ctlText.RegKeyValueKey = ""
        Me.ctlText.RegMode = com.sap.bi.et.common.BExControls.BExControlsConst.EnumRegMode.notReg
        Me.ctlText.RestrictionMode = com.sap.bi.et.common.BExControls.IBExBCRestriction.BExBCRestrictionMode.none
        Me.ctlText.Size = New System.Drawing.Size(208, 16)
        Me.ctlText.TabIndex = 20
        Me.ctlText.Text = "YYY"
        ' 
        ' ctlCheck
        ' 
        Me.ctlCheck.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.ctlCheck.AutoCheck = False
        Me.ctlCheck.BackColor = WADPropertyGridColors.cBGColorEntry
        Me.ctlCheck.Checked = True
        Me.ctlCheck.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.ctlCheck.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ctlCheck.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25F)
        Me.ctlCheck.ForeColor = System.Drawing.Color.Gray
        Me.ctlCheck.Location = New System.Drawing.Point(3, -1)
        Me.ctlCheck.Name = "ctlCheck"
        Me.ctlCheck.OrgChecked = False
        Me.ctlCheck.Size = New System.Drawing.Size(104, 16)
        Me.ctlCheck.TabIndex = 25
        Me.ctlCheck.Text = "XXX"
        ' 
        ' ctlPanel
        ' 
        Me.ctlPanel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.ctlPanel.BackColor = System.Drawing.SystemColors.Window
        Me.ctlPanel.Controls.Add(Me.btnMoreFH)
        Me.ctlPanel.Controls.Add(Me.ctlCheck)
        Me.ctlPanel.Controls.Add(Me.ctlText)
        Me.ctlPanel.Location = New System.Drawing.Point(1, 1)
        Me.ctlPanel.Name = "ctlPanel"
        Me.ctlPanel.Size = New System.Drawing.Size(144, 15)
        Me.ctlPanel.TabIndex = 12
        ' 
        ' ctlParameterField
        ' 
        Me.Name = "ctlParameterField"
        Me.Size = New System.Drawing.Size(104, 16)
        Me.Controls.Add(Me.ctlPanel)
        Me.ctlPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
