' Stand-in for the designer program's constants and settings (com.sap.bi.et.wad.wadconst): the
' built-in texts, fonts and key shortcuts, the user's settings and the dialog starter.
Namespace com.sap.bi.et.wad.wadconst

    ''' <summary>
    ''' The designer's texts. Only the built-in (default) texts are here: the default text is
    ''' returned with &amp;1 replaced by the first argument.
    ''' </summary>
    Public Class WADR3Text
        Public Const cOK As String = "OK"
        Public Const cCANCEL As String = "Cancel"
        Public Const cDEFAULT As String = "(default)"

        Public Shared Function WADText(ByVal iId As String, ByVal iDefault As String, ByVal ParamArray iArgs() As String) As String
            Dim lText As String = iDefault
            If iArgs IsNot Nothing AndAlso iArgs.Length > 0 Then lText = lText.Replace("&1", iArgs(0))
            Return lText
        End Function
    End Class

    Public Class GlobalConst
        Public Const cNOVALUEFixText As String = "(no value)"
        Public Const cMANDATORYFixText As String = "(mandatory)"

        ''' <summary>The caption of a value that is not set, so its default applies.</summary>
        Public Shared Function cNoValueText(ByVal iText As String) As String
            Return iText & " " & WADR3Text.cDEFAULT
        End Function

        Public Class Fonts
            Public Shared EnhancedFontFamily As String = "Microsoft Sans Serif"
        End Class

        ''' <summary>One key combination.</summary>
        Public Class KeyShortCut
            Private ReadOnly mKeys As Keys

            Public Sub New(ByVal iKeys As Keys)
                mKeys = iKeys
            End Sub

            Public Function isKey(ByVal e As KeyEventArgs) As Boolean
                Return e IsNot Nothing AndAlso e.KeyData = mKeys
            End Function
        End Class

        Public Class KeyShortCuts
            Public Shared cHelpBIParameters As New KeyShortCut(Keys.F1)
            Public Shared cHelpBIItems As New KeyShortCut(Keys.F1 Or Keys.Shift)
            Public Shared cToggleExpertMode As New KeyShortCut(Keys.E Or Keys.Control Or Keys.Shift)
            Public Shared cToggleDisplayMode As New KeyShortCut(Keys.T Or Keys.Control Or Keys.Shift)
            Public Shared cSpace As New KeyShortCut(Keys.Space)
            Public Shared cTab As New KeyShortCut(Keys.Tab)
            Public Shared cDelete As New KeyShortCut(Keys.Delete)
        End Class
    End Class

    ''' <summary>The user's settings of the designer.</summary>
    Public Class PubSettings
        Private Shared ReadOnly mAppSettings As New PubSettings()

        Public Shared ReadOnly Property AppSettings() As PubSettings
            Get
                Return mAppSettings
            End Get
        End Property

        ''' <summary>Free text is allowed where a value list is offered.</summary>
        Public ExpertMode As Boolean
        ''' <summary>Hidden parameters are shown too.</summary>
        Public UnhideHidden As Boolean
        ''' <summary>A deleted collection row keeps its line, so the row numbers stay.</summary>
        Public CollectionsStableIndex As Boolean
        ''' <summary>Technical names and keys are shown instead of texts.</summary>
        Public TechNameMode As Boolean

        Public Sub ToggleExpertMode()
            ExpertMode = Not ExpertMode
        End Sub

        Public Sub ToggleTechNameMode()
            TechNameMode = Not TechNameMode
        End Sub
    End Class

    ''' <summary>
    ''' Shows the designer's dialogs modally and returns their result. A dialog is shown at the size it
    ''' was laid out for: its content is built before it loads, and Mono's wider default font would
    ''' otherwise scale that content a second time.
    ''' </summary>
    Public Class WADDialogStarter
        Public Shared Function ShowDialog(ByVal iDlg As Form, ByVal iOwner As IWin32Window, ByVal iArg3 As Object, ByVal iArg4 As Object) As DialogResult
            iDlg.AutoScale = False
            Return iDlg.ShowDialog(iOwner)
        End Function

        Public Shared Function ShowDialog(ByVal iDlg As CommonDialog, ByVal iOwner As IWin32Window, ByVal iArg3 As Object, ByVal iArg4 As Object) As DialogResult
            Return iDlg.ShowDialog(iOwner)
        End Function
    End Class

End Namespace
