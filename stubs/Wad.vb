' Stand-in for the designer program's shared user-interface helpers in com.sap.bi.et.wad: its
' message box and the glyphs and colours of the property grid.
Namespace com.sap.bi.et.wad

    Public Class Message
        ''' <summary>Shows a modal message box and returns the answer.</summary>
        Public Shared Function MsgBox(ByVal iPrompt As String, Optional ByVal iStyle As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal iTitle As Object = Nothing) As MsgBoxResult
            Return Interaction.MsgBox(iPrompt, iStyle, iTitle)
        End Function
    End Class

    Public Class PropColors
        Public Shared cImgExpanded As Image = Glyph("-")
        Public Shared cImgExpand As Image = Glyph("+")
        Public Shared cImgDeleteRow As Image = Glyph("x")
        Public Shared cImgInsertRow As Image = Glyph("*")
        Public Shared cImgMoveUp As Image = Glyph("^")
        Public Shared cImgMoveDown As Image = Glyph("v")
        Public Shared cImgHeadNotSelected As Image = Glyph("")
        Public Shared cImgHeadSelected As Image = Glyph(">")
        Public Shared cImgHeadPlain As Image = Glyph("*")
        Public Shared cColorCollPanelHugeBackColor As Color = Color.LightYellow

        ''' <summary>Recolours every pixel of colour iFrom to iTo, in place.</summary>
        Public Shared Sub ExchangeColor(ByVal iBmp As Bitmap, ByVal iFrom As Color, ByVal iTo As Color)
            For x As Integer = 0 To iBmp.Width - 1
                For y As Integer = 0 To iBmp.Height - 1
                    If iBmp.GetPixel(x, y).ToArgb() = iFrom.ToArgb() Then iBmp.SetPixel(x, y, iTo)
                Next
            Next
        End Sub

        Private Shared Function Glyph(ByVal iText As String) As Image
            Dim lBmp As New Bitmap(11, 11)
            Using g As Graphics = Graphics.FromImage(lBmp), f As New Font(FontFamily.GenericSansSerif, 7.0!, FontStyle.Bold)
                g.Clear(Color.Transparent)
                g.DrawString(iText, f, Brushes.Black, -1, -1)
            End Using
            Return lBmp
        End Function
    End Class

End Namespace

' Stand-in for the designer program's form classes (com.sap.bi.et.wad.ui.Forms).
Namespace com.sap.bi.et.wad.ui.Forms

    Public Class Form
        Inherits System.Windows.Forms.Form
    End Class

    Public Class Panel
        Inherits System.Windows.Forms.Panel
    End Class

    ''' <summary>A label that can take the focus.</summary>
    Public Class AccessibleLabel
        Inherits System.Windows.Forms.Label

        Public Sub New()
            SetStyle(ControlStyles.Selectable, True)
        End Sub
    End Class

    Public Class PictureBox
        Inherits System.Windows.Forms.PictureBox
    End Class

End Namespace
