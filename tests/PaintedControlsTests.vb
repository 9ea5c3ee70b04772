''' <summary>
''' The painted buttons and bracket panels (WADODQuad*, WADODKlammer, WADODKlammer2) drawn to a
''' bitmap, checked at pixels their OnPaint code determines.
''' </summary>
Public Class PaintedControlsTests

    ''' <summary>
    ''' Draws the control and compares the pixels at the given (x, y, colour) triples; a mismatch
    ''' shows every checked point with its expected and drawn colour.
    ''' </summary>
    Private Shared Sub Check(ByVal iControl As Control, ByVal ParamArray iPoints() As Object)
        Dim lBmp As New Bitmap(iControl.Width, iControl.Height)
        iControl.DrawToBitmap(lBmp, New Rectangle(0, 0, iControl.Width, iControl.Height))
        Dim lExpected As String = iControl.GetType().Name & ":"
        Dim lDrawn As String = lExpected
        For i As Integer = 0 To iPoints.Length - 1 Step 3
            Dim lAt As String = " " & CStr(iPoints(i)) & "," & CStr(iPoints(i + 1)) & "="
            lExpected &= lAt & Hex(CType(iPoints(i + 2), Color).ToArgb())
            lDrawn &= lAt & Hex(lBmp.GetPixel(CInt(iPoints(i)), CInt(iPoints(i + 1))).ToArgb())
        Next
        lBmp.Dispose()
        Assert.Equal(lExpected, lDrawn)
    End Sub

    Private Shared Function Lime() As Bitmap
        Dim lBmp As New Bitmap(4, 4)
        Using g As Graphics = Graphics.FromImage(lBmp)
            g.Clear(Color.Lime)
        End Using
        Return lBmp
    End Function

    ''' <summary>A 20 x 20 button with focus shown and the mouse over it.</summary>
    Private Shared Function Hovered(Of T As Button)(ByVal iButton As T) As T
        iButton.Size = New Size(20, 20)
        CallByName(iButton, "HasFocus", CallType.Let, True)
        Raise(iButton, "OnMouseEnter", EventArgs.Empty)
        Return iButton
    End Function

    <Fact>
    Public Sub PaintedControlsDrawBevelHoverFocusAndBrackets()
        Dim lRed As Color = Color.Red, lBlue As Color = Color.Blue, lBlack As Color = Color.Black, lSilver As Color = Color.Silver
        ' Framed buttons: black outline, Color1 top/left and Color2 bottom/right inside it,
        ' silver hover fill, dotted focus rectangle from 2,2 to 17,17.
        Dim b1 As New WADODQuadButton() : b1.Color1 = lRed : b1.Color2 = lBlue
        Dim b2 As New WADODQuadButton2() : b2.Color1 = lRed : b2.Color2 = lBlue
        Dim b3 As New WADODQuadButtonIcon2() : b3.Color1 = lRed : b3.Color2 = lBlue
        For Each lButton As Button In New Button() {b1, b2, b3}
            Check(Hovered(lButton), 0, 0, lBlack, 19, 19, lBlack, 5, 1, lRed, 1, 5, lRed, 5, 18, lBlue, 18, 5, lBlue, 17, 17, lBlack, 10, 10, lSilver)
        Next
        ' Borderless: the bevel on the outer pixels, focus rectangle from 1,1 to 18,18; the image
        ' variant draws its Image at 0,0 over the bevel and focus rectangle.
        Dim b4 As New WADODQuadButtonBorderless() : b4.Color1 = lRed : b4.Color2 = lBlue
        Check(Hovered(b4), 5, 0, lRed, 0, 5, lRed, 5, 19, lBlue, 19, 5, lBlue, 1, 1, lBlack, 18, 18, lBlack, 10, 10, lSilver)
        Dim b5 As New WADODQuadButtonBorderlessImage() : b5.Color1 = lRed : b5.Color2 = lBlue : b5.Image = Lime()
        Check(Hovered(b5), 5, 0, lRed, 0, 5, lRed, 5, 19, lBlue, 19, 5, lBlue, 1, 1, Color.Lime, 18, 18, lBlack, 10, 10, lSilver)
        ' Icon button: no bevel, fill from 1,1, Image at 0,0 under the focus rectangle.
        Dim b6 As New WADODQuadIconButton() : b6.Image = Lime()
        Check(Hovered(b6), 1, 1, Color.Lime, 2, 2, lBlack, 17, 17, lBlack, 10, 10, lSilver)

        ' Brackets, 30 x 90 on yellow: outline Red, fill Blue. The diagonal runs from 0,0 to 20,80
        ' (through 10,40); the quarter circle centred at 30,80 fills 27,87.
        For Each lName As String In New String() {"Ellipse", "DiagCirc", "DiagCircLine", "DiagCirc2", "Image", "Ellipse2"}
            Dim lPanels As New List(Of Panel)
            If lName <> "Ellipse2" Then
                Dim k As New WADODKlammer() : k.Color1 = lRed : k.Color2 = lBlue
                k.DrawingType = CType([Enum].Parse(GetType(WADODKlammer.EnumDrawingType), lName), WADODKlammer.EnumDrawingType)
                lPanels.Add(k)
            End If
            If lName <> "Image" Then
                Dim k2 As New WADODKlammer2() : k2.ColorLine = lRed : k2.ColorFill = lBlue
                k2.DrawingType = CType([Enum].Parse(GetType(WADODKlammer2.EnumDrawingType), lName), WADODKlammer2.EnumDrawingType)
                lPanels.Add(k2)
            End If
            For Each lPanel As Panel In lPanels
                lPanel.Size = New Size(30, 90)
                lPanel.BackColor = Color.Yellow
                Select Case lName
                    Case "Ellipse" : Check(lPanel, 29, 1, lBlue, 0, 5, lBlue, 1, 88, Color.Yellow)
                    Case "Ellipse2" : Check(lPanel, 29, 1, lBlue, 0, 5, lRed, 1, 88, Color.Yellow)
                    Case "DiagCirc" : Check(lPanel, 28, 2, lBlue, 10, 40, lBlue, 2, 60, Color.Yellow, 27, 87, lBlue)
                    Case "DiagCircLine" : Check(lPanel, 28, 2, Color.Yellow, 10, 40, lRed, 2, 60, Color.Yellow, 27, 87, Color.Yellow)
                    Case "DiagCirc2" : Check(lPanel, 28, 2, lBlue, 10, 40, lRed, 2, 60, Color.Yellow, 27, 87, lBlue)
                    ' The 8 x 8 placeholders, #D4D0C8, recoloured to white by the shared constructor:
                    ' the top one at the top left, the bottom one at the bottom left.
                    Case "Image" : Check(lPanel, 3, 3, Color.White, 3, 87, Color.White, 12, 3, Color.Yellow)
                End Select
            Next
        Next
    End Sub

    <Fact>
    Public Sub HoverFillOnlyOnSystemControlBackAndFocusRectangleOnlyWhenFocused()
        ' The same colour value under another name gets no silver hover fill.
        Dim lPlain As Color = Color.FromArgb(SystemColors.Control.ToArgb())
        Dim b1 As New WADODQuadButton2() : b1.BackColor = lPlain
        Check(Hovered(b1), 10, 10, lPlain)
        ' Leaving again drops the hover fill; without HasFocus or focus there are no dots.
        Dim b2 As New WADODQuadButton()
        b2.Size = New Size(20, 20)
        Raise(b2, "OnMouseEnter", EventArgs.Empty)
        Raise(b2, "OnMouseLeave", EventArgs.Empty)
        Check(b2, 10, 10, SystemColors.Control, 17, 17, SystemColors.Control)
        ' Real keyboard focus shows the focus rectangle as HasFocus does.
        Dim lForm As Form = Show(b2, 100, 100)
        Try
            b2.Focus()
            Pump()
            Assert.True(b2.Focused)
            Check(b2, 17, 17, Color.Black)
        Finally
            lForm.Close()
        End Try
    End Sub
End Class
