Partial Class WADctlParameterCompositeLine
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnMore As System.Windows.Forms.Button
    Friend WithEvents ctlLabel As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnMore = New System.Windows.Forms.Button
        Me.ctlLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnMore
        '
        Me.btnMore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMore.FlatStyle = WADServices.WADPropertyGridColors.cBGMoreButtonFlatStyle
        Me.btnMore.BackColor = WADServices.WADPropertyGridColors.cBGMoreButtonFill
        Me.btnMore.Font = New System.Drawing.Font(wadconst.GlobalConst.Fonts.EnhancedFontFamily, 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMore.Location = New System.Drawing.Point(240, 0)
        Me.btnMore.Name = "btnMore"
        Me.btnMore.Size = New System.Drawing.Size(24, 13)
        Me.btnMore.TabIndex = 5
        Me.btnMore.Text = "."
        Me.btnMore.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ctlLabel
        '
        Me.ctlLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlLabel.BackColor = WADServices.WADPropertyGridColors.cColorLabelBack
        Me.ctlLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlLabel.Font = New System.Drawing.Font(wadconst.GlobalConst.Fonts.EnhancedFontFamily, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlLabel.Location = New System.Drawing.Point(-1, -1)
        Me.ctlLabel.Name = "ctlLabel"
        Me.ctlLabel.Size = New System.Drawing.Size(264, 16)
        Me.ctlLabel.TabIndex = 24
        Me.ctlLabel.Text = "Label"
        '
        'ctlParameterCompositeLine
        '
        Me.Controls.Add(Me.btnMore)
        Me.Controls.Add(Me.ctlLabel)
        Me.Name = "ctlParameterCompositeLine"
        Me.Size = New System.Drawing.Size(264, 16)
        Me.ResumeLayout(False)

    End Sub

End Class
