' Stand-in for the designer program's common controls (com.sap.bi.et.common.BExControls): the text
' box with its input filter, and the read-only text box.
Namespace com.sap.bi.et.common.BExControls

    Public Interface IBExBCRestriction
        Enum BExBCRestrictionMode
            off
            none
            DigitOnly
            DecimalOnly
            IntervalOnly
            NoPromptNorEmpty
        End Enum
    End Interface

    Public Class BExControlsConst
        Enum EnumRegMode
            none
            notReg
        End Enum
    End Class

    ''' <summary>
    ''' A text box whose typed keys pass the input filter of its RestrictionMode.
    ''' </summary>
    Public Class BExBCTextBox
        Inherits TextBox

        Public Property UseNativeCasing As Boolean = True
        Public Property RestrictionMode As IBExBCRestriction.BExBCRestrictionMode = IBExBCRestriction.BExBCRestrictionMode.none
        Public Property Charlist As String
        Public Property InitReg As String
        Public Property RegKeyAppKey As String
        Public Property RegKeyValueKey As String
        Public Property RegMode As BExControlsConst.EnumRegMode

        ''' <summary>Shows iText even where the filter would refuse it.</summary>
        Public Sub SetTextForced(ByVal iText As String, ByVal iSettingDefaultValue As Boolean)
            MyBase.Text = iText
        End Sub

        ''' <summary>
        ''' Ctrl+Space types a space on Windows; under Mono on X11 it arrives as character 0, so it
        ''' is handed on as the space the callers' key handlers look for.
        ''' </summary>
        Protected Overrides Function ProcessKeyEventArgs(ByRef m As Message) As Boolean
            If m.Msg = &H102 AndAlso m.WParam = IntPtr.Zero AndAlso (ModifierKeys And Keys.Control) = Keys.Control Then m.WParam = New IntPtr(32)
            Return MyBase.ProcessKeyEventArgs(m)
        End Function

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If Not Char.IsControl(e.KeyChar) AndAlso Not Accepts(e.KeyChar) Then e.Handled = True
            If e.KeyChar = ChrW(8) AndAlso RestrictionMode = IBExBCRestriction.BExBCRestrictionMode.NoPromptNorEmpty _
                AndAlso TextLength - Math.Max(SelectionLength, 1) <= 0 Then e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub

        ''' <summary>True when the mode lets the typed character in.</summary>
        Private Function Accepts(ByVal iChar As Char) As Boolean
            Select Case RestrictionMode
                Case IBExBCRestriction.BExBCRestrictionMode.DigitOnly
                    Return Char.IsDigit(iChar)
                Case IBExBCRestriction.BExBCRestrictionMode.DecimalOnly
                    Return Char.IsDigit(iChar) OrElse iChar = "-"c OrElse
                        ((iChar = "."c OrElse iChar = ","c) AndAlso Text.IndexOfAny(New Char() {"."c, ","c}) < 0)
                Case IBExBCRestriction.BExBCRestrictionMode.IntervalOnly
                    Return Char.IsDigit(iChar) OrElse iChar = "-"c OrElse iChar = ";"c OrElse iChar = " "c
                Case IBExBCRestriction.BExBCRestrictionMode.NoPromptNorEmpty
                    Return iChar <> "?"c
                Case Else
                    Return True
            End Select
        End Function
    End Class

    ''' <summary>A read-only text box.</summary>
    Public Class BExBCReadOnlyTextBox
        Inherits TextBox

        Public Sub New()
            [ReadOnly] = True
        End Sub
    End Class

End Namespace
