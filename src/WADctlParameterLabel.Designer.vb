Imports com.sap.bi.et.wad.WADServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WADctlParameterLabel
    Inherits System.Windows.Forms.Panel

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ctlText As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ctlText = New System.Windows.Forms.Label()
        Me.ctlPanel = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        Me.ctlPanel.SuspendLayout()
        '
        'ctlText
        '
        Me.ctlText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlText.Font = New System.Drawing.Font(com.sap.bi.et.wad.WADConst.GlobalConst.Fonts.EnhancedFontFamily, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlText.Location = New System.Drawing.Point(1, 0)
        Me.ctlText.Name = "ctlText"
        Me.ctlText.Size = New System.Drawing.Size(208, 16)
        Me.ctlText.TabIndex = 20
        Me.ctlText.Text = "Text"
        '
        'ctlPanel
        '
        Me.ctlPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlPanel.Controls.Add(Me.ctlText)
        Me.ctlPanel.Location = New System.Drawing.Point(1, 1)
        Me.ctlPanel.Name = "ctlPanel"
        Me.ctlPanel.Size = New System.Drawing.Size(144, 15)
        Me.ctlPanel.TabIndex = 12
        '
        'ctlParameterField
        '
        Me.Controls.Add(Me.ctlPanel)
        Me.Name = "ctlParameterField"
        Me.Size = New System.Drawing.Size(104, 16)
        Me.ctlPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ctlPanel As System.Windows.Forms.Panel
End Class
