' Shows a composite parameter as a collapsible group: a 16-pixel header row with a label and an
' expand button, and below it a content panel holding a nested parameter set (pnlChildren) beside
' a bracket panel. The constructor binds the parameter through SetNode, which fills the nested set
' and sizes the box from its height, and then restores the saved expanded state from the registry.
' Size, update and explanation events from the nested set are re-raised with this control as
' sender, so a parent can treat the whole group as one parameter control. Row handlers move
' collection lines in the content panel together with their XML nodes.
Option Strict On
Option Explicit On 

Imports com.sap.bi.et.wad.WADServices
Imports com.sap.bi.et.wad.wadconst
Imports com.sap.bi.et.wad.pageobjects
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports System.Windows.Forms
Imports System.Xml
Imports System.Drawing

Public Class WADctlParameterCompositeVerticalBox
    Inherits System.Windows.Forms.UserControl
    Implements IWADParameterUC

    Public Const cExtraSpaceAfterGroup As Integer = 2       'additional pixels after last control

    ''' <summary>
    ''' Raised after a collapse or expand and after the nested set changes size, so the containing
    ''' layout can reflow around the new height.
    ''' </summary>
    Friend Event UCSizeChanged() Implements IWADParameterUC.UCSizeChanged
    Friend Event PostUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs) Implements IWADParameterUC.PostUpdate
    Friend Event PriorUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs) Implements IWADParameterUC.PriorUpdate

    Friend Event DisplayParameterExplanation(ByVal eSender As Object, ByVal iExplanation As IParameterExplanationEventArgs) Implements IWADParameterUC.DisplayParameterExplanation
    ''' <summary>
    ''' Recommended first-column width passed in by the creator; it stays -1 unless the constructor
    ''' receives another value.
    ''' </summary>
    Public mFirstColWidthRec As Integer = -1


    Private mPSParameter As WADcParameterInstance

    Private cAccDescriptionCollapsed As String = WADR3Text.WADText("933", "State: Collapsed.")
    Private cAccDescriptionExpanded As String = WADR3Text.WADText("934", "State: Expanded.")
    Private cAccDescriptionToDo As String = WADR3Text.WADText("935", "Press spacebar to change state.")


    Private mXP As Integer = 0
    Private mYP As Integer = 0
    Private mWidth As Integer = 500
    ''' <summary>
    ''' Only a starting value; SetHeightFrommYP overwrites it. Expanding restores the box to the
    ''' most recent value.
    ''' </summary>
    Private mExpandedHeight As Integer = 66

    Private mCount As Integer = 0

#Region "Inizialization + Handling Interface Requirement: Size"
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The caller gets the resulting height back through eHeight so it can place the next control
    ''' below. The saved expansion state is looked up by the parameter's ExpansionKey and defaults
    ''' to expanded.
    ''' </summary>
    Public Sub New( _
            ByVal iParam As WADcParameterInstance, _
            ByVal iX As Integer, ByVal iY As Integer, _
            ByVal iWidth As Integer, ByRef eHeight As Integer, Optional ByVal iFirstColWidth As Integer = -1)

        MyBase.New()
        InitializeComponent()

        Top = iY
        Left = iX
        MyBase.Width = iWidth
        mWidth = iWidth
        MyBase.Height = 16

        mFirstColWidthRec = iFirstColWidth

        btnExpand.Image = PropColors.cImgExpanded

        ' Must run before the registry check, because collapsing needs mExpandedHeight to have
        ' been computed and mPSParameter to be set.
        SetNode(iParam)

        Dim lExpanded As Boolean
        lExpanded = BExRegistryServices.RegistryGetBool("WAD\Expansion", iParam.ExpansionKey, True)
        If Not lExpanded Then
            ' The click handler toggles from the current Tag rather than setting a state, so this
            ' collapses the box only if Tag still marks it as expanded at this point. It also
            ' writes False back to the registry and raises events before any listener can be
            ' attached.
            btnExpand_Click(Nothing, Nothing)
        End If

        eHeight = MyBase.Height
        txtLabel.Font = WADPropertyGridColors.cFontCompositeLabel
    End Sub


    Public Property Level() As Integer
        Get
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

    Friend ReadOnly Property UC() As Control Implements IWADParameterUC.UC
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' The setter accepts only 16 and then changes nothing. Any other value throws
    ''' ParameterSetResizeException, so outside code cannot resize the box. The getter reports the
    ''' real height, which is mExpandedHeight while expanded.
    ''' </summary>
    Public Shadows Property Height() As Integer Implements IWADParameterUC.Height
        Get
            Return MyBase.Height
        End Get

        Set(ByVal Value As Integer)
            If Value <> 16 Then
                Throw New ParameterSetResizeException("Height must be fixed" & Value.ToString)
            End If
        End Set
    End Property

    Public Shadows Property Width() As Integer Implements IWADParameterUC.Width
        Get
            Return MyBase.Width
        End Get
        Set(ByVal value As Integer)
            MyBase.Width = value
        End Set
    End Property

    Public ReadOnly Property CanXShrink() As Boolean Implements IWADParameterUC.CanXShrink
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property CanYShrink() As Boolean Implements IWADParameterUC.CanYShrink
        Get
            Return True
        End Get
    End Property

    Public Sub ForceReSize(ByVal iWidth As Integer, ByVal iheight As Integer) Implements IWADParameterUC.ForceReSize
        'do nothing
    End Sub

#End Region   'Inizialization + Handling Interface Requirement: Size

    Friend Sub EchoDisplayParameterExplanation(ByVal e As Object, ByVal args As IParameterExplanationEventArgs)
        RaiseEvent DisplayParameterExplanation(Me, args)
    End Sub


    ''' <summary>
    ''' The Echo handlers re-raise events from the nested set with this control as sender, so
    ''' listeners see the group and not its inner panel.
    ''' </summary>
    Private Sub EchoPriorUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs) Handles pnlChildren.PriorUpdate
        RaiseEvent PriorUpdate(Me, args)
    End Sub

    Private Sub EchoPostUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs) Handles pnlChildren.PostUpdate
        RaiseEvent PostUpdate(Me, args)
    End Sub

    ''' <summary>
    ''' Builds the arguments from a sender that must be a Control and a tag that must be a
    ''' WADcParameterInstance; CType throws if either cast fails.
    ''' </summary>
    Private Sub EchoPriorUpdate2(ByVal e As Object, ByVal eTag As Object)
        RaiseEvent PriorUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
    End Sub

    Private Sub EchoPostUpdate2(ByVal e As Object, ByVal eTag As Object)
        RaiseEvent PostUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
    End Sub

    ''' <summary>
    ''' A Nothing node leaves the control unchanged. Otherwise the label falls back to ParamName
    ''' when LabelText is Nothing, and the tooltip appends LabelText in brackets; a Nothing
    ''' LabelText concatenates as an empty string, giving "Name []".
    ''' </summary>
    Public Sub SetNode(ByVal iNode As WADcParameterInstance)
        If Not iNode Is Nothing Then
            mPSParameter = iNode
        Else
            Exit Sub
        End If

        If iNode.LabelText Is Nothing Then
            txtLabel.Text = iNode.ParamName
        Else
            txtLabel.Text = iNode.LabelText
        End If

        If iNode.LabelDescription Is Nothing Then
            PSParameterSet.ctlTooltip.SetToolTip(txtLabel, iNode.ParamName & " [" & iNode.LabelText & "]")
        Else
            PSParameterSet.ctlTooltip.SetToolTip(txtLabel, iNode.LabelDescription & " [" & iNode.LabelText & "]")
        End If

        mXP = 16    'Parameterboxes are indented
        mYP = 0
        ' Content is indented 16 pixels from the left edge, so the nested set's recommended first
        ' column is reduced by the same 16 pixels.
        pnlPanelContent.Width = MyBase.Width - 16

        pnlChildren.FirstColWidthRec = mFirstColWidthRec - 16
        pnlChildren.SetParameterset(iNode, 1, False)
        ' The nested set's height is read only after SetParameterset has built its controls, and
        ' it becomes the mYP that drives the whole box height.
        mYP = CType(pnlChildren, Control).Height
        SetHeightFrommYP()
        SetLabelFont() 'after Expand Button
        MakeExpansionDescription()
    End Sub

    Private Sub SetHeightFrommYP()
        ' The expanded height is the children's height plus the 16-pixel header row plus the
        ' trailing gap. With children 80 pixels high it is 80 + 16 + 2 = 98, the content panel is
        ' 82 and the bracket is 98 - 16 - 2 = 80. A collapsed box keeps its 16-pixel height.
        mExpandedHeight = mYP + 16 + cExtraSpaceAfterGroup
        ' Tag "-" marks the expanded state; a collapsed box keeps its 16-pixel header height while
        ' the stored expanded height is still updated.
        If CType(btnExpand.Tag, String) = "-" Then MyBase.Height = mExpandedHeight
        pnlPanelContent.Height = mYP + cExtraSpaceAfterGroup
        CType(pnlChildren, Control).Height = mYP
        pnlWADODKL.Height = mExpandedHeight - 16 - cExtraSpaceAfterGroup

        BackColor = WADPropertyGridColors.cBGColorLabel
        pnlChildren.BackColor = WADPropertyGridColors.cBGColorCompositePanel
    End Sub

    Public Sub SetLabelFont()
    End Sub


#Region "Group Collapse Expand and Tooltip"
    ''' <summary>
    ''' Clicking also shows this parameter's explanation first. The Tag toggles between "-"
    ''' (expanded) and "+" (collapsed), the choice is saved under ExpansionKey, and UCSizeChanged
    ''' lets the parent relayout. Any exception is logged and swallowed, so a failed toggle never
    ''' reaches the UI thread.
    ''' </summary>
    Private Sub btnExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpand.Click
        Try
            RaiseEvent DisplayParameterExplanation(Me, New IParameterExplanationEventArgs(mPSParameter))
            If CType(btnExpand.Tag, String) = "-" Then
                MyBase.Height = 16
                btnExpand.Image = PropColors.cImgExpand
                btnExpand.Tag = "+"
                BExRegistryServices.RegistrySetBool("WAD\Expansion", mPSParameter.ExpansionKey, False)
                RaiseEvent UCSizeChanged()
            Else
                MyBase.Height = mExpandedHeight
                btnExpand.Image = PropColors.cImgExpanded
                btnExpand.Tag = "-"
                BExRegistryServices.RegistrySetBool("WAD\Expansion", mPSParameter.ExpansionKey, True)
                RaiseEvent UCSizeChanged()

            End If
            MakeExpansionDescription()
        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
        End Try
    End Sub
#End Region

#Region "Line buttons MV UP/DOWN DELETE - ROWS"
    ''' <summary>
    ''' The three button handlers act on the first selected line in control order and do nothing if
    ''' no line is selected. They only ask the line to raise its event; the move or delete is done
    ''' by whatever handler is subscribed to it.
    ''' </summary>
    Private Sub btnMVUP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lkz As CtlCollectionLine = GetSelectedRow()
        If lkz Is Nothing Then Exit Sub
        lkz.RaiseMoveUp()
    End Sub

    Private Sub btnMVDOWN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lkz As CtlCollectionLine = GetSelectedRow()
        If lkz Is Nothing Then Exit Sub
        lkz.RaiseMoveDown()
    End Sub

    Private Sub btnDEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lkz As CtlCollectionLine = GetSelectedRow()
        If lkz Is Nothing Then Exit Sub
        lkz.RaiseRowDeleted()
    End Sub

    ''' <summary>
    ''' Row numbering runs opposite to child index (RenumberControls gives index 0 the highest
    ''' number), so moving a row up raises its child index. The last index is already the top row
    ''' and is left alone. The XML node is taken from the line's Tag, whose UC.Tag holds the node.
    ''' </summary>
    Private Sub Handle_MoveUp(ByVal Sender As Object, ByVal eArgs As EventArgs)
        Dim lLine As CtlCollectionLine = CType(Sender, CtlCollectionLine)
        Dim lIdx As Integer = pnlPanelContent.Controls.IndexOf(lLine)
        If lIdx >= pnlPanelContent.Controls.Count - 1 Then
            Exit Sub
        End If
        pnlPanelContent.Controls.SetChildIndex(lLine, lIdx + 1)
        MoveNodeUp(CType(CType(lLine.Tag, IWADParameterUC).UC.Tag, XmlNode))
    End Sub

    Private Sub Handle_MoveDown(ByVal Sender As Object, ByVal eArgs As EventArgs)
        Dim lLine As CtlCollectionLine = CType(Sender, CtlCollectionLine)
        Dim lIdx As Integer = pnlPanelContent.Controls.IndexOf(lLine)
        ' Indices 0 and 1 are refused, so a row moves down only from index 2 or above and never
        ' lands below index 1.
        If lIdx <= 1 Then
            Exit Sub
        End If
        pnlPanelContent.Controls.SetChildIndex(lLine, lIdx - 1)
        MoveNodeDown(CType(CType(lLine.Tag, IWADParameterUC).UC.Tag, XmlNode))
    End Sub

    Private Sub Handle_RowDeleted(ByVal Sender As Object, ByVal eArgs As EventArgs)
        ' The handlers are unhooked before removal so the discarded line can no longer call back
        ' into this control.
        RemoveHandler CType(Sender, CtlCollectionLine).RowDeleted, AddressOf Handle_RowDeleted
        RemoveHandler CType(Sender, CtlCollectionLine).MoveDown, AddressOf Handle_MoveDown
        RemoveHandler CType(Sender, CtlCollectionLine).MoveUp, AddressOf Handle_MoveUp
        RemoveHandler CType(Sender, CtlCollectionLine).RowDeleted, AddressOf Handle_RowDeleted
        Dim lNode As XmlNode = CType(CType(CType(Sender, CtlCollectionLine).Tag, IWADParameterUC).UC.Tag, XmlNode)
        Dim lNodeParent As XmlNode = lNode.ParentNode
        lNodeParent.RemoveChild(lNode)
        pnlPanelContent.Controls.Remove(CType(Sender, Control))
        ' Renumbering runs before the height is set, because RenumberControls recomputes mYP from
        ' the remaining rows.
        RecalcHeight(True)              'Renumbering and adjusting the height of the whole UC
    End Sub

    Private Sub Handle_SelectionChanged(ByVal Sender As Object, ByVal eArgs As EventArgs)
        Dim lCkM As CtlCollectionLine = CType(Sender, CtlCollectionLine)
        ' With Ctrl held, several lines can stay selected. Otherwise every other line is
        ' deselected, so the selection works like a radio group.
        If ((Control.ModifierKeys And Keys.Control) <> Nothing) Then
            'do nothing
        Else
            AssureRadioSelection(lCkM)
        End If
    End Sub

    Private Sub Handle_PriorUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs)
        Log.Debug.Fail("TODO SAMPLELINEMOVE2", "")
    End Sub


    Private Sub AssureRadioSelection(ByVal iObj As CtlCollectionLine)
        Dim lBtn As Control
        Dim lSelected As Boolean
        For Each lBtn In pnlPanelContent.Controls
            lSelected = False
            If IsSelectionButton(lBtn, lSelected) Then
                If lSelected And (lBtn IsNot iObj) Then
                    CType(lBtn, CtlCollectionLine).Selected = False
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The node is re-inserted before its previous sibling: for children A, B, C, moving B gives B,
    ''' A, C. With no previous sibling, InsertBefore with a Nothing reference appends the node, so
    ''' the first child moves to the end after the failure is logged.
    ''' </summary>
    Private Sub MoveNodeUp(ByVal iNode As XmlNode)
        Dim lParent As XmlNode = iNode.ParentNode
        Dim lsib As XmlNode = iNode.PreviousSibling
        If lsib Is Nothing Then
            Log.Debug.Fail("Attempt to move past beginning of colleciton " + iNode.OuterXml + vbNewLine + " Coll=" + lParent.OuterXml, "")
            Log.Push("$ Attempt to move past beginning of colleciton " + iNode.OuterXml + vbNewLine + " Coll=" + lParent.OuterXml)
        End If
        lParent.RemoveChild(iNode)
        lParent.InsertBefore(iNode, lsib)
    End Sub

    ''' <summary>
    ''' The node is re-inserted after its next sibling: for A, B, C, moving B gives A, C, B. With no
    ''' next sibling, InsertAfter with a Nothing reference puts the node first.
    ''' </summary>
    Private Sub MoveNodeDown(ByVal iNode As XmlNode)
        Dim lParent As XmlNode = iNode.ParentNode
        Dim lsib As XmlNode = iNode.NextSibling
        If lsib Is Nothing Then
            Log.Debug.Fail("Attempt to move past end of colleciton " + iNode.OuterXml + vbNewLine + " Coll=" + lParent.OuterXml, "")
            Log.Push("$ Attempt to move past beginning of colleciton " + iNode.OuterXml + vbNewLine + " Coll=" + lParent.OuterXml)
        End If
        lParent.RemoveChild(iNode)
        lParent.InsertAfter(iNode, lsib)
    End Sub

    Private Function GetSelectedRow() As CtlCollectionLine
        Dim lkz As Control
        Dim lSelected As Boolean
        For Each lkz In pnlPanelContent.Controls
            lSelected = False
            If IsSelectionButton(lkz, lSelected) Then
                If lSelected Then
                    Return CType(lkz, CtlCollectionLine)
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns True only for collection lines and sets eSel only in that case, so callers reset
    ''' their flag to False on each loop pass.
    ''' </summary>
    Private Function IsSelectionButton(ByVal ic As Control, ByRef eSel As Boolean) As Boolean
        If TypeOf ic Is CtlCollectionLine Then
            eSel = DirectCast(ic, CtlCollectionLine).Selected
            Return True
        End If
        Return False
    End Function
#End Region


    ''' <summary>
    ''' iIndex is zero-based and counts only parameter controls, skipping other children. If it is
    ''' not found, the outputs stay unchanged and the log shows how many rows exist: asking for
    ''' index 5 among 3 rows leaves lIdx at 2 and reports 3.
    ''' </summary>
    Private Sub GetNthRow(ByVal iIndex As Integer, ByRef eLine As Control, ByRef eNode As XmlNode)
        Dim lIdx As Integer = iIndex
        Dim lkz As Control
        For Each lkz In pnlPanelContent.Controls
            If TypeOf lkz Is IWADParameterUC Then
                Dim luc As IWADParameterUC = CType(lkz, IWADParameterUC)
                If lIdx = 0 Then
                    eLine = luc.UC
                    eNode = CType(luc.UC.Tag, XmlNode)
                    Exit Sub
                End If
                lIdx -= 1
            End If
        Next
        Log.Debug.Fail("Node Not found " & iIndex.ToString & " /found only:  " & (iIndex - lIdx).ToString, "")

    End Sub
    Private Sub RecalcHeight(ByVal iRefreshing As Boolean)
        RenumberControls(iRefreshing)
        SetHeightFrommYP()
    End Sub
    ''' <summary>
    ''' mYP becomes the sum of all row heights. A line's number is the panel's control count minus
    ''' its position among rows: with 4 rows, index 0 gets 4 and index 3 gets 1.
    ''' </summary>
    Private Sub RenumberControls(ByVal iRefreshing As Boolean)
        Dim lkz As Control
        Dim lLineno As Integer = 0  'Number of Elements

        mYP = 0
        For Each lkz In pnlPanelContent.Controls
            If TypeOf lkz Is IWADParameterUC Then
                Dim luc As IWADParameterUC = CType(lkz, IWADParameterUC)
                If TypeOf luc Is CtlCollectionLine Then
                    CType(luc, CtlCollectionLine).SetNumber((pnlPanelContent.Controls.Count - lLineno).ToString, iRefreshing)
                End If
                mYP += luc.UC.Height
                lLineno += 1
            End If
        Next
    End Sub

    Private Sub btnNewRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub


#Region "Refresh"
    ''' <summary>
    ''' Refresh reaches only the direct children of the content panel that implement the parameter
    ''' interface; each one refreshes its own descendants.
    ''' </summary>
    Friend Sub RefreshControl() Implements IWADParameterUC.RefreshControl
        Dim lctl As Control
        For Each lctl In pnlPanelContent.Controls
            If TypeOf lctl Is IWADParameterUC Then
                DirectCast(lctl, IWADParameterUC).RefreshControl()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Child controls are detached before this control drops its parameter reference; any exception
    ''' is logged, and later children are skipped.
    ''' </summary>
    Friend Sub DetachNode() Implements IWADParameterUC.DetachNode
        Try
            Dim lctl As Control
            For Each lctl In pnlChildren.Controls
                If TypeOf lctl Is IWADParameterUC Then
                    DirectCast(lctl, IWADParameterUC).DetachNode()
                End If
            Next

            mPSParameter = Nothing
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try

    End Sub
#End Region


    Private Sub btnExpand_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExpand.GotFocus
        RaiseEvent DisplayParameterExplanation(Me, New IParameterExplanationEventArgs(mPSParameter))
    End Sub

    Private Sub pnlChildren_DisplayParameterExplanation(ByVal eSender As Object, ByVal iExplanation As IParameterExplanationEventArgs) Handles pnlChildren.DisplayParameterExplanation
        RaiseEvent DisplayParameterExplanation(eSender, iExplanation)
    End Sub

    ''' <summary>
    ''' A height change in the nested set is measured again from the content panel's rows and then
    ''' passed up, so every enclosing group resizes in turn.
    ''' </summary>
    Private Sub pnlChildren_UCSizeChanged() Handles pnlChildren.UCSizeChanged
        RecalcHeight(False)
        RaiseEvent UCSizeChanged()
    End Sub

    Public Sub setNodeAgain(ByVal iNewWadParameterInstance As WADcParameterInstance) Implements IWADParameterUC.setNodeAgain
        Log.Debug.Fail("NIY: setNodeAgain" & Me.GetType().Name, "")
    End Sub

    Private Sub txtLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLabel.Click
        RaiseEvent DisplayParameterExplanation(Me, New IParameterExplanationEventArgs(mPSParameter))
    End Sub

    ''' <summary>
    ''' The content panel fills the width left beside the bracket panel, and the nested set
    ''' stretches to match.
    ''' </summary>
    Private Sub WADctlParameterCompositeVerticalBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        pnlPanelContent.Width = MyBase.Width - pnlWADODKL.Width
        CType(pnlChildren, Control).Width = pnlPanelContent.Width
    End Sub

    ''' <summary>
    ''' The accessible name combines the group label with the current state and the spacebar hint.
    ''' It is rebuilt after every toggle so screen readers announce the new state. Tag "x" is
    ''' treated as an impossible state and only asserts.
    ''' </summary>
    Private Sub MakeExpansionDescription()
        Dim lName As String = WADR3Text.WADText("936", "Collapse - Expand Button for Group &1.", txtLabel.Text)
        If CType(btnExpand.Tag, String) = "-" Then
            btnExpand.AccessibleName = lName & " " & cAccDescriptionExpanded & " " & cAccDescriptionToDo
        ElseIf CType(btnExpand.Tag, String) = "x" Then
            Log.Debug.Assert(False, "Should not happen", "")
        Else
            btnExpand.AccessibleName = lName & " " & cAccDescriptionCollapsed & " " & cAccDescriptionToDo
        End If
    End Sub

    Private Sub btnExpand_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnExpand.KeyDown
        GlobalConst.KeyShortCuts.cSpace.isKey(e)
    End Sub
End Class
