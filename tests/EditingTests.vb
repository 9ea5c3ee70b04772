Imports com.sap.bi.et.wad.wadconst

''' <summary>
''' Editing in the grid's lines and fields (jobs 4-7, 11-13): the sample is shown in a
''' WADctlPropertiesTable and its editors are typed into, clicked and keyed as a user does.
''' </summary>
Public Class EditingTests

    ''' <summary>The grid's editor (line or field) of the parameter.</summary>
    Private Shared Function EditorOf(ByVal iRoot As Control, ByVal iParam As WADcParameterInstance) As WADfieldctlServices.IWADFieldCtl
        ' FindAll walks every control under iRoot. The first one that implements IWADFieldCtl and
        ' holds this very instance (compared with Is) is returned. If none is found the result is
        ' Nothing, and the caller fails on its first use.
        For Each lCtl As Control In FindAll(Of Control)(iRoot)
            Dim lEditor As WADfieldctlServices.IWADFieldCtl = TryCast(lCtl, WADfieldctlServices.IWADFieldCtl)
            If lEditor IsNot Nothing AndAlso lEditor.mPSParameter Is iParam Then Return lEditor
        Next
        Return Nothing
    End Function

    ''' <summary>Records the parameter's value each time the editor's PriorUpdate and PostUpdate reach the host.</summary>
    Private Shared Function Listen(ByVal iEditor As Object, ByVal iParam As WADcParameterInstance) As List(Of String)
        Dim lLog As New List(Of String)
        ' Each handler reads iParam.Value when its event arrives, so a prior entry shows the value
        ' before the write and a post entry the value after it. For example, job 4 logs "prior
        ' 400" and then "post 1".
        AddHandler CType(iEditor, IWADParameterUC).PriorUpdate, Sub(s, a) lLog.Add("prior " & iParam.Value)
        AddHandler CType(iEditor, IWADParameterUC).PostUpdate, Sub(s, a) lLog.Add("post " & iParam.Value)
        Return lLog
    End Function

    ''' <summary>Types into a text box in place of its whole text.</summary>
    Private Shared Sub Retype(ByVal iBox As TextBox, ByVal iText As String)
        ' Selecting all the text first makes the typed characters replace it instead of being
        ' added to it.
        iBox.Focus()
        iBox.SelectAll()
        TypeText(iBox, iText)
    End Sub

    ''' <summary>Answers the next modal dialog: picks the colour (unless Empty) and clicks the button.</summary>
    Private Shared Function AnswerDialog(ByVal iColor As Color, ByVal iButton As String) As Timer
        ' The WinForms timer ticks on the UI thread while the modal dialog's own loop runs. That
        ' is why it is started before the call that opens the dialog, which blocks until the
        ' dialog closes.
        Dim lTimer As New Timer()
        lTimer.Interval = 200
        AddHandler lTimer.Tick, Sub()
                                    For Each lForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        If Not lForm.Modal Then Continue For
                                        lTimer.Stop()
                                        ' The colour goes into the shared
                                        ' PSParameterSet.cColorDialog1 before the button is
                                        ' clicked. Color.Empty leaves it as it is.
                                        If Not iColor.IsEmpty Then PSParameterSet.cColorDialog1.Color = iColor
                                        FindAll(Of Button)(lForm).Find(Function(b) b.Text = iButton).PerformClick()
                                    Next
                                End Sub
        lTimer.Start()
        Return lTimer
    End Function

    ' Job 4
    <Fact>
    Public Sub TypingWritesTheValueBetweenPriorAndPostUpdate()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            Dim lWidth As WADcParameterInstance = Param(lSet, "WIDTH")
            Dim lEditor As WADfieldctlServices.IWADFieldCtl = EditorOf(lTable, lWidth)
            Dim lLog As List(Of String) = Listen(lEditor, lWidth)
            ' Each keystroke is written on its own. The letter is dropped and the test expects the
            ' value to end at 1234, so the first pair logged is "prior 400", "post 1" and the last
            ' entry is "post 1234".
            Retype(lEditor.EctlText, "12a345")
            Assert.Equal("1234", lWidth.Value)
            Assert.Equal("1234", CType(lEditor.EctlText, TextBox).Text)
            Assert.Equal({"prior 400", "post 1"}, lLog.Take(2))
            Assert.Equal("post 1234", lLog.Last())
            ' The edited value shows in the different font on the different background.
            Assert.Same(WADPropertyGridColors.cFontDifferent, lEditor.EctlText.Font)
            Assert.Equal(WADPropertyGridColors.cBGColorDifferent, lEditor.EctlText.BackColor)
        Finally
            lForm.Close()
        End Try
    End Sub

    ' Job 5
    <Fact>
    Public Sub DoubleClickSetsNotSetAndShowsTheDefault()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            Dim lWidth As WADcParameterInstance = Param(lSet, "WIDTH")
            Dim lEditor As WADfieldctlServices.IWADFieldCtl = EditorOf(lTable, lWidth)
            Dim lLog As List(Of String) = Listen(lEditor, lWidth)
            ' A double click logs one prior/post pair and writes %NV%. The box then shows the
            ' default, 300, in the not-set font and colour.
            Raise(lEditor.EctlText, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal("%NV%", lWidth.Value)
            Assert.Equal({"prior 400", "post %NV%"}, lLog)
            Assert.Equal("300", CType(lEditor.EctlText, TextBox).Text)
            Assert.Same(WADPropertyGridColors.cFontNotSet, lEditor.EctlText.Font)
            Assert.Equal(WADPropertyGridColors.cFGColorNotSet, lEditor.EctlText.ForeColor)
            ' A parameter whose default has no text goes back to not set too.
            Dim lVariables As WADcParameterInstance = Param(lSet, "VARIABLES")
            Dim lVarBox As TextBox = EditorOf(lTable, lVariables).EctlText
            ' The typed "a" gives VARIABLES a value first, so the double click has something to
            ' clear.
            TypeText(lVarBox, "a")
            Raise(lVarBox, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal("%NV%", lVariables.Value)
        Finally
            lForm.Close()
        End Try
    End Sub

    ' Job 6
    <Fact>
    Public Sub CheckboxClicksStepNotSetOppositeOriginal()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            Dim lVisible As WADcParameterInstance = Param(lSet, "VISIBLE")
            Dim lEditor As WADfieldctlServices.IWADFieldCtl = EditorOf(lTable, lVisible)
            Dim lLog As List(Of String) = Listen(lEditor, lVisible)
            Dim lSeen As New List(Of String)
            ' Starting from %NV%, four clicks step through "" (Off), X (On), %NV% shown as "On
            ' (default)", and back to "" (Off).
            For i As Integer = 1 To 4
                Raise(lEditor.EctlCheck, "OnClick", EventArgs.Empty)
                lSeen.Add(lVisible.Value & "|" & lEditor.EctlCheck.Text)
            Next
            Assert.Equal({"|Off", "X|On", "%NV%|On (default)", "|Off"}, lSeen)
            Assert.Equal({"prior %NV%", "post "}, lLog.Take(2))
        Finally
            lForm.Close()
        End Try
    End Sub

    ' Job 7
    <Fact>
    Public Sub ColourTypedOrPickedIsWritten()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            Dim lBack As WADcParameterInstance = Param(lSet, "BACKGROUND_COLOR")
            Dim lEditor As WADfieldctlServices.IWADFieldCtl = EditorOf(lTable, lBack)
            Dim lField As CtlColorField = lEditor.EctlColField
            Dim lLog As List(Of String) = Listen(lEditor, lBack)
            ' "0000ff" is written as "#0000FF". The "nonsense" that follows leaves the value alone
            ' and turns the text red.
            Retype(lField.ctlText, "0000ff")
            Assert.Equal("#0000FF", lBack.Value)
            Assert.Equal({"prior #FFFFE0", "post #0000FF"}, lLog)
            Retype(lField.ctlText, "nonsense")
            Assert.Equal("#0000FF", lBack.Value)
            Assert.Equal(Color.Red, lField.ctlText.ForeColor)
            ' A colour name is kept as typed, even where it reads as three hex pairs on the way.
            Retype(lField.ctlText, "DarkSeaGreen")
            Assert.Equal("DarkSeaGreen", lBack.Value)
            ' The answering timer must be running before btnMore, because the click blocks until
            ' the dialog closes. Pump then lets the pending messages run.
            AnswerDialog(Color.FromArgb(1, 2, 3), "OK")
            lField.btnMore.PerformClick()
            Pump()
            Assert.Equal("#010203", lBack.Value)
            Assert.Equal("#010203", lField.ctlText.Text)
        Finally
            lForm.Close()
        End Try
    End Sub

    ' Job 3 on the colour line
    <Fact>
    Public Sub FocusInTheColourFieldShowsItsExplanation()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            ' Focusing WIDTH first makes the later focus on the colour field a real change of
            ' focus. Pump delivers the focus events.
            EditorOf(lTable, Param(lSet, "WIDTH")).EctlText.Focus()
            Pump()
            EditorOf(lTable, Param(lSet, "BACKGROUND_COLOR")).EctlColField.ctlText.Focus()
            Pump()
            Assert.Equal("A colour name, #RRGGBB, (R,G,B), automatic or transparent.", lTable.txtParamExplanation.Text)
        Finally
            lForm.Close()
        End Try
    End Sub

    ' Job 11
    <Fact>
    Public Sub ShortcutsGiveHelpAndToggleTheModes()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        ' A trace listener captures the help messages. The expert and technical-name modes are
        ' saved here and restored in the Finally block.
        Dim lTrace As New IO.StringWriter()
        Dim lListener As New TextWriterTraceListener(lTrace)
        Dim lSettings As PubSettings = PubSettings.AppSettings
        Dim lExpert As Boolean = lSettings.ExpertMode
        Dim lTech As Boolean = lSettings.TechNameMode
        Trace.Listeners.Add(lListener)
        Try
            Dim lText As WADctlQSTextBox = EditorOf(lTable, Param(lSet, "WIDTH")).EctlText
            ' F1 asks for help on the parameter, Shift+F1 on the object, and Ctrl+Shift+E and
            ' Ctrl+Shift+T toggle the two modes.
            Assert.True(PressKey(lText, Keys.F1).Handled)
            Assert.True(PressKey(lText, Keys.F1 Or Keys.Shift).Handled)
            PressKey(lText, Keys.E Or Keys.Control Or Keys.Shift)
            PressKey(lText, Keys.T Or Keys.Control Or Keys.Shift)
            ' The listener is flushed so that everything written so far is in lTrace before it is
            ' read.
            lListener.Flush()
            Assert.Contains("Help requested: paramter WIDTH", lTrace.ToString())
            Assert.Contains("Help requested: object_bi CHART", lTrace.ToString())
            Assert.Equal(Not lExpert, lSettings.ExpertMode)
            Assert.Equal(Not lTech, lSettings.TechNameMode)
        Finally
            Trace.Listeners.Remove(lListener)
            lSettings.ExpertMode = lExpert
            lSettings.TechNameMode = lTech
            lForm.Close()
        End Try
    End Sub

    ' Job 12
    <Fact>
    Public Sub LabelClickFocusesTheEditorAndShowsTheExplanation()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            Dim lHeight As WADcParameterInstance = Param(lSet, "HEIGHT")
            Dim lLine As WADctlParameterLine = CType(EditorOf(lTable, lHeight), WADctlParameterLine)
            ' Clicking the label moves focus to the line's text box and shows HEIGHT's
            ' explanation.
            Raise(lLine.ctlLabel, "OnClick", EventArgs.Empty)
            Assert.True(lLine.EctlText.Focused)
            Assert.Equal(lHeight.ParameterExplanation, lTable.txtParamExplanation.Text)
            ' GetLine called with these arguments gives a UC that is a WADctlParameterLabel
            ' showing the caption.
            Dim lHeader As IWADParameterUC = WADctlParameterLine.GetLine(Param(lSet, "WIDTH"), 0, 0, 200, 16, False, -1, 1, True)
            Assert.Equal("Width", CType(lHeader.UC, WADctlParameterLabel).ctlText.Text)
        Finally
            lForm.Close()
        End Try
    End Sub

    ' Job 13
    <Fact>
    Public Sub ReadOnlyParameterGetsADisabledEditor()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            ' The read-only ITEM_NAME is disabled and shows its value on the read-only background.
            Dim lText As WADctlQSTextBox = EditorOf(lTable, Param(lSet, "ITEM_NAME")).EctlText
            Assert.False(lText.Enabled)
            Assert.Equal(WADPropertyGridColors.cBGColorReadonly, lText.BackColor)
            Assert.Equal("CHART_1", CType(lText, TextBox).Text)
            Assert.True(EditorOf(lTable, Param(lSet, "WIDTH")).EctlText.Enabled)
        Finally
            lForm.Close()
        End Try
    End Sub

    ' The filter each display type gets, the "same" look for the default text, and a composite's field.
    <Fact>
    Public Sub EachTextTypeFiltersAndAFieldWritesLikeALine()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            Dim lOpacity As WADcParameterInstance = Param(lSet, "OPACITY")
            ' "0,5.5x" becomes "0,55": the second separator and the letter are dropped.
            Retype(EditorOf(lTable, lOpacity).EctlText, "0,5.5x")
            Assert.Equal("0,55", lOpacity.Value)
            Dim lHeight As WADcParameterInstance = Param(lSet, "HEIGHT")
            ' In HEIGHT the range and list signs stay, while the letter and the dot are dropped.
            Retype(EditorOf(lTable, lHeight).EctlText, "200-400;x.")
            Assert.Equal("200-400;", lHeight.Value)
            Dim lStart As WADcParameterInstance = Param(lSet, "START_DATE")
            ' A backspace over the whole selected text leaves the date at 20260301.
            Retype(EditorOf(lTable, lStart).EctlText, ChrW(8))
            Assert.Equal("20260301", lStart.Value)
            Dim lWidth As WADctlQSTextBox = EditorOf(lTable, Param(lSet, "WIDTH")).EctlText
            ' Typing 300, the default, gives the same font.
            Retype(lWidth, "300")
            Assert.Same(WADPropertyGridColors.cFontSame, lWidth.Font)

            Dim lTop As WADcParameterInstance = Param(lSet, "MARGINS/TOP")
            ' A child of the MARGINS composite gets a WADctlParameterField. It filters, logs and
            ' clears just like a line does.
            Dim lField As WADfieldctlServices.IWADFieldCtl = EditorOf(lTable, lTop)
            Assert.IsType(Of WADctlParameterField)(lField)
            Dim lLog As List(Of String) = Listen(lField, lTop)
            Retype(lField.EctlText, "7x")
            Assert.Equal("7", lTop.Value)
            Assert.Equal({"prior 5", "post 7"}, lLog)
            Raise(lField.EctlText, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal("%NV%", lTop.Value)
        Finally
            lForm.Close()
        End Try
    End Sub

    ' The checkbox steps from a set value, and the colour forms and a cancelled dialog.
    <Fact>
    Public Sub CheckboxFromASetValueAndColourForms()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            Dim lShow As WADcParameterInstance = Param(lSet, "TOOLTIP_SETTINGS/SHOW_TOOLTIP")
            Dim lCheck As WADctlQSCheckBox = EditorOf(lTable, lShow).EctlCheck
            Dim lSeen As New List(Of String)
            ' SHOW_TOOLTIP starts set, and three clicks step it through %NV%, "" and X.
            For i As Integer = 1 To 3
                Raise(lCheck, "OnClick", EventArgs.Empty)
                lSeen.Add(lShow.Value)
            Next
            Assert.Equal({"%NV%", "", "X"}, lSeen)
            ' Going through Indeterminate and then Unchecked shows the text Off.
            lCheck.CheckState = CheckState.Indeterminate
            lCheck.CheckState = CheckState.Unchecked
            Assert.Equal("Off", lCheck.Text)

            Dim lBack As WADcParameterInstance = Param(lSet, "BACKGROUND_COLOR")
            ' The field is built directly with GetField and added to the form so that it can take
            ' focus.
            Dim lField As CtlColorField = CType(WADctlParameterField.GetField(lBack, 0, 0, 200, 16, False), CtlColorField)
            lForm.Controls.Add(lField)
            lSeen.Clear()
            For Each lTyped As String In New String() {"red", "#00ff00", "(12,34,56)", "automatic", "transparent"}
                Retype(lField.ctlText, lTyped)
                lSeen.Add(lBack.Value)
            Next
            ' A name is written in its proper case, hex is made upper case, and (R,G,B) becomes
            ' hex. "automatic" and "transparent" become -2 and -1.
            Assert.Equal({"Red", "#00FF00", "#123456", "-2", "-1"}, lSeen)
            ' Cancelling the dialog leaves the value from "transparent", -1, in place.
            AnswerDialog(Color.FromArgb(1, 2, 3), "Cancel")
            Raise(lField.ctlPanel, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal("-1", lBack.Value)
        Finally
            lForm.Close()
        End Try
    End Sub
End Class
