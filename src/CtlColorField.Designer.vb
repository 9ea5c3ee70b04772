Imports com.sap.bi.et.wad.wadconst
Imports com.sap.bi.et.wad.WADServices
Imports System.Windows.Forms
Imports System.Drawing

Partial Class CtlColorField
    Inherits System.Windows.Forms.Panel

    Friend WithEvents btnMore As System.Windows.Forms.Button
    Friend WithEvents ctlPanel As System.Windows.Forms.Panel
    Friend WithEvents ctlText As System.Windows.Forms.TextBox

    'UserControl1 overrides Dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.btnMore = New System.Windows.Forms.Button()
        Me.ctlPanel = New System.Windows.Forms.Panel()
        Me.ctlText = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnMore
        '
        Me.btnMore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMore.BackColor = WADPropertyGridColors.cBGMoreButtonFill
        Me.btnMore.FlatStyle = WADPropertyGridColors.cBGMoreButtonFlatStyle
        Me.btnMore.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMore.Location = New System.Drawing.Point(183, 0)
        Me.btnMore.Name = "btnMore"
        Me.btnMore.Size = New System.Drawing.Size(15, 15)
        Me.btnMore.TabIndex = 5
        Me.btnMore.Text = "."
        Me.btnMore.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ctlPanel
        '
        Me.ctlPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ctlPanel.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ctlPanel.Location = New System.Drawing.Point(0, 0)
        Me.ctlPanel.Name = "ctlDD"
        Me.ctlPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlPanel.Size = New System.Drawing.Size(14, 14)
        Me.ctlPanel.TabIndex = 9
        '
        'ctlText
        '
        Me.ctlText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ctlText.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlText.Location = New System.Drawing.Point(16, 0)
        Me.ctlText.Multiline = False
        Me.ctlText.ReadOnly = False
        Me.ctlText.Name = "ctlText"
        Me.ctlText.Size = New System.Drawing.Size(167, 16)
        Me.ctlText.TabIndex = 20
        Me.ctlText.Text = "Text"
        '
        'ctlColorField
        '
        Me.BackColor = WADPropertyGridColors.cBGColorColumnHeadLabel
        Me.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Controls.Add(Me.btnMore)
        Me.Controls.Add(Me.ctlText)
        Me.Controls.Add(Me.ctlPanel)
        Me.Name = "ctlColorField"
        Me.Size = New Size(200, 16)
        Me.ResumeLayout(False)
    End Sub

End Class
