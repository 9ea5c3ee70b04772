Option Strict On

Imports System.Xml
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Diagnostics
Imports com.sap.bi.et.wad.WADServices
Imports com.sap.bi.et.wad.wadconst
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.appl.Log
Imports com.sap.bi.et.common.wadpageobjects


Imports com.sap.bi.et.common.BExControls


''' <summary>
''' User control showing the Properties Table (a.k.a. Grid).
''' </summary>
''' <remarks>
''' This class is instantiated within ctlPropertiesPanel.
''' </remarks>
Public Class WADctlPropertiesTable
    Inherits System.Windows.Forms.UserControl


    ' ******************************************************************
    ' * Private Constants
    ' ******************************************************************
    Private Const sSrcollbarWidth As Integer = 32


    ' ******************************************************************
    ' * Fields
    ' ******************************************************************
    Private mXP As Integer = 0
    Private mYP As Integer = 0
    Private mWidth As Integer = 200
    ''' <summary>
    ''' -1 makes AddControl fall back to half the available width.
    ''' </summary>
    Private mFirstColWidthRec As Integer = -1
    Private Const cInitialTabIndex As Integer = 50000
    Private lRenderGrid As Boolean = True
    Private mActualState As Boolean = False
    Private propDefaultHeightForAllChildren As Integer
    Private mPosGroupFilter() As String
    Private mNegGroupFilter() As String
    ''' <summary>
    ''' Shared by every instance, so a fill in any table restarts the numbering for all of them.
    ''' </summary>
    Private Shared mTabIndex As Integer = cInitialTabIndex


    ''' <summary>
    '''  Create an instance of the WADctlPropertiesTable
    ''' </summary>
    ''' <remarks>
    ''' Call the Windows Form Designer generated InitializeComponent method
    ''' </remarks>
    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub 'New

    ''' <summary>
    ''' Add Parameterized User Control for a given Parameter Instance ([WADcParameterInstance])
    ''' </summary>
    ''' <param name="ctlme">Parent Control to which the new 
    ''' Control is to be added.</param>
    ''' <param name="mXP">x-Coordinate of the top left corner,
    ''' in pixels.</param>
    ''' <param name="mYP">y-Coordinate of the top left corner,
    ''' in pixels.</param>
    ''' <param name="mWidth">Total available width</param>
    ''' <param name="nd">Given parameter instance</param>
    ''' <param name="iLevel">Level of the parameter instance 
    '''  in relation to the root.</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' <blockquote>
    ''' This Function is called from <br/>
    ''' soWADpropertiesCtl.HandleUserControlHorInstantiateParameter() <i>(parameterized UserControls in PropertiesGrid)</i><br/>
    ''' soWADpropertiesCtl.HandleUserControlSingleSet() <i>(other UserControls)</i>
    ''' </blockquote>
    ''' </remarks>
    Friend Shared Function AddControl(ByRef ctlme As Control, ByRef mXP As Integer, ByRef mYP As Integer, ByRef mWidth As Integer, ByVal iFirstColWidthRec As Integer, ByVal nd As WADcParameterInstance, ByVal iLevel As Integer, Optional ByVal iAsField As Boolean = False, Optional ByVal NoDock As Boolean = False, Optional ByVal AsLabel As Boolean = False) As IWADParameterUC
        Dim lColIndex As WADcMDParam.EnumAttributeDisplayCategory

        ' The result is tested bitwise for WADNothingDisplay below, but matched by exact value in
        ' the Select Case blocks. A value carrying more than one flag therefore falls through to
        ' Case Else.
        lColIndex = nd.ClassifyAttributeDisplay(iAsField, iLevel = 0)

        If iFirstColWidthRec < 0 Then
            ' Only the local copy changes because the parameter is ByVal. With the field's default
            ' of -1 and a width of 200, the first column gets 100 pixels on every call.
            iFirstColWidthRec = mWidth \ 2
        End If

        'Cancel processing of the method if the parameter is hidden and the user does
        'not want to see hidden status 
        If Not PubSettings.AppSettings.UnhideHidden Then
            ' Hidden parameters are skipped only while UnhideHidden is off. With it on, both
            ' checks are bypassed and hidden parameters get editors.
            If WADcMDParam.EnumAttributeDisplayCategory.WADNothingDisplay = (lColIndex And WADcMDParam.EnumAttributeDisplayCategory.WADNothingDisplay) Then
                Return Nothing
            End If
            ' If MDParam cannot be read, the exception is only traced and the parameter is still
            ' shown.
            Try
                If nd.MDParam.ParamType() Is PSParameterSet.PARAMTYPE.scHIDDEN Then Return Nothing
            Catch ex As Exception
                Log.Trace.Exception(ex, "All Parameters should have MDParam")
            End Try
        End If

        If AsLabel Then
            Select Case lColIndex

                Case WADcMDParam.EnumAttributeDisplayCategory.WADCompositionLabelLine
                    ' A composite label line that would open as a separate dialog is built but
                    ' never added to ctlme. Nothing is returned, so the caller attaches no
                    ' handlers.
                    Dim lctp As IWADParameterUC = New ctlParameterCompositeLabelLine(nd, mXP, mYP, mWidth, 16, iFirstColWidthRec)
                    'If the subnode would be a separate dialog: do not add this as node in the same dialog
                    If DirectCast(lctp, ctlParameterCompositeLabelLine).fIsSubDialog Then
                        Return Nothing
                    End If
                    ' Without docking, the control keeps the bounds it was created with.
                    If Not NoDock Then lctp.UC.Dock = DockStyle.Top
                    ctlme.Controls.Add(lctp.UC)
                    ' Index 0 puts the new control at the front of the z-order. With
                    ' DockStyle.Top, WinForms docks the highest index first, so each newly added
                    ' control lands below the ones added before it and the grid reads top to
                    ' bottom in the order of adding.
                    ctlme.Controls.SetChildIndex(lctp.UC, 0)
                    mYP += lctp.Height
                    SetTabIndices(lctp)
                    Return lctp

                Case Else
                    Dim lu As IWADParameterUC
                    If iAsField Then
                        lu = WADctlParameterField.GetField(nd, mXP, mYP, mWidth, 16, False, iFirstColWidthRec, True)
                    Else
                        lu = WADctlParameterLine.GetLine(nd, mXP, mYP, mWidth, 16, False, iFirstColWidthRec, iLevel, True)
                    End If
                    If Not NoDock Then lu.UC.Dock = DockStyle.Top
                    ctlme.Controls.Add(lu.UC)
                    ctlme.Controls.SetChildIndex(lu.UC, 0)
                    ' Line and field editors advance the running Y by a fixed 16 pixels, while
                    ' composite editors advance by their own reported Height.
                    mYP += 16
                    SetTabIndices(lu)
                    Return lu
            End Select
        Else
            Select Case lColIndex
                Case WADcMDParam.EnumAttributeDisplayCategory.WADNormalLine
                    Dim lu As IWADParameterUC
                    If iAsField Then
                        lu = WADctlParameterField.GetField(nd, mXP, mYP, mWidth, 16, False, iFirstColWidthRec, False)
                    Else
                        lu = WADctlParameterLine.GetLine(nd, mXP, mYP, mWidth, 16, False, iFirstColWidthRec, iLevel, False)
                    End If
                    If Not NoDock Then lu.UC.Dock = DockStyle.Top
                    ctlme.Controls.Add(lu.UC)
                    ctlme.Controls.SetChildIndex(lu.UC, 0)
                    mYP += 16
                    SetTabIndices(lu)
                    Return lu

                Case WADcMDParam.EnumAttributeDisplayCategory.WADCompositionLabelLine
                    Dim lctp As IWADParameterUC = New WADctlParameterCompositeLine(nd, mXP, mYP, mWidth, 16, iFirstColWidthRec)
                    If Not NoDock Then lctp.UC.Dock = DockStyle.Top
                    ctlme.Controls.Add(lctp.UC)
                    ctlme.Controls.SetChildIndex(lctp.UC, 0)
                    mYP += lctp.Height
                    SetTabIndices(lctp)
                    Return lctp

                Case WADcMDParam.EnumAttributeDisplayCategory.VerticalBox1
                    Dim h As Integer = 16
                    Dim lctp As IWADParameterUC = New WADctlParameterCompositeVerticalBox(nd, mXP, mYP, mWidth, h, iFirstColWidthRec)
                    If Not NoDock Then lctp.UC.Dock = DockStyle.Top
                    Try
                        ctlme.Controls.Add(lctp.UC)
                    Catch ex As Exception
                        Log.Debug.Fail("So what", "")
                    End Try
                    ctlme.Controls.SetChildIndex(lctp.UC, 0)
                    mYP += lctp.Height
                    SetTabIndices(lctp)
                    Return lctp

                Case WADcMDParam.EnumAttributeDisplayCategory.WADCollectionSubDialogLine
                    Dim lctp As IWADParameterUC = WADctlParameterLine.GetLine(nd, mXP, mYP, mWidth, 16, True, iFirstColWidthRec, iLevel, False)
                    If Not NoDock Then lctp.UC.Dock = DockStyle.Top
                    ctlme.Controls.Add(lctp.UC)
                    ctlme.Controls.SetChildIndex(lctp.UC, 0)
                    mYP += lctp.Height
                    SetTabIndices(lctp)
                    Return lctp

                Case WADcMDParam.EnumAttributeDisplayCategory.Collection2, WADcMDParam.EnumAttributeDisplayCategory.Collection
                    Dim lctp As IWADParameterUC = New ctlOrderedCollectionBox(nd, mXP, mYP, mWidth, 16, iFirstColWidthRec)
                    If Not NoDock Then lctp.UC.Dock = DockStyle.Top
                    ctlme.Controls.Add(lctp.UC)
                    ctlme.Controls.SetChildIndex(lctp.UC, 0)
                    mYP += lctp.Height
                    SetTabIndices(lctp)
                    Return lctp

                Case WADcMDParam.EnumAttributeDisplayCategory.WADCollectionOrderedCollectionLine
                    Dim lctp As IWADParameterUC = WADctlParameterLine.GetLine(nd, mXP, mYP, mWidth, 16, True, iFirstColWidthRec, iLevel, False)
                    If Not NoDock Then lctp.UC.Dock = DockStyle.Top
                    ctlme.Controls.Add(lctp.UC)
                    ctlme.Controls.SetChildIndex(lctp.UC, 0)
                    mYP += lctp.Height
                    SetTabIndices(lctp)
                    Return lctp
                Case WADcMDParam.EnumAttributeDisplayCategory.WADCollectionOrderedCollectionBox, WADcMDParam.EnumAttributeDisplayCategory.ExpandedCollection
                    Dim lctp As IWADParameterUC = New ctlOrderedCollectionBox(nd, mXP, mYP, mWidth, 16, iFirstColWidthRec)
                    If Not NoDock Then lctp.UC.Dock = DockStyle.Top
                    ctlme.Controls.Add(lctp.UC)
                    ctlme.Controls.SetChildIndex(lctp.UC, 0)
                    mYP += lctp.Height
                    SetTabIndices(lctp)
                    Return lctp
                Case WADcMDParam.EnumAttributeDisplayCategory.Choice2, WADcMDParam.EnumAttributeDisplayCategory.Choice
                    Dim lctp As IWADParameterUC = New WADctlParameterCompositeVerticalBox(nd, mXP, mYP, mWidth, 16, iFirstColWidthRec)
                    If Not NoDock Then lctp.UC.Dock = DockStyle.Top
                    ctlme.Controls.Add(lctp.UC)
                    ctlme.Controls.SetChildIndex(lctp.UC, 0)
                    mYP += lctp.Height
                    SetTabIndices(lctp)
                    Return lctp
                Case WADcMDParam.EnumAttributeDisplayCategory.WADNopLine
                    Dim lu As IWADParameterUC
                    If iAsField Then
                        lu = WADctlParameterField.GetField(nd, mXP, mYP, mWidth, 16, True, iFirstColWidthRec, False)
                    Else
                        lu = WADctlParameterLine.GetLine(nd, mXP, mYP, mWidth, 16, True, iFirstColWidthRec, iLevel, False)
                    End If
                    If Not NoDock Then lu.UC.Dock = DockStyle.Top
                    ctlme.Controls.Add(lu.UC)
                    ctlme.Controls.SetChildIndex(lu.UC, 0)
                    mYP += 16
                    SetTabIndices(lu)
                    Return lu

                Case Else
                    ' Any unmatched category produces a message box, and the method then returns
                    ' Nothing, so that parameter gets no editor.
                    Message.MsgBox("Unknown category" + lColIndex.ToString)
            End Select
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Pre-incremented, so after ResetTabIndex the first number handed out is 50001.
    ''' </summary>
    Private Shared ReadOnly Property NextFreeTabIndex() As Integer
        Get
            mTabIndex += 1
            Return mTabIndex
        End Get
    End Property
    Private Shared Sub ResetTabIndex()
        mTabIndex = cInitialTabIndex
    End Sub
    Private Shared Sub SetTabIndices(ByRef luc As IWADParameterUC)
    End Sub
    Public Shared Sub SetTabIndicesForWholeGrid(ByRef iControl As Control)
        iControl.TabIndex = NextFreeTabIndex
        Dim lc As Control
        ' Children were inserted at index 0, so the highest index is the first one added. Walking
        ' downward numbers the tab order top to bottom, and each control is numbered before its
        ' own children, depth first.
        For i As Integer = iControl.Controls.Count - 1 To 0 Step -1
            lc = iControl.Controls.Item(i)
            lc.TabIndex = NextFreeTabIndex
            SetTabIndicesForControl(lc)
        Next
    End Sub
    Private Shared Sub SetTabIndicesForControl(ByRef iControl As Control)
        Dim lc As Control
        For i As Integer = iControl.Controls.Count - 1 To 0 Step -1
            lc = iControl.Controls.Item(i)
            lc.TabIndex = NextFreeTabIndex
            SetTabIndicesForControl(lc)
        Next


    End Sub

    ''' <summary>
    ''' Clears all the parameterset nodes from the panel
    ''' </summary>
    ''' <remarks>
    ''' <blockquote>
    ''' This Method is called from<br/>
    ''' ctlPropertiesTable.SetParameterset, ctlPropertiesTab.FillGrid <br/>      'to update the panel before filling-in new nodes<br/>
    ''' soWADpropertiesCtl.HandleUserControlSingleSet(), soWADpropertiesCtl.HandleUserControlResetSingleSet <br/>
    ''' soWADpropertiesCtl.HandleUserControlResetParameterSet()  <i>(used by EditLocalVariables)</i><br/>      'to reset the panel
    ''' </blockquote>
    ''' </remarks>
    Public Sub ClearScreen()
        ' Exceptions are logged and swallowed, so the caller's fill continues even if clearing
        ' failed.
        Try
            ' Required to properly clear properties
            For Each lch As Control In pnlChildren.Controls
                ' Editors are detached from their parameter nodes before ClearControlsRecursive
                ' removes them. Controls that do not implement IWADParameterUC are removed without
                ' detaching.
                If TypeOf lch Is IWADParameterUC Then
                    CType(lch, IWADParameterUC).DetachNode()
                End If
            Next
            WADctlPropertiesPanel.ClearControlsRecursive(pnlChildren)
            txtParamExplanation.Text = ""
        Catch exc As Exception
            Log.Debug.Exception(exc)
        End Try
    End Sub

    ''' <summary>
    ''' Set the WADcParameterSet
    ''' </summary>
    ''' <param name="iParameterSet">ParameterSet Node (<See cref="WADcParameterSet"/>)</param>
    ''' <param name="iWidth">Total Width in pixels</param>
    ''' <param name="iLevel">Level (or Depth) at which the ParameterSet Node is to be set 
    ''' ('0' for root, 1 for child of root, and so on.)</param>
    ''' <remarks>
    ''' <blockquote>
    ''' This Method is called from ctlPropertiestable.FillGrid(). <br/>
    ''' ctlPropertiestable.FillGrid() (indirectly) is called from soWADPropertiesCtl.RefreshObjectProperties(). <br/>
    ''' ctlPropertiestable.FillGrid() is called with either a "Reference ParameterSet Node" OR the Root ParameterSet node (the object itself's ParameterSet node).<br/>
    ''' In this method, the "ParameterRoot" of the Parameterset node is passed to SetRootParameter() method.<br/>
    ''' <example>
    ''' Object( "Root ParameterSet"( "Title" ( ... ), "Caption"(   ...  ),  )      -- (1) <br/>
    ''' Are you passing (1) OR do you just require the "Parameter Root" node i.e. in the above example (2) <br/>
    ''' Object( "ParameterSet"( "Root Parameter"("Chart Title"( ...),  "Description" ( ..)         -- (2)<br/>
    ''' Object ( "Root parameterSet" ( "Caption"( "Parameter Root" ( "Title" .... ) .... -- (3)<br/>
    '''   So this method is passing the "Parameter Root" node (i.e. (2)) to the SetRootParameter() method<br/>
    ''' </example>
    ''' </blockquote>
    ''' </remarks>
    Public Sub SetParameterset(ByVal iParameterSet As WADcParameterSet, ByVal iWidth As Integer, ByVal iLevel As Integer)
        SetRootParameter(iParameterSet.ParameterRoot, iWidth, iLevel)
    End Sub

    ''' <summary>
    ''' Fills the grid with the child parameters of the given root parameter.
    ''' </summary>
    ''' <param name="iParameterRoot">ParameterSet Node</param>
    ''' <param name="iWidth">Total Width in pixels</param>
    ''' <param name="iLevel">Level (or Depth) to which the ParameterSet Node is to be set.</param>
    ''' <remarks>
    ''' <blockquote>
    ''' This Method is called from  ctlPropertiesPanel.ctlPropertiestabFillGrid(), setWADpropertiesctl.HandleUserControlResetSingleSet
    ''' In this method, the "top" node's children become the params of the ParameterSet (in bi namespace).<br/>
    ''' <example>
    ''' Object( "Root ParameterSet"( "Title" ( ... ), "Caption"(   ...  ),  ) <br/>
    ''' For the above example, the iParameterRoot would be "Root ParameterSet" node and the top node would be object ( i.e. "Root parameter set" is a PSNode default name)<br/>
    ''' </example>
    ''' </blockquote>
    ''' </remarks>
    Public Sub SetRootParameter(ByVal iParameterRoot As WADcParameterInstance, ByVal iWidth As Integer, ByVal iLevel As Integer)
        Dim li As WADcParameterInstance
        Dim luc As IWADParameterUC
        Dim lparInst As WADcParameterInstance
        ' While lRenderGrid is False the call does nothing, and the previous editors stay on
        ' screen.
        If lRenderGrid = False Then
            Exit Sub
        End If
        Try
            ResetTabIndex()
            Me.SuspendLayout()
            pnlChildren.SuspendLayout()
            ClearScreen()

            ' Position and width are reset before each fill. The width is always 200 here, so the
            ' first column defaults to 100 pixels.
            mXP = 0 : mYP = 0 : mWidth = 200
            ' An empty fill leaves an empty grid and resumes the layout suspended above.
            If iParameterRoot Is Nothing Then
                SetSizeOfTheChildren()
                Exit Sub
            End If
            li = iParameterRoot
            For Each lparInst In li.ChildParams
                ' A child is shown only if it passes the group filter and has something visible
                ' beneath it.
                If isNotHidden(lparInst) AndAlso lparInst.HasVisibleChildren Then
                    luc = AddControl(CType(pnlChildren, Control), mXP, mYP, mWidth, mFirstColWidthRec, lparInst, iLevel)
                    If Not luc Is Nothing Then
                        AddHandler luc.UCSizeChanged, AddressOf Me.Handle_UCSizeChanged
                        AddHandler luc.DisplayParameterExplanation, AddressOf Me.Handle_DisplayParamExplanation
                    End If
                End If
            Next
            ' Tab numbers are assigned before SetSizeOfTheChildren resumes the layout suspended
            ' above.
            SetTabIndicesForWholeGrid(CType(pnlChildren, Control))
            SetSizeOfTheChildren()

        Catch ex As Exception
            Log.Trace.Fail("Exception in Property Fill " & ex.Message)
            SetSizeOfTheChildren()
        End Try
    End Sub

    ''' <summary>
    ''' Set the state of the Refresh pictureBox
    ''' </summary>
    ''' <param name="iOnOff"></param>
    ''' <remarks>
    ''' <blockquote>
    ''' This Method is called from SetParameterset().<br/>
    ''' In this method, the Actual state, i.e. Off or On of pitureBox is being set
    ''' </blockquote>
    ''' </remarks>
    Protected Sub SetRefresh(ByVal iOnOff As Boolean)
        ' Acts only on a change of state, so repeated calls with the same value do nothing.
        If mActualState <> iOnOff Then
            ' The notice is resized to cover the scrolling area before it is shown.
            pnlInfo.Size = pnlContent.Size
            pnlInfo.Visible = iOnOff
            pnlInfo.Refresh()
            ' Refresh paints synchronously. The fill runs on the UI thread, so without this the
            ' notice would not appear until the fill had finished. The thread then sleeps 50 ms on
            ' every change of state.
            Me.Refresh()
            mActualState = iOnOff
            Threading.Thread.Sleep(50)
        End If
    End Sub

    ''' <summary>
    ''' Return the default Height of the PropertyGrid
    ''' </summary>
    ''' <value></value>
    ''' <remarks>
    ''' <blockquote>
    ''' This Method in called from WadPropertiesCtl.FeedbackRDPropertiesSize()
    ''' This Method returns the sum of the Height of the panel, the splitter and the txtParamExplanation
    ''' </blockquote>
    ''' </remarks>
    Public ReadOnly Property DefaultHeightForAllChildren() As Integer
        Get
            ' Set by SetSizeOfTheChildren; zero until the first fill.
            Return propDefaultHeightForAllChildren
        End Get
    End Property

    ''' <summary>
    ''' Sets the group filter. If the iPositiveGroups is not null then the PropertiesGrid
    ''' will show only the given groups. If iNegativeGroups is not null then the
    ''' PropertiesGrid will hide the given groups.
    ''' </summary>
    ''' <param name="iPositiveGroups"></param>
    ''' <param name="iNegativeGroups"></param>
    ''' <remarks>
    ''' <blockquote>
    ''' This Method is called <br/>
    ''' 1. From WadPropertiesCtl.SetWADObject()<br/>
    ''' 2. From WadPropertiesCtl.HandleSetWadProperty() <br/>
    ''' 3. From WadPropertiesCtl.HandleResetWadProperty() <br/>
    ''' <see cref="WADctlPropertiesTable"/> is told whether to show or hide certain parameter groups.
    ''' </blockquote>
    ''' </remarks>
    Public Sub SetGroupFilter(ByVal iPositiveGroups() As String, ByVal iNegativeGroups() As String)
        ' Only the array references are kept and nothing is rebuilt here. Both SetRootParameter
        ' and SetParameterset(XmlNode) consult them, on their next call.
        mPosGroupFilter = iPositiveGroups
        mNegGroupFilter = iNegativeGroups
    End Sub
    Private Function isNotHidden(ByVal iPI As WADcParameterInstance) As Boolean
        ' A key in the negative list is always hidden, even if it is also in the positive list.
        ' With no positive list, everything else is shown. With a positive list, only keys in it
        ' are shown, so an empty positive array hides every parameter. Keys match ExpansionKey by
        ' exact string equality.
        If mPosGroupFilter Is Nothing AndAlso mNegGroupFilter Is Nothing Then
            Return True
        End If

        If Not mNegGroupFilter Is Nothing Then
            If -1 <> Array.IndexOf(mNegGroupFilter, iPI.ExpansionKey) Then
                Return False
            End If
        End If
        If mPosGroupFilter Is Nothing Then
            Return True
        End If
        If Not mPosGroupFilter Is Nothing Then
            If -1 <> Array.IndexOf(mPosGroupFilter, iPI.ExpansionKey) Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Set the XmlNode for the parameters of a given Object
    ''' </summary>
    ''' <param name="iXMLNode">XmlNode of the Parameter Instances to be set as the "child parameterset node"</param>
    ''' <param name="iWidth">Total Width in pixels</param>
    ''' <param name="iLevel">Level (or Depth) to which the ParameterSet Node is to be set.</param>
    ''' <remarks>
    ''' <blockquote>
    ''' This Method is called from <br/>
    ''' WADctlPropertiestabPanel.FillGrid() <br/>
    '''  soWADPropertiesCtl.FeedbackSetProperty() <i>command optimized set parameters</i>
    ''' </blockquote>
    ''' </remarks>
    Public Sub SetParameterset(ByVal iXMLNode As XmlNode, ByVal iWidth As Integer, ByVal iLevel As Integer)
        Dim c As XmlNode
        Dim pS As XmlNode
        Dim pchildren As XmlNodeList
        Dim litp As IWADParameterUC
        Dim lparInstance As WADcParameterInstance
        Try
            ResetTabIndex()
            SetRefresh(True)
            Me.SuspendLayout()
            pnlChildren.SuspendLayout()
            ClearScreen()
            mXP = 0 : mYP = 0
            c = iXMLNode
            ' The search stays inside iXMLNode. It yields the first element child of the first
            ' bi:parameterset below it in document order.
            pS = c.SelectSingleNode(".//bi:parameterset/bi:*[1]", PSParameterSet.cNSMGR)

            If pS Is Nothing Then
                ' Without a parameterset, the node itself is used if it is an item, command,
                ' data_provider or pattern element in the bisp namespace.
                If c.LocalName = "item" OrElse c.LocalName = "command" OrElse c.LocalName = "data_provider" OrElse c.LocalName = "pattern" Then
                    If c.NamespaceURI = "http://xml.sap.com/2005/01/bi/wad/bisp" Then
                        pS = c
                    End If
                End If
            End If

            If Not pS Is Nothing Then pchildren = pS.SelectNodes("bi:param", PSParameterSet.cNSMGR)

            ' An empty fill leaves an empty grid, resumes the layout suspended above and turns the
            ' notice off.
            If pchildren Is Nothing Then
                SetSizeOfTheChildren()
                SetRefresh(False)
                Exit Sub
            End If
            ' Each bi:param node is converted to WADcParameterInstance. A node of another type
            ' throws, and the catch below ends the fill.
            For Each lparInstance In pchildren
                ' The same group filter and visibility test as in SetRootParameter.
                If Not (isNotHidden(lparInstance) AndAlso lparInstance.HasVisibleChildren) Then Continue For
                litp = AddControl(CType(pnlChildren, Control), mXP, mYP, mWidth, mFirstColWidthRec, lparInstance, iLevel)
                If Not litp Is Nothing Then
                    AddHandler litp.UCSizeChanged, AddressOf Me.Handle_UCSizeChanged
                    AddHandler litp.DisplayParameterExplanation, AddressOf Me.Handle_DisplayParamExplanation
                End If
            Next
            ' Here layout is resumed before tab numbering, the reverse of SetRootParameter.
            SetSizeOfTheChildren()
            SetTabIndicesForWholeGrid(CType(pnlChildren, Control))
            SetRefresh(False)
        Catch ex As Exception
            Log.Trace.Fail("Exception in Property Fill " & ex.Message)
            ' The layout is resumed and the reloading notice turned off on failure too.
            SetSizeOfTheChildren()
            SetRefresh(False)
        End Try
    End Sub

    Friend Sub Handle_DisplayParamExplanation(ByVal eSender As Object, ByVal iArgs As IParameterExplanationEventArgs)
        txtParamExplanation.Text = iArgs.mDescription
    End Sub

    Public Sub Handle_UCSizeChanged()
        Me.SuspendLayout()
        pnlChildren.SuspendLayout()
        'Get total Y of the children
        mYP = 0
        Dim c As Control
        For Each c In pnlChildren.Controls
            mYP += c.Height
        Next
        SetSizeOfTheChildren()
        pnlChildren.ResumeLayout()
        Me.ResumeLayout()
    End Sub
    Private Sub SetSizeOfTheChildren()
        ' Two pixels are added for the one-pixel FixedSingle border on each side of pnlChildren.
        ' Example: three 16-pixel lines give 48 + 2 = 50. With the 40-pixel description box and
        ' the 3-pixel splitter, the default height is 93.
        mYP += 2
        pnlChildren.Height = mYP
        propDefaultHeightForAllChildren = mYP + txtParamExplanation.Height + splSplitter.Height

        ' This resumes layout the caller suspended, so every caller must suspend both controls
        ' first.
        pnlChildren.ResumeLayout()
        Me.ResumeLayout()

    End Sub

    Private Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Start support for tooltips on UC tooltips
        ' However, tooltip info is set per UC. So, pass the UC-level tooltip pointer
        ' to the parameterset object, so that it uses this tooltip object.
        PSParameterSet.ctlTooltip = tltInfoToolTip
        lblReloading.Text = WADR3Text.WADText("925", "Reloading...")
        ' Placed above the grid's numbers so the description pane comes last in tab order. This
        ' holds while a fill numbers no more than 9998 controls (50001 to 59998).
        txtParamExplanation.TabIndex = 59999
    End Sub

End Class
