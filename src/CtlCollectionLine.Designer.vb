Imports com.sap.bi.et.wad.wadconst.GlobalConst
Imports com.sap.bi.et.wad.WADServices
Imports com.sap.bi.et.common

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlCollectionLine
    Inherits System.Windows.Forms.Panel

    'Overrides sub dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Private WithEvents pnlSelectionBtn As WADODQuadButtonBorderlessImage

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'pnlSelectionBtn
        '
        Me.pnlSelectionBtn = New WADODQuadButtonBorderlessImage
        Me.pnlSelectionBtn.Font = New System.Drawing.Font(com.sap.bi.et.wad.wadconst.GlobalConst.Fonts.EnhancedFontFamily, 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.pnlSelectionBtn.Size = New System.Drawing.Size(16, 14)
        Me.pnlSelectionBtn.TabStop = False
        Me.pnlSelectionBtn.Color1 = System.Drawing.SystemColors.Highlight
        Me.pnlSelectionBtn.Color2 = System.Drawing.SystemColors.Highlight
        Me.pnlSelectionBtn.Color3 = System.Drawing.SystemColors.ActiveBorder
        Me.pnlSelectionBtn.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSelectionBtn.TextKickX = 2
        Me.pnlSelectionBtn.Name = "pnlSelectionBtn"
        '
        'CtlCollLine
        '
        Me.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Controls.Add(Me.pnlSelectionBtn)
        Me.BackColor = WADServices.WADPropertyGridColors.cBGCompositeLineUnSelected
        Me.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Name = "CtlCollLine"
        Me.Left = 0
        Me.Top = 0
        Me.Size = New System.Drawing.Size(200, 15)
        Me.TabStop = True
        Me.ResumeLayout(False)

    End Sub

End Class
