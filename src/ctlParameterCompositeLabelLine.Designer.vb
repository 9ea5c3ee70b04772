Option Strict On
Option Explicit On 
Imports com.sap.bi.et.wad.WADServices
Imports com.sap.bi.et.wad.WADServices.WADPropertyGridColors
Imports com.sap.bi.et.wad.WADServices.PSParameterSet
Imports com.sap.bi.et.wad.wadconst
Imports com.sap.bi.et.wad.wadconst.GlobalConst

Partial Class ctlParameterCompositeLabelLine
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Erforderlich für den Windows Form-Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnMore As System.Windows.Forms.Button
    Friend WithEvents ctlLabel As System.Windows.Forms.Label

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten ist mit dem Code-Editor nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnMore = New System.Windows.Forms.Button
        Me.ctlLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnMore
        '
        Me.btnMore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMore.FlatStyle = CType(cBGMoreButtonFlatStyle, System.Windows.Forms.FlatStyle)
        Me.btnMore.BackColor = cBGMoreButtonFill
        Me.btnMore.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMore.Location = New System.Drawing.Point(240, 0)
        Me.btnMore.Name = "btnMore"
        Me.btnMore.Size = New System.Drawing.Size(15, 15)
        Me.btnMore.TabIndex = 5
        Me.btnMore.Text = "."
        Me.btnMore.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ctlLabel
        '
        Me.ctlLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlLabel.BackColor = cColorLabelBack
        Me.ctlLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlLabel.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlLabel.Location = New System.Drawing.Point(0, 0)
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
