Imports System.IO
Imports com.sap.bi.et.wad.wadconst

''' <summary>
''' Value help: the drop-downs (job 8), the "..." value help dialog (job 9) and the sub-dialog popup
''' (job 10), driven through the grid as the host fills it with the sample.
''' </summary>
Public Class ValueHelpTests

#Region "Helpers"
    ''' <summary>Reads the item-type definitions beside the tests, or the given file.</summary>
    Private Shared Sub UseDefinitions(Optional ByVal iFile As String = Nothing)
        ' Loads item-type definitions globally. Tests that switch to their own file call this
        ' again in Finally with no argument, which falls back to the file beside the test
        ' assembly.
        WADcMDParam.LoadDefinitions(If(iFile, Path.Combine(TestFolder, "ItemTypeDefinitions.xml")))
    End Sub

    ''' <summary>The editor line of a parameter below iRoot.</summary>
    Private Shared Function LineOf(ByVal iRoot As Control, ByVal iParam As WADcParameterInstance) As WADctlParameterLine
        ' Plain lines hold the parameter in EctlText's Tag, and drop-down lines hold it in
        ' EctlTSDD's Tag. EctlTSDD is Nothing on plain lines, hence the guard.
        Return FindAll(Of WADctlParameterLine)(iRoot).Find(Function(l) l.EctlText.Tag Is iParam OrElse (l.EctlTSDD IsNot Nothing AndAlso l.EctlTSDD.Tag Is iParam))
    End Function

    ''' <summary>Records "prior value" and "post value" for each update the editor reports.</summary>
    Private Shared Function Track(ByVal iEditor As IWADParameterUC, ByVal iParam As WADcParameterInstance) As List(Of String)
        ' The handlers read iParam.Value when each event fires, so "prior" records the old value
        ' and "post" the new one.
        Dim lEvents As New List(Of String)
        AddHandler iEditor.PriorUpdate, Sub(s, a) lEvents.Add("prior " & iParam.Value)
        AddHandler iEditor.PostUpdate, Sub(s, a) lEvents.Add("post " & iParam.Value)
        Return lEvents
    End Function

    ''' <summary>Runs iAction once from a timer tick, that is while a modal window is open.</summary>
    Private Shared Sub Later(ByVal iAction As Action)
        ' A Forms timer ticks on the UI thread, and a modal dialog's message loop keeps
        ' dispatching ticks. The action therefore runs while PerformClick is still blocked in
        ' ShowDialog.
        Dim lTimer As New Timer()
        lTimer.Interval = 200
        AddHandler lTimer.Tick, Sub()
                                    ' The timer is stopped before the action runs, so an action
                                    ' that opens another modal window cannot be entered a second
                                    ' time.
                                    lTimer.Stop()
                                    iAction()
                                End Sub
        lTimer.Start()
    End Sub

    ''' <summary>Disposes the form and any window a failed step left open.</summary>
    Private Shared Sub CloseAll(ByVal iForm As Form)
        ' Disposing a form removes it from OpenForms, so the loop enumerates a copy of the
        ' collection.
        For Each lForm As Form In New ArrayList(Application.OpenForms)
            lForm.Dispose()
        Next
        iForm.Dispose()
    End Sub

    ''' <summary>Answers every message box while it runs, counting them.</summary>
    Private Shared Function DismissMessages(ByVal iMessages As List(Of String)) As Timer
        ' Every 100 ms, records the open message box's caption and clicks its first button. It
        ' keeps running until the caller disposes it.
        Dim lTimer As New Timer()
        lTimer.Interval = 100
        AddHandler lTimer.Tick, Sub()
                                    Dim lBox As Form = OpenForm("MessageBoxForm")
                                    If lBox Is Nothing Then Return
                                    iMessages.Add(lBox.Text)
                                    FindAll(Of Button)(lBox)(0).PerformClick()
                                End Sub
        lTimer.Start()
        Return lTimer
    End Function

    ''' <summary>
    ''' Matches either the form's Name or its type name, so dialogs can be found whichever of the
    ''' two carries the given name.
    ''' </summary>
    Private Shared Function OpenForm(ByVal iName As String) As Form
        For Each lForm As Form In Application.OpenForms
            If lForm.Name = iName OrElse lForm.GetType().Name = iName Then Return lForm
        Next
        Return Nothing
    End Function

    ''' <summary>Picks a row of the open "F4:PARAM" value help dialog and presses a button; no dialog, nothing done.</summary>
    Private Shared Sub AnswerValueHelp(ByVal iRow As Integer, ByVal iButton As String)
        ' Selects the row in the dialog's first list box, then clicks the button whose text
        ' matches. A missing button makes Find return Nothing and the click throw.
        Dim lDialog As Form = OpenForm("F4ParamDialog")
        If lDialog Is Nothing Then Return
        FindAll(Of ListBox)(lDialog)(0).SelectedIndex = iRow
        FindAll(Of Button)(lDialog).Find(Function(b) b.Text = iButton).PerformClick()
    End Sub

    ''' <summary>Opens the drop-down's list with its button and picks the row of the key with Enter.</summary>
    Private Shared Sub PickRow(ByVal iCombo As WADctlTSDDComboBox, ByVal iKey As String)
        ' The combo's first button opens its list window, found by name. The loop does not stop at
        ' a match, so when several rows start with the key and a space, the last one is picked.
        ' Enter is delivered through OnKeyDown.
        FindAll(Of Button)(iCombo)(0).PerformClick()
        Pump()
        Dim lList As ListBox = FindAll(Of ListBox)(OpenForm("BExBCTwoColumnDropDownList"))(0)
        For i As Integer = 0 To lList.Items.Count - 1
            If lList.Items(i).ToString().StartsWith(iKey & " ") Then lList.SelectedIndex = i
        Next
        PressKey(lList, Keys.Enter)
    End Sub

    ''' <summary>A parameter set of one item with the given definitions (params of item type T) and values.</summary>
    Private Shared Function SmallSet(ByVal iDefinitions As String, ByVal iParams As String) As WADcParameterSet
        ' Both files are rewritten in the same temporary folder on every call, and the global
        ' definitions switch to the small file. Callers therefore restore them with
        ' UseDefinitions().
        Dim lDir As String = Path.Combine(Path.GetTempPath(), "ValueHelpTests")
        Directory.CreateDirectory(lDir)
        File.WriteAllText(Path.Combine(lDir, "defs.xml"), "<definitions><itemtype name=""T"">" & iDefinitions & "</itemtype></definitions>")
        File.WriteAllText(Path.Combine(lDir, "set.xml"), "<bi:bisp xmlns:bi=""" & PSParameterSet.cNamespace & """><bi:item type=""T"" name=""T_1""><bi:parameterset><bi:param name=""ITEM"">" & iParams & "</bi:param></bi:parameterset></bi:item></bi:bisp>")
        UseDefinitions(Path.Combine(lDir, "defs.xml"))
        Return New WADcParameterSet(Path.Combine(lDir, "set.xml"))
    End Function
#End Region

    <Fact>
    Public Sub DropDownPickWritesKeyAndText()
        UseDefinitions()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lParam As WADcParameterInstance = Param(lSet, "ALIGNMENT")
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            ' ALIGNMENT is a drop-down line whose edit box shows the text "Center" and not the
            ' key.
            Dim lLine As WADctlParameterLine = LineOf(lTable, lParam)
            Dim lEdit As TextBox = FindAll(Of TextBox)(lLine.EctlTSDD)(0)
            Assert.Equal("Center", lEdit.Text)
            lEdit.Focus()
            Pump()
            ' Tracking starts after the focus step, so only the pick's own updates are recorded:
            ' exactly one prior/post pair.
            Dim lEvents As List(Of String) = Track(lLine, lParam)
            PickRow(lLine.EctlTSDD, "RIGHT")
            Assert.Equal("RIGHT", lParam.Value)
            Assert.Equal("Right", lParam.GetAttribute("text"))
            Assert.Equal("Right", lEdit.Text)
            Assert.Equal({"prior CENTER", "post RIGHT"}, lEvents.ToArray())
            Assert.Equal(WADPropertyGridColors.cBGColorDifferent, lLine.EctlTSDD.BackColor)
        Finally
            CloseAll(lForm)
        End Try
    End Sub

    <Fact>
    Public Sub ListBoxPickWritesKeyAndText()
        UseDefinitions()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lParam As WADcParameterInstance = Param(lSet, "CHART_TYPE")
        Dim lPanel As New Panel()
        Dim lForm As Form = Show(lPanel, 300, 100)
        Try
            ' The list box is built directly on the parameter with a host panel, without a grid.
            Dim lBox As New WADctlTSDDListBox(lParam, lPanel)
            lBox.Focus()
            Pump()
            Assert.Equal(4, lBox.Items.Count)
            ' Selecting row 3 writes both the key and its text at once; no confirming key is
            ' needed.
            lBox.SelectedIndex = 3
            Assert.Equal("PIE", lParam.Value)
            Assert.Equal("Pie chart", lParam.GetAttribute("text"))
            Assert.Equal(WADPropertyGridColors.cBGColorDifferent, lBox.BackColor)
        Finally
            CloseAll(lForm)
        End Try
    End Sub

    <Fact>
    Public Sub ValueHelpButtonWritesChosenValue()
        UseDefinitions()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lParam As WADcParameterInstance = Param(lSet, "DATA_PROVIDER")
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            Dim lLine As WADctlParameterLine = LineOf(lTable, lParam)
            Dim lEvents As List(Of String) = Track(lLine, lParam)
            ' The answer is scheduled before the click because PerformClick blocks until the modal
            ' value help closes. Row 2 gives DP_2, whose text is "Costs".
            Later(Sub() AnswerValueHelp(2, "OK"))
            lLine.EbtnMoreFH.PerformClick()
            Assert.Null(OpenForm("F4ParamDialog"))
            Assert.Equal("DP_2", lParam.Value)
            Assert.Equal("Costs", lParam.GetAttribute("text"))
            Assert.Equal("DP_2", lLine.EctlText.Text)
            Assert.Equal({"prior DP_1", "post DP_2"}, lEvents.ToArray())
        Finally
            CloseAll(lForm)
        End Try
    End Sub

    <Fact>
    Public Sub SubDialogLineEditsInPopupThatOnlyOkCloses()
        UseDefinitions()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lFileName As WADcParameterInstance = Param(lSet, "EXPORT_OPTIONS/FILE_NAME")
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Dim lMessages As New List(Of String)
        Dim lDismiss As Timer = DismissMessages(lMessages)
        Try
            ' A sub-dialog line cannot be typed into; its "..." button opens a popup instead.
            Dim lLine As WADctlParameterLine = LineOf(lTable, Param(lSet, "EXPORT_OPTIONS"))
            Assert.False(lLine.EctlText.Enabled)
            Assert.True(lLine.EbtnMoreFH.Visible)
            Dim lShown As New List(Of String)
            Dim lWrittenAtOnce As String = Nothing
            Dim lOpenAfterCloseBox As Boolean
            Dim lEditorLeft As Integer = -1
            ' All checks inside the popup run from the timer, because the button click blocks
            ' until the popup closes.
            Later(Sub()
                      Dim lPopup As Form = OpenForm("WADdlgParameterPopup")
                      ' The popup shows the parameter's content, not another sub-dialog line.
                      For Each lChild As WADfieldctlServices.IWADFieldCtl In FindAll(Of WADctlParameterLine)(lPopup)
                          lShown.Add(lChild.mPSParameter.ParamName)
                      Next
                      Dim lEditor As WADctlQSTextBox = FindAll(Of WADctlQSTextBox)(lPopup).Find(Function(t) t.Tag Is lFileName)
                      ' Converts the editor's bounds to popup client coordinates to check it lies
                      ' inside the popup.
                      lEditorLeft = lPopup.RectangleToClient(lEditor.RectangleToScreen(lEditor.ClientRectangle)).Left
                      TypeText(lEditor, "report")
                      lWrittenAtOnce = lFileName.Value
                      ' The close box raises a message, which the DismissMessages timer answers,
                      ' and the popup stays open.
                      lPopup.Close()
                      lOpenAfterCloseBox = OpenForm("WADdlgParameterPopup") IsNot Nothing
                      ' OK closes the popup without a message, which is why only one message is
                      ' counted.
                      FindAll(Of Button)(lPopup).Find(Function(b) b.Name = "btnOK").PerformClick()
                  End Sub)
            lLine.EbtnMoreFH.PerformClick()
            Assert.Null(OpenForm("WADdlgParameterPopup"))
            Assert.Equal({"FILE_NAME", "FORMAT"}, lShown.ToArray())
            Assert.InRange(lEditorLeft, 0, 600) ' inside the 692 pixels of the popup
            Assert.Equal("report", lWrittenAtOnce)
            ' Only the close box said that the changes cannot be cancelled; OK closed at once.
            Assert.True(lOpenAfterCloseBox)
            Assert.Equal(1, lMessages.Count)
            Assert.Equal("report", lFileName.Value)
        Finally
            lDismiss.Dispose()
            CloseAll(lForm)
        End Try
    End Sub

    <Fact>
    Public Sub ValueHelpWorksInAPopupThatAValueHelpButtonOpened()
        UseDefinitions()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            Later(Sub()
                      Dim lPopup As Form = OpenForm("WADdlgParameterPopup")
                      Later(Sub() AnswerValueHelp(2, "OK"))
                      ' A second Later inside the first answers the value help dialog that opens
                      ' modally on top of the popup. Row 2 gives CSV.
                      LineOf(lPopup, Param(lSet, "EXPORT_OPTIONS/FORMAT")).EbtnMoreFH.PerformClick()
                      FindAll(Of Button)(lPopup).Find(Function(b) b.Name = "btnOK").PerformClick()
                  End Sub)
            LineOf(lTable, Param(lSet, "EXPORT_OPTIONS")).EbtnMoreFH.PerformClick()
            Assert.Equal("CSV", Param(lSet, "EXPORT_OPTIONS/FORMAT").Value)
        Finally
            CloseAll(lForm)
        End Try
    End Sub

    <Fact>
    Public Sub DropDownModesAndStates()
        ' UNIT uses F4 type UNITS and SIDE uses LI, the two cases the expert-mode rules tell
        ' apart.
        Dim lSet As WADcParameterSet = SmallSet(
            "<param name=""UNIT"" type=""VHDropDown"" f4type=""UNITS"" default=""PX"" defaulttext=""Pixels""><value key=""PX"" text=""Pixels""/><value key=""CM"" text=""Centimetres""/></param>" &
            "<param name=""SIDE"" type=""VHDropDown"" f4type=""LI"" default=""L"" defaulttext=""Left""><value key=""L"" text=""Left""/><value key=""R"" text=""Right""/></param>",
            "<bi:param name=""UNIT"" value=""PX"" text=""Pixels""/><bi:param name=""SIDE"" value=""R"" text=""Right""/>")
        Dim lTable As WADctlPropertiesTable = Nothing
        ' ShowGrid runs inside Try so that the ExpertMode reset always happens, which leaves lForm
        ' Nothing if it throws.
        Dim lForm As Form = Nothing
        ' ExpertMode is a shared setting, reset in Finally so it does not carry into later tests.
        PubSettings.AppSettings.ExpertMode = True
        Try
            lForm = ShowGrid(lSet, lTable)
            ' Expert mode and an F4 type other than "LI": a typed key is written, in the warning colour as it is not in the list.
            Dim lUnit As WADctlTSDDComboBox = LineOf(lTable, Param(lSet, "UNIT")).EctlTSDD
            Dim lEdit As TextBox = FindAll(Of TextBox)(lUnit)(0)
            lEdit.Focus()
            Pump()
            ' "EM" is not among UNIT's values. Enter still writes it, and the foreground switches
            ' to the warning colour.
            TypeText(lEdit, "EM")
            PressKey(lEdit, Keys.Enter)
            Assert.Equal("EM", Param(lSet, "UNIT").Value)
            Assert.Equal(WADPropertyGridColors.cFGColorWarning, lUnit.ForeColor)
            ' A list ("LI") stays pick-only in expert mode.
            Dim lSide As WADctlTSDDComboBox = LineOf(lTable, Param(lSet, "SIDE")).EctlTSDD
            Dim lSideEdit As TextBox = FindAll(Of TextBox)(lSide)(0)
            lSideEdit.Focus()
            Pump()
            Assert.True(lSideEdit.ReadOnly)
            ' Picking the "not set" row writes not set and shows the default in the not-set colours.
            PickRow(lSide, "%NV%")
            Assert.True(Param(lSet, "SIDE").IsNotSet)
            Assert.Equal("Left (default)", lSideEdit.Text)
            Assert.Equal(WADPropertyGridColors.cFGColorNotSet, lSide.ForeColor)
        Finally
            PubSettings.AppSettings.ExpertMode = False
            UseDefinitions()
            If lForm IsNot Nothing Then CloseAll(lForm)
        End Try
    End Sub

    <Fact>
    Public Sub DropDownFieldShowsExplanationWhenItsValueHelpLoads()
        ' BOX is a composite label line whose nested SIDE drop-down becomes a
        ' WADctlParameterField, the first one FindAll finds.
        Dim lSet As WADcParameterSet = SmallSet(
            "<param name=""NOTE"" type=""varname"" explanation=""A note.""/>" &
            "<param name=""BOX"" type=""UNKNOWN"" category=""WADCompositionLabelLine""><param name=""SIDE"" type=""VHDropDown"" f4type=""LI"" explanation=""Side of the box.""><value key=""L"" text=""Left""/></param></param>",
            "<bi:param name=""NOTE"" value=""x""/><bi:param name=""BOX"" value=""%NV%""><bi:param name=""SIDE"" value=""%NV%""/></bi:param>")
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = Nothing
        Try
            lForm = ShowGrid(lSet, lTable)
            Dim lExplanation As TextBoxBase = FindAll(Of TextBoxBase)(lTable).Find(Function(t) t.Name = "txtParamExplanation")
            LineOf(lTable, Param(lSet, "NOTE")).EctlText.Focus()
            Pump()
            Assert.Equal("A note.", lExplanation.Text)
            ' Hovering a field's drop-down loads its value help (TSDDGotFocus) without focusing it.
            Dim lCombo As WADctlTSDDComboBox = FindAll(Of WADctlParameterField)(lTable)(0).EctlTSDD
            Dim lSeen As New List(Of String)
            AddHandler lCombo.MouseEnter, Sub() lSeen.Add("MouseEnter")
            AddHandler lCombo.Enter, Sub() lSeen.Add("Enter")
            ' Raising OnMouseEnter directly loads the drop-down's value help and shows SIDE's
            ' explanation. No Enter event follows, so focus does not move.
            Raise(lCombo, "OnMouseEnter", EventArgs.Empty)
            Assert.Equal("Side of the box.", lExplanation.Text)
            Assert.Equal({"MouseEnter"}, lSeen.ToArray())
        Finally
            ' Restores the default definitions that SmallSet replaced.
            UseDefinitions()
            If lForm IsNot Nothing Then CloseAll(lForm)
        End Try
    End Sub

    <Fact>
    Public Sub ValueHelpCancelWritesNothingAndOkRefreshesDropDown()
        UseDefinitions()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            Dim lProvider As WADctlParameterLine = LineOf(lTable, Param(lSet, "DATA_PROVIDER"))
            ' Cancel must leave the parameter's XML unchanged. Replace strips the namespace
            ' declaration that OuterXml adds to the element.
            Later(Sub() AnswerValueHelp(2, "Cancel"))
            lProvider.EbtnMoreFH.PerformClick()
            Assert.Equal("<bi:param name=""DATA_PROVIDER"" value=""DP_1"" text=""Sales"" />", Param(lSet, "DATA_PROVIDER").OuterXml.Replace(" xmlns:bi=""" & PSParameterSet.cNamespace & """", ""))
            Assert.Equal("DP_1", lProvider.EctlText.Text)
            ' On a drop-down line the chosen value shows in the drop-down.
            Dim lAlignment As WADctlParameterLine = LineOf(lTable, Param(lSet, "ALIGNMENT"))
            ' Row 1 gives LEFT. On a drop-down line the chosen value's text then shows in the
            ' drop-down's edit box.
            Later(Sub() AnswerValueHelp(1, "OK"))
            lAlignment.EbtnMoreFH.PerformClick()
            Assert.Equal("LEFT", Param(lSet, "ALIGNMENT").Value)
            Assert.Equal("Left", FindAll(Of TextBox)(lAlignment.EctlTSDD)(0).Text)
        Finally
            CloseAll(lForm)
        End Try
    End Sub

End Class
