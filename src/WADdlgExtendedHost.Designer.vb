Partial Class WADdlgExtendedHost
    Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Overrides Protected Sub Dispose(ByVal disposing As Boolean)
		Debug.Print("WADdlgExtendedHost.Dispose")
		If disposing Then
			If Not (components Is Nothing) Then
						components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents btnMore As System.Windows.Forms.CheckBox
	Friend WithEvents ctlLabel As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.btnMore = New System.Windows.Forms.CheckBox
		Me.ctlLabel = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'btnMore
		'
		Me.btnMore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnMore.Appearance = System.Windows.Forms.Appearance.Button
		Me.btnMore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.btnMore.Font = New System.Drawing.Font(wadconst.GlobalConst.Fonts.EnhancedFontFamily, 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.btnMore.Location = New System.Drawing.Point(240, 0)
		Me.btnMore.Name = "btnMore"
		Me.btnMore.Size = New System.Drawing.Size(24, 15)
		Me.btnMore.TabIndex = 5
		Me.btnMore.Text = "."
		Me.btnMore.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'ctlLabel
		'
		Me.ctlLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ctlLabel.BackColor = System.Drawing.Color.Magenta
		Me.ctlLabel.Font = New System.Drawing.Font(wadconst.GlobalConst.Fonts.EnhancedFontFamily, 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ctlLabel.Location = New System.Drawing.Point(1, 1)
		Me.ctlLabel.Name = "ctlLabel"
		Me.ctlLabel.Size = New System.Drawing.Size(264, 15)
		Me.ctlLabel.TabIndex = 24
		Me.ctlLabel.Text = "Label"
		'
		'frmExtendedHost
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(256, 157)
		Me.Controls.Add(Me.btnMore)
		Me.Controls.Add(Me.ctlLabel)
		Me.Name = "frmExtendedHost"
		Me.ResumeLayout(False)

	End Sub

End Class
