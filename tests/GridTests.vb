Imports com.sap.bi.et.wad.wadconst

''' <summary>The grid jobs: fill, group filter, explanation, and the nested properties panel.</summary>
Public Class GridTests
    ''' <summary>
    ''' Casts every child of the grid's editor panel to IWADParameterUC, so a child that is not an
    ''' editor makes the cast throw. The list keeps the Controls order, which is the reverse of
    ''' Names: its last element is the topmost editor, as the tab-order check below relies on.
    ''' </summary>
    Private Shared Function Editors(ByVal iTable As WADctlPropertiesTable) As List(Of IWADParameterUC)
        Dim lList As New List(Of IWADParameterUC)
        For Each lControl As Control In iTable.pnlChildren.Controls
            lList.Add(CType(lControl, IWADParameterUC))
        Next
        Return lList
    End Function

    ''' <summary>The names of the parameters the editors edit, top to bottom.</summary>
    Private Shared Function Names(ByVal iTable As WADctlPropertiesTable) As List(Of String)
        Dim lNames As New List(Of String)
        ' The panel's Controls collection holds the topmost editor last, so walking it backwards
        ' yields the top-to-bottom order that the assertions index into, with ITEM_TITLE at 0.
        For i As Integer = iTable.pnlChildren.Controls.Count - 1 To 0 Step -1
            lNames.Add(ParamOf(iTable.pnlChildren.Controls(i)).ParamName)
        Next
        Return lNames
    End Function

    ''' <summary>
    ''' Finds the parameter an editor holds by reading private instance fields through reflection.
    ''' The candidate names are tried in order, and the first one that exists and holds a value
    ''' wins. If none matches, the code recurses into the first nested WADctlParameterField and
    ''' returns that parameter's ParentNode. An editor with neither makes FindAll(...)(0) throw.
    ''' </summary>
    Private Shared Function ParamOf(ByVal iEditor As Control) As WADcParameterInstance
        Dim lType As Type = iEditor.GetType()
        ' Only the order of this array decides which field is read when a type declares more than
        ' one of these names.
        For Each lName As String In New String() {"m_mPSParameter", "i_mPSParameter", "_mPSParameter", "mPSParameter"}
            Dim lField As Reflection.FieldInfo = lType.GetField(lName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If lField IsNot Nothing AndAlso lField.GetValue(iEditor) IsNot Nothing Then Return CType(lField.GetValue(iEditor), WADcParameterInstance)
        Next
        ' A composite line that fits keeps only its fields: the parameter is their parent.
        Return CType(ParamOf(FindAll(Of WADctlParameterField)(iEditor)(0)).ParentNode, WADcParameterInstance)
    End Function

    ''' <summary>
    ''' Builds the grid from the sample through ShowGrid, which fills it at the table's own width.
    ''' </summary>
    <Fact>
    Public Sub FillBuildsOneEditorPerVisibleParameterByCategory()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            Dim lNames As List(Of String) = Names(lTable)
            ' The sample shows 28 editors, and INTERNAL_ID stays out while UnhideHidden is off.
            Assert.Equal(28, lNames.Count)
            Assert.Equal("ITEM_TITLE", lNames(0))
            Assert.DoesNotContain("INTERNAL_ID", lNames)
            ' The last control in the collection is the topmost editor, so this checks that
            ' ITEM_TITLE gets a plain line and not a composite editor.
            Assert.IsType(Of WADctlParameterLine)(lTable.pnlChildren.Controls(lTable.pnlChildren.Controls.Count - 1))
            ' FindAll searches depth first, so these counts include editors nested inside
            ' composite boxes, not just the panel's direct children.
            Assert.Equal(1, FindAll(Of CtlColorField)(lTable).Count)
            Assert.Equal(4, FindAll(Of ctlOrderedCollectionBox)(lTable).Count)
            Assert.True(FindAll(Of WADctlParameterCompositeVerticalBox)(lTable).Count >= 3)

            ' Tab order runs top to bottom from 50001.
            Assert.Equal(50001, lTable.pnlChildren.TabIndex)
            ' Editors is bottom to top, so its last element is the topmost editor and must carry a
            ' lower TabIndex than the one below it.
            Dim lEditors As List(Of IWADParameterUC) = Editors(lTable)
            Assert.True(lEditors(lEditors.Count - 1).UC.TabIndex < lEditors(lEditors.Count - 2).UC.TabIndex)

            ' The expected height is the sum of the editor heights, plus 2, plus the explanation
            ' box's height, plus 3. For example, editors summing to 600 with a 60-pixel
            ' explanation box give 665.
            Dim lHeight As Integer = 0
            For Each lEditor As IWADParameterUC In lEditors
                lHeight += lEditor.Height
            Next
            Assert.Equal(lHeight + 2 + lTable.txtParamExplanation.Height + 3, lTable.DefaultHeightForAllChildren)

            ' The XmlNode form finds the same parameters in the document; a second fill starts afresh.
            lTable.SetParameterset(CType(lSet.Document, XmlNode), 400, 1)
            ' Filling twice from the same node must give the same count and height, which shows
            ' that a fill replaces the old editors instead of appending to them.
            Dim lFirstHeight As Integer = lTable.DefaultHeightForAllChildren
            lTable.SetParameterset(CType(lSet.Document, XmlNode), 400, 1)
            Assert.Equal(28, Names(lTable).Count)
            Assert.Equal(lFirstHeight, lTable.DefaultHeightForAllChildren)

            ' ClearScreen must leave no controls in the editor panel.
            lTable.ClearScreen()
            Assert.Empty(lTable.pnlChildren.Controls)

            ' UnhideHidden is a shared setting, so the Finally block resets it; otherwise later
            ' tests would see hidden parameters.
            PubSettings.AppSettings.UnhideHidden = True
            lTable.SetRootParameter(lSet.ParameterRoot, 400, 1)
            Assert.Contains("INTERNAL_ID", Names(lTable))
        Finally
            PubSettings.AppSettings.UnhideHidden = False
            lForm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' SetGroupFilter takes the groups to show and then the groups to hide, and it only takes
    ''' effect on the next fill.
    ''' </summary>
    <Fact>
    Public Sub GroupFilterShowsOnlyAndHidesGroupsOnTheNextFill()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lTable As New WADctlPropertiesTable()
        Dim lForm As Form = Show(lTable)
        Try
            ' DATA appears in both lists, and only the LAYOUT parameters come out, so hiding wins
            ' over showing. Setting the filter alone leaves the panel empty.
            lTable.SetGroupFilter(New String() {"LAYOUT", "DATA"}, New String() {"DATA"})
            Assert.Equal(0, lTable.pnlChildren.Controls.Count)
            lTable.SetParameterset(lSet, 400, 1)
            Assert.Equal(New String() {"AXES", "RENDER_MODE", "MARGINS", "BORDER"}, Names(lTable).ToArray())

            ' Nothing as the show list means no show restriction, so every group except the hidden
            ' three appears, with TOOLTIP_SETTINGS first.
            lTable.SetGroupFilter(Nothing, New String() {"GENERAL", "DATA", "LAYOUT"})
            lTable.SetParameterset(lSet, 400, 1)
            Assert.Equal("TOOLTIP_SETTINGS", Names(lTable)(0))

            ' An empty show list differs from Nothing: it shows no group at all.
            lTable.SetGroupFilter(New String() {}, Nothing)
            lTable.SetParameterset(lSet, 400, 1)
            Assert.Empty(Names(lTable))
        Finally
            lForm.Close()
        End Try
    End Sub

    ''' <summary>A parameter set read from a bisp document holding the given items.</summary>
    Private Shared Function LoadItems(ByVal iItems As String) As WADcParameterSet
        ' WADcParameterSet is constructed from a path, so the items are wrapped in a bisp root in
        ' the bi namespace and written to a temporary file.
        Dim lFile As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(lFile, "<bi:bisp xmlns:bi=""" & PSParameterSet.cNamespace & """>" & iItems & "</bi:bisp>")
        Return New WADcParameterSet(lFile)
    End Function

    <Fact>
    Public Sub FillFromAnItemNodeShowsThatItemsParametersOfTheFilteredGroups()
        ' Two chart items, so the test can check that a fill from one item node ignores the other
        ' item's parameters.
        Dim lSet As WADcParameterSet = LoadItems( _
            "<bi:item type=""CHART"" name=""C1""><bi:parameterset><bi:param name=""ITEM""><bi:param name=""ITEM_TITLE"" value=""One""/><bi:param name=""WIDTH"" value=""1""/></bi:param></bi:parameterset></bi:item>" & _
            "<bi:item type=""CHART"" name=""C2""><bi:parameterset><bi:param name=""ITEM""><bi:param name=""HEIGHT"" value=""2""/><bi:param name=""DATA_PROVIDER"" value=""DP_1""/><bi:param name=""OPACITY"" value=""0.5""/></bi:param></bi:parameterset></bi:item>")
        Dim lTable As New WADctlPropertiesTable()
        Dim lForm As Form = Show(lTable)
        Try
            lTable.SetGroupFilter(New String() {"GENERAL"}, Nothing)
            ' Index 1 selects item C2, and the namespace manager resolves the bi prefix. With only
            ' GENERAL shown, DATA_PROVIDER is left out, leaving HEIGHT and OPACITY.
            lTable.SetParameterset(lSet.Document.SelectNodes("//bi:item", PSParameterSet.cNSMGR)(1), 400, 1)
            Assert.Equal(New String() {"HEIGHT", "OPACITY"}, Names(lTable).ToArray())
        Finally
            lForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AnEmptyFillLeavesTheGridReadyForTheNextFill()
        ' An item whose parameterset is empty, so both fills below run on a set with no
        ' parameters.
        Dim lEmpty As WADcParameterSet = LoadItems("<bi:item type=""CHART"" name=""C1""><bi:parameterset/></bi:item>")
        Dim lTable As New WADctlPropertiesTable()
        lTable.Dock = DockStyle.Fill
        Dim lForm As Form = Show(lTable)
        Try
            lTable.SetParameterset(lEmpty, 400, 1)
            lTable.SetParameterset(CType(lEmpty.Document, XmlNode), 400, 1)
            ' A fill that fails, here on a document that holds no parameter objects, ends the same way.
            Dim lPlain As New XmlDocument()
            ' LoadXml makes plain XmlElements, not parameter instances, so this fill fails
            ' partway. The grid must still end empty with pnlInfo hidden.
            lPlain.LoadXml("<bi:bisp xmlns:bi=""" & PSParameterSet.cNamespace & """><bi:item><bi:parameterset><bi:param name=""ITEM""><bi:param name=""WIDTH""/></bi:param></bi:parameterset></bi:item></bi:bisp>")
            lTable.SetParameterset(CType(lPlain, XmlNode), 400, 1)
            Assert.Empty(lTable.pnlChildren.Controls)
            Assert.False(lTable.pnlInfo.Visible)

            ' Pump lets the docked layout run, after which every editor is stretched to the
            ' panel's client width. The width above 300 shows the panel took the form's 400
            ' pixels.
            lTable.SetParameterset(LoadSample(), 400, 1)
            Pump()
            For Each lEditor As IWADParameterUC In Editors(lTable)
                Assert.Equal(lTable.pnlChildren.ClientSize.Width, lEditor.UC.Width)
            Next
            Assert.True(lTable.pnlChildren.ClientSize.Width > 300)
        Finally
            lForm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The explanation box follows the editor that last got focus or a click.
    ''' </summary>
    <Fact>
    Public Sub FocusOrClickOnAnEditorShowsItsExplanation()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lTable As WADctlPropertiesTable = Nothing
        Dim lForm As Form = ShowGrid(lSet, lTable)
        Try
            ' Finds the WIDTH line through the parameter the line holds, not through its position.
            Dim lWidth As WADctlParameterLine = FindAll(Of WADctlParameterLine)(lTable).Find(Function(l) ParamOf(l).ParamName = "WIDTH")
            ' Pump processes the focus messages, and those are what update the explanation text.
            lWidth.EctlText.Focus()
            Pump()
            Assert.Equal(Param(lSet, "WIDTH").ParameterExplanation, lTable.txtParamExplanation.Text)

            Dim lVisible As WADctlParameterLine = FindAll(Of WADctlParameterLine)(lTable).Find(Function(l) ParamOf(l).ParamName = "OPACITY")
            ' Raise calls the label's protected OnClick directly, standing in for a mouse click.
            Raise(lVisible.ctlLabel, "OnClick", EventArgs.Empty)
            Assert.Equal("Opacity of the chart area, a decimal number between 0 and 1.", lTable.txtParamExplanation.Text)
        Finally
            lForm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Fills a WADctlPropertiesPanel with a nested parameter and checks that its editors' events
    ''' surface on the panel itself.
    ''' </summary>
    <Fact>
    Public Sub PanelFillsNestedEditorsAndPassesTheirEventsOn()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lPanel As New WADctlPropertiesPanel()
        lPanel.Width = 380
        Dim lForm As Form = Show(lPanel)
        Dim lEvents As New List(Of String)
        ' The events are declared on IWADParameterUC, so the handlers are attached through an
        ' interface-typed reference.
        Dim lUC As IWADParameterUC = lPanel
        AddHandler lUC.PriorUpdate, Sub(s, a) lEvents.Add("prior " & a.TagPInstance.ParamName & "=" & a.TagPInstance.Value)
        AddHandler lUC.PostUpdate, Sub(s, a) lEvents.Add("post " & a.TagPInstance.ParamName & "=" & a.TagPInstance.Value)
        AddHandler lUC.DisplayParameterExplanation, Sub(s, a) lEvents.Add("explain " & a.mDescription)
        Try
            ' TOOLTIP_SETTINGS holds two children, giving two lines and a panel height of 33.
            lPanel.SetParameterset(Param(lSet, "TOOLTIP_SETTINGS"), 1)
            Dim lLines As List(Of WADctlParameterLine) = FindAll(Of WADctlParameterLine)(lPanel)
            Assert.Equal(2, lLines.Count)
            Assert.Equal(33, lPanel.Height)
            ' TypeText sends one WM_CHAR per character, and each character writes the value. The
            ' prior event for "i" therefore sees "H" already stored, and the post event sees "Hi".
            TypeText(lLines.Find(Function(l) ParamOf(l).ParamName = "TOOLTIP_TEXT").EctlText, "Hi")
            Assert.Equal("Hi", Param(lSet, "TOOLTIP_SETTINGS/TOOLTIP_TEXT").Value)
            Assert.Contains("prior TOOLTIP_TEXT=H", lEvents)
            Assert.Contains("post TOOLTIP_TEXT=Hi", lEvents)
            Assert.Contains("explain The text of the tooltip.", lEvents)

            ' With True as the third argument, the panel wraps its content in one composite
            ' vertical box instead of separate lines.
            lPanel.SetParameterset(Param(lSet, "TOOLTIP_SETTINGS"), 1, True)
            Assert.Equal(1, lPanel.pnlChildren.Controls.Count)
            Assert.IsType(Of WADctlParameterCompositeVerticalBox)(lPanel.pnlChildren.Controls(0))

            ' A refresh reaches the editors inside; an empty fill leaves an empty panel.
            lPanel.SetParameterset(Param(lSet, "MARGINS"), 1, True)
            ' Writes the value directly on the parameter; the editor only shows it after
            ' RefreshControl reaches the nested editors.
            Param(lSet, "MARGINS/TOP").setValue("7", False)
            lUC.RefreshControl()
            Assert.Equal("7", FindAll(Of WADctlQSTextBox)(lPanel).Find(Function(b) b.Tag Is Param(lSet, "MARGINS/TOP")).Text)
            ' Filling with Nothing leaves an empty panel 1 pixel high.
            lPanel.SetParameterset(Nothing, 1)
            Assert.Equal(1, CType(lPanel, Control).Height)

            ' SetRefresh shows the info panel with True and hides it with False.
            lPanel.SetRefresh(True)
            Assert.True(lPanel.pnlInfo.Visible)
            lPanel.SetRefresh(False)
            Assert.False(lPanel.pnlInfo.Visible)
        Finally
            lForm.Close()
        End Try
    End Sub
End Class
