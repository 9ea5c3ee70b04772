Imports System.IO
Imports System.Linq
Imports com.sap.bi.et.common
Imports com.sap.bi.et.wad.wadconst

''' <summary>
''' The ordered collection box (job 14): its rows, their buttons and keys, and what they write
''' into the parameter-set document.
''' </summary>
Public Class CollectionTests

    ''' <summary>The box for a collection of the sample, shown on a form.</summary>
    Private Function ShowBox(ByVal iParam As WADcParameterInstance, ByRef eForm As Form) As ctlOrderedCollectionBox
        ' ShowBox passes its caller's form out through the ByRef eForm. This lets each test's
        ' Finally close the form even when an assertion made after the box is shown fails.
        Dim lBox As New ctlOrderedCollectionBox(iParam, 0, 0, 400, 16, 200)
        eForm = Show(lBox)
        Return lBox
    End Function

    ''' <summary>The box's lines from top to bottom (the docked lines stack from the highest index).</summary>
    Private Function Lines(ByVal iBox As ctlOrderedCollectionBox) As List(Of CtlCollectionLine)
        ' Only CtlCollectionLine children of the content panel are counted, so the notice label
        ' that a huge collection shows is skipped and gives an empty list.
        Dim lList As List(Of CtlCollectionLine) = iBox.pnlPanelContent.Controls.OfType(Of CtlCollectionLine)().ToList()
        ' Reversing puts the top line at index 0, so that the row indexes used in every test match
        ' screen order.
        lList.Reverse()
        Return lList
    End Function

    ''' <summary>The number button at the left of a line.</summary>
    Private Function NumberButton(ByVal iLine As CtlCollectionLine) As WADODQuadButtonBorderlessImage
        ' Each line is expected to have a number button; First throws if it has none. It takes the
        ' first button of that type in the line's Controls order.
        Return iLine.Controls.OfType(Of WADODQuadButtonBorderlessImage)().First()
    End Function

    ''' <summary>The numbers shown on the lines, top to bottom.</summary>
    Private Function Numbers(ByVal iBox As ctlOrderedCollectionBox) As String
        ' For example, three rows give "1,2,3,*" with the trailing star row. The header line of a
        ' composite collection has a blank number, so COLUMNS gives ",1,2,*".
        Return String.Join(",", Lines(iBox).Select(Function(l) NumberButton(l).Text.Trim()))
    End Function

    ''' <summary>The values of the collection's rows in document order.</summary>
    Private Function RowValues(ByVal iParam As WADcParameterInstance) As String
        ' This reads the document rather than the screen, so tests can check what the box wrote. A
        ' new row that has not been given a value reads "%NV%" in these tests.
        Return String.Join(",", iParam.ChildNodes.OfType(Of WADcParameterInstance)().Select(Function(p) p.GetAttribute("value")))
    End Function

    Private Sub ClickRow(ByVal iBox As ctlOrderedCollectionBox, ByVal iIndex As Integer)
        ' The click goes to the number button, not to the line. As the tests show, clicking an
        ' already selected row deselects it.
        Raise(NumberButton(Lines(iBox)(iIndex)), "OnClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub ExpandStateIsRememberedPerExpansionKey()
        Dim lSet As WADcParameterSet = LoadSample()
        Dim lForm As Form = Nothing
        Dim lSecond As Form = Nothing
        Try
            Dim lBox As ctlOrderedCollectionBox = ShowBox(Param(lSet, "SERIES"), lForm)
            ' The box opens expanded here because the SERIES expansion value is True, which the
            ' Finally block restores for later runs.
            Assert.True(lBox.Height > 16)
            ' Collapsing shrinks the box to 16 and stores False under the SERIES key.
            lBox.btnExpand.PerformClick()
            Assert.Equal(16, lBox.Height)
            ' The default True means this check only passes if False was actually written.
            Assert.False(BExRegistryServices.RegistryGetBool("WAD\Expansion", "SERIES", True))
            ' A new box for the same collection opens collapsed, and Space on its button expands it.
            Dim lAgain As ctlOrderedCollectionBox = ShowBox(Param(lSet, "SERIES"), lSecond)
            Assert.Equal(16, lAgain.Height)
            lAgain.btnExpand.Focus()
            ' Space is sent as a key press followed by a key up, as a real keystroke would be.
            PressKey(lAgain.btnExpand, Keys.Space)
            Raise(lAgain.btnExpand, "OnKeyUp", New KeyEventArgs(Keys.Space))
            Assert.True(lAgain.Height > 16)
            ' The default here is False, so the check only passes if True was stored.
            Assert.True(BExRegistryServices.RegistryGetBool("WAD\Expansion", "SERIES", False))
        Finally
            ' Resetting to True keeps later boxes of SERIES opening expanded. The second form is
            ' closed before the first.
            BExRegistryServices.RegistrySetBool("WAD\Expansion", "SERIES", True)
            If lSecond IsNot Nothing Then lSecond.Close()
            If lForm IsNot Nothing Then lForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SelectingARowDeselectsTheOthers()
        Dim lForm As Form = Nothing
        Try
            Dim lBox As ctlOrderedCollectionBox = ShowBox(Param(LoadSample(), "SERIES"), lForm)
            ClickRow(lBox, 1)
            Assert.True(Lines(lBox)(1).Selected)
            ' A selected line takes the selected background colour.
            Assert.Equal(WADPropertyGridColors.cBGCompositeLineSelected, Lines(lBox)(1).BackColor)
            ClickRow(lBox, 0)
            Assert.True(Lines(lBox)(0).Selected)
            Assert.False(Lines(lBox)(1).Selected)
            ' Keyboard focus on a number button selects that row too.
            Raise(NumberButton(Lines(lBox)(2)), "OnEnter", EventArgs.Empty)
            Assert.True(Lines(lBox)(2).Selected)
            Assert.False(Lines(lBox)(0).Selected)
            ' A deselected line goes back to the top-line colour.
            Assert.Equal(WADPropertyGridColors.cBGColorTopline, Lines(lBox)(0).BackColor)
        Finally
            If lForm IsNot Nothing Then lForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NewRowGoesAfterTheSelectedRowOrAtTheEnd()
        Dim lForm As Form = Nothing
        Try
            Dim lSeries As WADcParameterInstance = Param(LoadSample(), "SERIES")
            Dim lBox As ctlOrderedCollectionBox = ShowBox(lSeries, lForm)
            ' SERIES holds Actual, Plan and Forecast. With Actual selected, the new %NV% row goes
            ' straight after it. The star row stays last and the label shows the new count.
            ClickRow(lBox, 0)
            lBox.btnNewRow.PerformClick()
            Assert.Equal("Actual,%NV%,Plan,Forecast", RowValues(lSeries))
            Assert.Equal("1,2,3,4,*", Numbers(lBox))
            Assert.Equal("Series (4)", lBox.txtLabel.Text)
            ' A second click deselects the row, and the next new row goes to the end.
            ClickRow(lBox, 0)
            lBox.btnNewRow.PerformClick()
            Assert.Equal("Actual,%NV%,Plan,Forecast,%NV%", RowValues(lSeries))
            Assert.Equal("1,2,3,4,5,*", Numbers(lBox))
        Finally
            If lForm IsNot Nothing Then lForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DeleteByButtonOrDeleteKeyRenumbersTheRows()
        Dim lForm As Form = Nothing
        Try
            Dim lSeries As WADcParameterInstance = Param(LoadSample(), "SERIES")
            Dim lBox As ctlOrderedCollectionBox = ShowBox(lSeries, lForm)
            ClickRow(lBox, 1)
            ' Deleting Plan leaves two rows, renumbered 1 and 2.
            lBox.btnDeleteRow.PerformClick()
            Assert.Equal("Actual,Forecast", RowValues(lSeries))
            Assert.Equal("1,2,*", Numbers(lBox))
            ' The Delete key on a number button removes that row, here Actual.
            PressKey(NumberButton(Lines(lBox)(0)), Keys.Delete)
            Assert.Equal("Forecast", RowValues(lSeries))
            Assert.Equal("1,*", Numbers(lBox))
            Assert.Equal("Series (1)", lBox.txtLabel.Text)
        Finally
            If lForm IsNot Nothing Then lForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MoveUpAndDownReorderTheDocument()
        Dim lForm As Form = Nothing
        Try
            Dim lSeries As WADcParameterInstance = Param(LoadSample(), "SERIES")
            Dim lBox As ctlOrderedCollectionBox = ShowBox(lSeries, lForm)
            ' For a writable ordered collection the move buttons are visible; the read-only test
            ' checks the opposite.
            Assert.True(lBox.btnMoveRowUp.Visible)
            ClickRow(lBox, 1)
            ' Plan, in row 1, moves above Actual.
            lBox.btnMoveRowUp.PerformClick()
            Assert.Equal("Plan,Actual,Forecast", RowValues(lSeries))
            ' The top line's Tag is a control whose own Tag is the row element. This checks that
            ' the screen line now shows the moved row.
            Assert.Equal("Plan", CType(Lines(lBox)(0).Tag, Control).Tag.GetAttribute("value"))
            ' The selection follows Plan. Two moves take the order from Plan,Actual,Forecast to
            ' Actual,Plan,Forecast and then to Actual,Forecast,Plan.
            lBox.btnMoveRowDown.PerformClick()
            lBox.btnMoveRowDown.PerformClick()
            Assert.Equal("Actual,Forecast,Plan", RowValues(lSeries))
            ' The index attributes are rewritten to follow the new document order.
            Assert.Equal("1,2,3", String.Join(",", lSeries.ChildNodes.OfType(Of WADcParameterInstance)().Select(Function(p) p.GetAttribute("index"))))
            Assert.Equal("1,2,3,*", Numbers(lBox))
        Finally
            If lForm IsNot Nothing Then lForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TypingIntoTheStarRowMakesItARealRow()
        Dim lForm As Form = Nothing
        Try
            Dim lFilters As WADcParameterInstance = Param(LoadSample(), "FILTERS")
            Dim lBox As ctlOrderedCollectionBox = ShowBox(lFilters, lForm)
            TypeText(FindAll(Of WADctlQSTextBox)(Lines(lBox)(1))(0), "REGION=EU")
            Assert.Equal("YEAR=2026,REGION=EU", RowValues(lFilters))
            Assert.Equal(3, Lines(lBox).Count)
            Assert.Equal("*", NumberButton(Lines(lBox)(2)).Text)
            Assert.Equal("Filters (2)", lBox.txtLabel.Text)
        Finally
            If lForm IsNot Nothing Then lForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub HugeCollectionShowsItsNoticeAndReadOnlyDisablesTheButtons()
        Dim lForm As Form = Nothing
        Dim lDefinitions As String = Path.Combine(TestFolder, "ItemTypeDefinitions.xml")
        Dim lCopy As String = Path.GetTempFileName()
        Try
            Dim lBox As ctlOrderedCollectionBox = ShowBox(Param(LoadSample(), "KEYWORDS"), lForm)
            ' Single checks that the panel holds exactly one label, the notice, and no row lines.
            Assert.Contains("too large", lBox.pnlPanelContent.Controls.OfType(Of Label)().Single().Text)
            Assert.Empty(Lines(lBox))
            Assert.False(lBox.btnNewRow.Enabled)
            Assert.False(lBox.btnDeleteRow.Enabled)
            ' The form is closed here because lForm is reused for the second box.
            If lForm IsNot Nothing Then lForm.Close()
            ' The same ordered collection, read-only.
            Dim lDoc As New XmlDocument()
            ' A temporary copy of the definitions is marked read-only and loaded in its place. The
            ' Finally block reloads the original definitions for the other tests.
            lDoc.Load(lDefinitions)
            CType(lDoc.SelectSingleNode("//param[@name='SERIES']"), XmlElement).SetAttribute("readonly", "true")
            lDoc.Save(lCopy)
            WADcMDParam.LoadDefinitions(lCopy)
            lBox = ShowBox(Param(LoadSample(), "SERIES"), lForm)
            Assert.False(lBox.btnNewRow.Enabled)
            Assert.False(lBox.btnDeleteRow.Enabled)
            Assert.False(lBox.btnMoveRowUp.Visible)
            Assert.False(lBox.btnMoveRowDown.Visible)
            ' Its rows, the "*" row too, cannot be edited.
            Assert.False(FindAll(Of WADctlQSTextBox)(Lines(lBox)(0))(0).Enabled)
            Assert.False(FindAll(Of WADctlQSTextBox)(Lines(lBox)(3))(0).Enabled)
        Finally
            WADcMDParam.LoadDefinitions(lDefinitions)
            File.Delete(lCopy)
            If lForm IsNot Nothing Then lForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CompositeCollectionHasColumnHeadersOverItsRows()
        Dim lForm As Form = Nothing
        Try
            Dim lColumns As WADcParameterInstance = Param(LoadSample(), "COLUMNS")
            Dim lBox As ctlOrderedCollectionBox = ShowBox(lColumns, lForm)
            ' The header is a composite label line inside the top collection line. Its column
            ' labels are sorted by screen X, and its own ctlLabel is left out.
            Dim lHeader As ctlParameterCompositeLabelLine = FindAll(Of ctlParameterCompositeLabelLine)(Lines(lBox)(0)).Single()
            Assert.Equal({"Name", "Width", "Shown"}, FindAll(Of Label)(lHeader).Where(Function(l) l IsNot lHeader.ctlLabel).OrderBy(Function(l) l.PointToScreen(Point.Empty).X).Select(Function(l) l.Text).ToArray())
            ' The header's blank number gives the leading comma.
            Assert.Equal(",1,2,*", Numbers(lBox))
            Dim lFirst As WADctlParameterCompositeLine = FindAll(Of WADctlParameterCompositeLine)(Lines(lBox)(1)).Single()
            Dim lFields As List(Of WADctlQSTextBox) = FindAll(Of WADctlQSTextBox)(lFirst)
            ' Only the two leftmost text fields of the first row are compared.
            Assert.Equal({"Region", "120"}, lFields.OrderBy(Function(f) f.PointToScreen(Point.Empty).X).Select(Function(f) f.Text).Take(2).ToArray())
            ' Typing into the "*" row's first column adds a real row, and the header stays.
            TypeText(FindAll(Of WADctlQSTextBox)(Lines(lBox)(3)).OrderBy(Function(f) f.PointToScreen(Point.Empty).X).First(), "Cost")
            Dim lNew As XmlNode = lColumns.ChildNodes.OfType(Of WADcParameterInstance)().Last()
            ' A row's name lives in its NAME child parameter, which is read through the bi
            ' namespace manager.
            Assert.Equal("Cost", lNew.SelectSingleNode("bi:param[@name='NAME']/@value", PSParameterSet.cNSMGR).Value)
            Assert.Equal(",1,2,3,*", Numbers(lBox))
            ' Assert.Same checks that the header control survived the new row rather than being
            ' rebuilt.
            Assert.Same(lHeader, FindAll(Of ctlParameterCompositeLabelLine)(Lines(lBox)(0)).Single())
        Finally
            If lForm IsNot Nothing Then lForm.Close()
        End Try
    End Sub

    ''' <summary>The NAME column of each row of COLUMNS, in document order.</summary>
    Private Function ColumnNames(ByVal iColumns As WADcParameterInstance) As String
        ' Each row's NAME child is found with the bi prefix from PSParameterSet.cNSMGR.
        Return String.Join(",", iColumns.ChildNodes.OfType(Of WADcParameterInstance)().Select(Function(p) p.SelectSingleNode("bi:param[@name='NAME']/@value", PSParameterSet.cNSMGR).Value))
    End Function

    <Fact>
    Public Sub RowsNeverPassTheHeaderOrTheStarRow()
        Dim lForm As Form = Nothing
        Try
            Dim lColumns As WADcParameterInstance = Param(LoadSample(), "COLUMNS")
            Dim lBox As ctlOrderedCollectionBox = ShowBox(lColumns, lForm)
            Dim lHeader As CtlCollectionLine = Lines(lBox)(0)
            ClickRow(lBox, 1)
            ' Region is the first real row, so moving it up would pass the header; the order stays
            ' the same.
            lBox.btnMoveRowUp.PerformClick()
            Assert.Equal("Region,Revenue", ColumnNames(lColumns))
            ' Clicking row 1 again deselects it before the last real row, Revenue, is selected.
            ClickRow(lBox, 1)
            ClickRow(lBox, 2)
            ' Moving Revenue down would pass the star row, so the order stays the same.
            lBox.btnMoveRowDown.PerformClick()
            Assert.Equal("Region,Revenue", ColumnNames(lColumns))
            Assert.Equal(",1,2,*", Numbers(lBox))
            ' The "*" row and the header cannot be selected or deleted.
            ClickRow(lBox, 3)
            Assert.False(Lines(lBox)(3).Selected)
            PressKey(NumberButton(Lines(lBox)(3)), Keys.Delete)
            PressKey(NumberButton(lHeader), Keys.Delete)
            ' The four lines remain: the header, two rows and the star row.
            Assert.Equal(4, Lines(lBox).Count)
            ' Deleting the first row and adding one at the end keep the header on top.
            PressKey(NumberButton(Lines(lBox)(1)), Keys.Delete)
            lBox.btnNewRow.PerformClick()
            Assert.Equal("Revenue,%NV%", ColumnNames(lColumns))
            Assert.Equal(",1,2,*", Numbers(lBox))
            Assert.Same(lHeader, Lines(lBox)(0))
        Finally
            If lForm IsNot Nothing Then lForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub WithStableIndexesADeletedRowKeepsItsLine()
        Dim lForm As Form = Nothing
        Try
            ' This setting is global and is reset to False in the Finally block.
            PubSettings.AppSettings.CollectionsStableIndex = True
            Dim lSeries As WADcParameterInstance = Param(LoadSample(), "SERIES")
            Dim lBox As ctlOrderedCollectionBox = ShowBox(lSeries, lForm)
            ClickRow(lBox, 0)
            ' With stable indexes, Actual leaves the document but the box still shows three
            ' numbered lines.
            lBox.btnDeleteRow.PerformClick()
            Assert.Equal("Plan,Forecast", RowValues(lSeries))
            Assert.Equal("1,2,3,*", Numbers(lBox))
        Finally
            PubSettings.AppSettings.CollectionsStableIndex = False
            If lForm IsNot Nothing Then lForm.Close()
        End Try
    End Sub

End Class
