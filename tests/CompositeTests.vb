Imports System.IO

''' <summary>
''' Jobs 15, 16, 17 and 19: the composite line, the vertical box, the collection sub-dialog lines and
''' the extended host, driven on the sample parameter set as a user drives them.
''' </summary>
Public Class CompositeTests

    Public Sub New()
        ' Another test may have left other definitions loaded.
        WADcMDParam.LoadDefinitions(Path.Combine(TestFolder, "ItemTypeDefinitions.xml"))
    End Sub

    ''' <summary>The parameters behind the text boxes below the control, left to right on screen.</summary>
    Private Shared Function NamesLeftToRight(ByVal iRoot As Control) As List(Of String)
        Dim lBoxes As List(Of WADctlQSTextBox) = FindAll(Of WADctlQSTextBox)(iRoot)
        lBoxes.Sort(Function(a, b) a.PointToScreen(Point.Empty).X.CompareTo(b.PointToScreen(Point.Empty).X))
        Return lBoxes.ConvertAll(Function(b) CType(b.Tag, WADcParameterInstance).ParamName)
    End Function

    Private Shared Function BoxOf(ByVal iRoot As Control, ByVal iParam As WADcParameterInstance) As WADctlQSTextBox
        Return FindAll(Of WADctlQSTextBox)(iRoot).Find(Function(b) b.Tag Is iParam)
    End Function

    ''' <summary>
    ''' Runs iOpen, which shows the modal popup; a timer runs iInPopup in it and presses OK.
    ''' </summary>
    Private Shared Sub WithPopup(ByVal iOpen As Action, ByVal iInPopup As Action(Of WADdlgParameterPopup))
        Dim lError As Exception = Nothing
        Dim lPopupTimer As New Timer()
        lPopupTimer.Interval = 300
        AddHandler lPopupTimer.Tick,
            Sub()
                Dim lPopup As WADdlgParameterPopup = Application.OpenForms.OfType(Of WADdlgParameterPopup)().FirstOrDefault()
                If lPopup Is Nothing Then Return
                lPopupTimer.Stop()
                Try
                    iInPopup(lPopup)
                Catch ex As Exception
                    lError = ex
                End Try
                lPopup.btnOK.PerformClick()
            End Sub
        lPopupTimer.Start()
        Try
            iOpen()
        Finally
            lPopupTimer.Stop()
        End Try
        If lError IsNot Nothing Then Throw lError
    End Sub

    ''' <summary>Job 15: up to the limit the children are fields side by side; an edit is written and passed on.</summary>
    <Fact>
    Public Sub CompositeLineShowsChildrenSideBySideAndWritesEdits()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lLine As New WADctlParameterCompositeLine(Param(lSet, "MARGINS"), 0, 0, 300, 16)
        Dim lEvents As New List(Of String)
        AddHandler CType(lLine, IWADParameterUC).PriorUpdate, Sub(s, a) lEvents.Add("prior " & (s Is lLine).ToString)
        AddHandler CType(lLine, IWADParameterUC).PostUpdate, Sub(s, a) lEvents.Add("post " & (s Is lLine).ToString)
        Dim lForm As Form = Show(lLine)
        Try
            Assert.Equal({"TOP", "LEFT", "RIGHT"}, NamesLeftToRight(lLine))
            TypeText(BoxOf(lLine, Param(lSet, "MARGINS/LEFT")), "8")
            Assert.Equal("8", Param(lSet, "MARGINS/LEFT").Value)
            Assert.Equal({"prior True", "post True"}, lEvents)
        Finally
            lForm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Past the limit the line and the extended host show the summary of the composite itself, and the
    ''' line's "..." opens the popup on the composite, whose edits are written and passed on.
    ''' </summary>
    <Fact>
    Public Sub PastTheColumnLimitTheSummaryAndPopupAreTheComposites()
        Const cSummary As String = "Border (4) STYLE=dashed (Style);BORDER_WIDTH=2 (Width);BORDER_COLOR=%NV% (Colour);RADIUS=%NV% (Radius)"
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lLine As New WADctlParameterCompositeLine(Param(lSet, "BORDER"), 0, 0, 300, 16)
        Assert.StartsWith("Border of the chart (4) STYLE=dashed (Style);", PSParameterSet.ctlTooltip.GetToolTip(lLine.ctlLabel))
        Using lHost As New WADdlgExtendedHost(Param(lSet, "BORDER"), 0, 0, 300, 16)
            Assert.Equal(cSummary, lHost.ctlLabel.Text)
        End Using
        Dim lPrior As Integer = 0
        AddHandler CType(lLine, IWADParameterUC).PriorUpdate, Sub(s, a) lPrior += 1
        Dim lForm As Form = Show(lLine)
        Try
            Assert.Equal(cSummary, lLine.ctlLabel.Text)
            Assert.Empty(FindAll(Of WADctlQSTextBox)(lLine))
            WithPopup(Sub() lLine.btnMore.PerformClick(),
                      Sub(p) TypeText(BoxOf(p, Param(lSet, "BORDER/RADIUS")), "4"))
            Assert.Equal("4", Param(lSet, "BORDER/RADIUS").Value)
            Assert.Equal(1, lPrior)
        Finally
            lForm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Job 16: the group and the Choice categories show as boxes; an edit inside is written and raised
    ''' by the box; a collapsed box stays collapsed for the next box of its group.
    ''' </summary>
    <Fact>
    Public Sub VerticalBoxEditsItsChildrenAndRemembersItsExpandState()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            Dim lBoxes As List(Of WADctlParameterCompositeVerticalBox) = FindAll(Of WADctlParameterCompositeVerticalBox)(lTable)
            Assert.Equal({"Selection", "Sorting", "Tooltip"}, lBoxes.ConvertAll(Function(b) b.txtLabel.Text).OrderBy(Function(t) t))
            Dim lBox As WADctlParameterCompositeVerticalBox = lBoxes.Find(Function(b) b.txtLabel.Text = "Tooltip")
            Dim lEvents As New List(Of String)
            AddHandler CType(lBox, IWADParameterUC).PriorUpdate, Sub(s, a) lEvents.Add("prior")
            AddHandler CType(lBox, IWADParameterUC).PostUpdate, Sub(s, a) lEvents.Add("post")
            TypeText(BoxOf(lBox, Param(lSet, "TOOLTIP_SETTINGS/TOOLTIP_TEXT")), "x")
            Assert.Equal("x", Param(lSet, "TOOLTIP_SETTINGS/TOOLTIP_TEXT").Value)
            Assert.Equal({"prior", "post"}, lEvents)

            Dim lExpandedHeight As Integer = lBox.Height
            Raise(lBox.btnExpand, "OnClick", EventArgs.Empty)
            Assert.Equal(16, lBox.Height)
            ' A child's size change while collapsed keeps the box collapsed.
            lBox.pnlChildren.Handle_UCSizeChanged()
            Assert.Equal(16, lBox.Height)
            Dim lHeight As Integer
            Using lAgain As New WADctlParameterCompositeVerticalBox(Param(lSet, "TOOLTIP_SETTINGS"), 0, 0, 300, lHeight)
                Assert.Equal(16, lHeight)
            End Using
            Raise(lBox.btnExpand, "OnClick", EventArgs.Empty)
            Assert.Equal(lExpandedHeight, lBox.Height)
        Finally
            com.sap.bi.et.common.BExRegistryServices.RegistrySetBool("WAD\Expansion", "TOOLTIP", True)
            lForm.Close()
        End Try
    End Sub

    ''' <summary>Job 17: the "..." of a collection sub-dialog line opens the collection in the popup, where a new row is written.</summary>
    <Fact>
    Public Sub CollectionSubDialogLineOpensTheCollectionInThePopup()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lCommands As WADcParameterInstance = Param(lSet, "COMMANDS")
        Dim lTemplate As WADcParameterInstance = CType(lCommands.ChildParams(0), WADcParameterInstance)
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            Dim lLine As WADctlParameterLine = FindAll(Of WADctlParameterLine)(lTable).Find(Function(l) l.ctlLabel.Text = "Commands")
            WithPopup(Sub() lLine.btnMoreFH.PerformClick(),
                      Sub(p)
                          Assert.Single(FindAll(Of ctlOrderedCollectionBox)(p))
                          TypeText(BoxOf(p, lTemplate), "CLOSE")
                      End Sub)
            Dim lValues As New List(Of String)
            For Each lRow As XmlElement In lCommands.SelectNodes("bi:param", PSParameterSet.cNSMGR)
                lValues.Add(lRow.GetAttribute("value"))
            Next
            Assert.Equal({"OPEN_DIALOG", "CLOSE"}, lValues)
        Finally
            lForm.Close()
        End Try
    End Sub

    ''' <summary>Job 19: a caller's extended host shows the composite's children as columns in order; an edit is written and passed on.</summary>
    <Fact>
    Public Sub ExtendedHostShowsTheCompositeAsColumns()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lHost As New WADdlgExtendedHost(Param(lSet, "MARGINS"), 0, 0, 300, 16)
        Dim lPost As Integer = 0
        AddHandler CType(lHost, IWADParameterUC).PostUpdate, Sub(s, a) lPost += 1
        Try
            lHost.Show()
            Pump()
            Assert.Equal({"TOP", "LEFT", "RIGHT"}, NamesLeftToRight(lHost))
            TypeText(BoxOf(lHost, Param(lSet, "MARGINS/RIGHT")), "9")
            Assert.Equal("9", Param(lSet, "MARGINS/RIGHT").Value)
            Assert.Equal(1, lPost)
        Finally
            lHost.Close()
        End Try
    End Sub
End Class
