' Shows one collection parameter as a collapsible group of editable rows and keeps those rows in
' step with the parameter's ChildParams list. SetNode builds a CtlCollectionLine for each child
' into pnlPanelContent. Child 0 serves as the trailing sample ("*") row, and in composite
' collections it also serves as a label row at the top. The side buttons and row events change the
' model first, through insertRow, DeleteRow, moveRowUp and moveRowDown. alignCollectionMembers
' then adds or reorders lines to match, and RenumberControls recomputes numbers, tab order, mYP
' and mCount before SetHeightFrommYP sizes the group. Update and explanation events from the rows
' are re-raised with this control as sender, and the expanded or collapsed state is saved in the
' registry under the parameter's ExpansionKey.
Imports System.ComponentModel

Imports System.Windows.Forms
Imports com.sap.bi.et.wad.WADServices
Imports System.Drawing
Imports System.Collections
Imports com.sap.bi.et.wad.wadconst
Imports System.Xml
Imports com.sap.bi.et.wad.pageobjects
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl


''' <summary>
''' Lines in pnlPanelContent are docked Top, so the z-order decides the layout: index 0 is the
''' sample row at the bottom, and the highest index is the label row (if any) or the first row.
''' Every index calculation below relies on that order.
''' </summary>
Public Class ctlOrderedCollectionBox
    Inherits UserControl
    Implements IWADParameterUC
#Region "Declarations"
    ''' <summary>
    ''' The collection being edited. It is set once by SetNode and cleared by DetachNode, and
    ''' clearing it also unhooks the WithEvents handler.
    ''' </summary>
    Private WithEvents mPSParameter As WADcParameterInstance = Nothing
    Friend Event UCSizeChanged() Implements IWADParameterUC.UCSizeChanged

    Friend Event PostUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs) Implements IWADParameterUC.PostUpdate

    Friend Event PriorUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs) Implements IWADParameterUC.PriorUpdate
    Friend Event DisplayParameterExplanation(ByVal e As Object, ByVal args As IParameterExplanationEventArgs) Implements IWADParameterUC.DisplayParameterExplanation
    ''' <summary>
    ''' The first-column width passed to each row's AddControl call, already reduced by
    ''' OrderingSpace; the default -1 becomes -33.
    ''' </summary>
    Public mFirstColWidthRec As Integer = -1
    Dim mXP As Integer = 0
    ''' <summary>
    ''' The running vertical position while lines are added. RenumberControls recomputes it as the
    ''' sum of all line heights.
    ''' </summary>
    Dim mYP As Integer = 0
    Dim mWidth As Integer = 500
    ''' <summary>
    ''' The height used when the group is expanded. It stays 64 until SetHeightFrommYP computes it.
    ''' </summary>
    Dim mExpandedHeight As Integer = 64

    ''' <summary>
    ''' Becomes 1 once a label row exists, so that row is left out of numbering, counts and the move
    ''' limits.
    ''' </summary>
    Private mLabelLineOffset As Integer = 0
#End Region

    ''' <summary>
    ''' Pixels added below the content of an expanded, non-huge group.
    ''' </summary>
    Public Const cExtraSpaceAfterGroup As Integer = 2

    'Here because to the ordering we need
    Const OrderingSpace As Integer = 32


    ''' <summary>
    ''' The number of real rows, with the label and sample rows excluded; it is shown in brackets
    ''' after the caption.
    ''' </summary>
    Dim mCount As Integer = 0
    ''' <summary>
    ''' Get always returns the Integer default 0, and Set discards the value.
    ''' </summary>
    Property Level() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' Accessibility fragments, each a localized text with an English fallback, that
    ''' MakeExpansionDescription joins to the button caption.
    ''' </summary>
    Private cAccDescriptionCollapsed As String = WADR3Text.WADText("933", "State: Collapsed.")
    Private cAccDescriptionExpanded As String = WADR3Text.WADText("934", "State: Expanded.")
    Private cAccDescriptionToDo As String = WADR3Text.WADText("935", "Press spacebar to change state.")


    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Positions and sizes the control, builds every row through SetNode, and then applies the
    ''' remembered collapsed state.
    ''' </summary>
    Public Sub New(ByVal iParam As WADcParameterInstance, ByVal iX As Integer, ByVal iY As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer, Optional ByVal iFirstColWidth As Integer = -1)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Top = iY : Left = iX
        Me.Width = iWidth
        mWidth = iWidth
        ' Leaves a 16-pixel strip beside the content panel.
        pnlPanelContent.Width = iWidth - 16
        Me.mFirstColWidthRec = iFirstColWidth - OrderingSpace
        ' SetNode must run before the expansion check below, because btnExpand_Click reads
        ' mPSParameter.ExpansionKey.
        Me.SetNode(iParam)
        Me.btnDeleteRow.Image = PropColors.cImgDeleteRow
        Me.btnExpand.Image = PropColors.cImgExpanded
        Me.btnMoveRowDown.Image = PropColors.cImgMoveDown
        Me.btnMoveRowUp.Image = PropColors.cImgMoveUp
        Me.btnNewRow.Image = PropColors.cImgInsertRow
        txtLabel.BackColor = WADPropertyGridColors.cBGColorLabel
        ' When no value is stored for this key, the group defaults to expanded.
        Dim lExpanded As Boolean = BExRegistryServices.RegistryGetBool("WAD\Expansion", iParam.ExpansionKey, True)
        If Not lExpanded Then
            ' Reuses the click handler, which collapses the group only while the button's Tag is
            ' "-".
            btnExpand_Click(Nothing, Nothing)
        End If


    End Sub

#Region "interface"

    Friend ReadOnly Property UC() As Control Implements IWADParameterUC.UC
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Outside code cannot resize the height: any value other than 16 throws, and 16 changes
    ''' nothing. Real resizing goes through MyBase.Height.
    ''' </summary>
    Public Shadows Property Height() As Integer Implements IWADParameterUC.Height
        Get
            Return MyBase.Height
        End Get
        Set(ByVal Value As Integer)
            If Value <> 16 Then
                Throw New ParameterSetResizeException("Height must be fixed" + Value.ToString())
            End If
        End Set
    End Property

    Public Shadows Property Width() As Integer Implements IWADParameterUC.Width
        Get
            Return MyBase.Width
        End Get
        Set(ByVal Value As Integer)
            MyBase.Width = Value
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

    ''' <summary>
    ''' Requested sizes are ignored; the height follows SetHeightFrommYP and the expand state
    ''' instead.
    ''' </summary>
    Public Sub ForceReSize(ByVal iWidth As Integer, ByVal iheight As Integer) Implements IWADParameterUC.ForceReSize

    End Sub

#End Region

#Region "propertyrelated"

    ''' <summary>
    ''' Re-raises a row's event with this control as sender, so listeners only ever see the
    ''' collection control.
    ''' </summary>
    Friend Sub EchoDisplayParameterExplanation(ByVal e As Object, ByVal args As IParameterExplanationEventArgs)
        RaiseEvent DisplayParameterExplanation(Me, args)
    End Sub

    Private Sub EchoPriorUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs)
        RaiseEvent PriorUpdate(Me, args)
    End Sub
    Private Sub EchoPostUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs)
        RaiseEvent PostUpdate(Me, args)
    End Sub
    ''' <summary>
    ''' Builds fresh event arguments from the sending control and the parameter instance passed as
    ''' its tag.
    ''' </summary>
    Private Sub EchoPriorUpdate2(ByVal e As Object, ByVal eTag As Object)
        RaiseEvent PriorUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
    End Sub
    Private Sub EchoPostUpdate2(ByVal e As Object, ByVal eTag As Object)
        RaiseEvent PostUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
    End Sub

    ''' <summary>
    ''' Creates a line of the given kind and puts it at z-index 0, which places it at the bottom of
    ''' the docked stack. Its height starts as mYP - iyprev, which is 0 at this point.
    ''' </summary>
    Private Function AddSelectButtonPanel(ByVal ixprev As Integer, ByVal iyprev As Integer, ByVal iText As String, ByVal iLineType As CtlCollectionLine.EnumLineType) As CtlCollectionLine
        Dim newCL As New CtlCollectionLine(iText, iLineType)
        newCL.Top = iyprev
        newCL.Left = 0
        CType(newCL, Control).Width = 16
        CType(newCL, Control).Height = mYP - iyprev
        newCL.Dock = DockStyle.Top
        pnlPanelContent.Controls.Add(newCL)
        ' Index 0 is what later code treats as the newest line, for example the new row that
        ' alignCollectionMembers takes from Controls(0).
        pnlPanelContent.Controls.SetChildIndex(newCL, 0)
        Return newCL
    End Function
    ''' <summary>
    ''' Adds one row for nd at the current mYP and wires it to this control. It returns 1 for a real
    ''' row and 0 for the sample row or on failure, so callers can add the result to their row
    ''' counters.
    ''' </summary>
    Private Function AddLine(ByVal nd As WADcParameterInstance, ByVal iText As String, ByVal iSample As Boolean) As Integer

        Dim newCL As CtlCollectionLine
        Dim tCtrl As IWADParameterUC
        Dim twh As Integer
        Dim iYPPrev As Integer = mYP
        Dim iXPRev As Integer = mXP
        ' A missing instance adds nothing and counts as 0.
        If nd Is Nothing Then Return 0
        twh = mWidth - OrderingSpace
        If iSample Then
            newCL = AddSelectButtonPanel(iXPRev, iYPPrev, iText, CtlCollectionLine.EnumLineType.Sample)
        Else
            If mPSParameter.MDParam.isOrdered Then
                newCL = AddSelectButtonPanel(iXPRev, iYPPrev, iText, CtlCollectionLine.EnumLineType.Numbered)
            Else
                newCL = AddSelectButtonPanel(iXPRev, iYPPrev, iText, CtlCollectionLine.EnumLineType.UnNumbered)
            End If
        End If
        ' AddControl receives the line as parent together with mXP, mYP, the reduced width and the
        ' first-column width. The line's height below is whatever mYP grew to during this call.
        tCtrl = WADctlPropertiesTable.AddControl(newCL, mXP, mYP, twh, mFirstColWidthRec, nd, 1, False, False, False)
        If tCtrl Is Nothing Then
            'Als Nix auftaucht)
            Log.Debug.Fail("WHY", "")
            Return 0
        End If
        ' One pixel of gap between rows, which is included in this line's height.
        mYP += 1
        tCtrl.UC.Tag = nd
        newCL.Tag = tCtrl
        CType(newCL, Control).Width = mWidth - 16
        ' Example: mYP goes from 40 to 58 inside AddControl and then to 59 here, so the line gets
        ' a height of 19.
        CType(newCL, Control).Height = mYP - iYPPrev
        newCL.RegisterEventsForChildren()

        AddHandler newCL.RowDeleted, AddressOf Handle_RowDeleted
        AddHandler newCL.SelectionChanged, AddressOf Handle_SelectionChanged
        AddHandler newCL.MoveDown, AddressOf Handle_MoveDown
        AddHandler newCL.MoveUp, AddressOf Handle_MoveUp
        ' EchoPriorUpdate is added before Handle_PriorUpdate, so outside listeners hear about the
        ' update before a sample row is turned into a real row.
        AddHandler newCL.PriorUpdate, AddressOf EchoPriorUpdate
        AddHandler newCL.PostUpdate, AddressOf EchoPostUpdate
        AddHandler newCL.PriorUpdate, AddressOf Handle_PriorUpdate
        AddHandler newCL.DisplayParameterExplanation, AddressOf EchoDisplayParameterExplanation
        AddHandler newCL.UCSizeChanged, AddressOf Handle_UCSizeChanged

        ' The sample row is marked by the text "*" and is not counted.
        If iText = "*" Then
            Return 0
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Builds the label row from the sample instance and sets mLabelLineOffset. The row is created
    ''' through AddControl with its last argument True and is counted like AddLine counts a row.
    ''' </summary>
    Private Function AddLabelLine(ByVal nd As WADcParameterInstance, ByVal iText As String, ByVal iSample As Boolean) As Integer

        Dim newCL As CtlCollectionLine
        Dim tCtrl As IWADParameterUC
        Dim twh As Integer

        If nd Is Nothing Then Return 0
        Dim iYPPrev As Integer = mYP
        Dim iXPRev As Integer = mXP
        twh = mWidth - OrderingSpace

        newCL = AddSelectButtonPanel(iXPRev, iYPPrev, iText, CtlCollectionLine.EnumLineType.Label)
        tCtrl = WADctlPropertiesTable.AddControl(newCL, mXP, mYP, twh, mFirstColWidthRec, nd, 1, False, False, True)
        If tCtrl Is Nothing Then
            'Als Nix auftaucht)
            Return 0
        End If
        ' From here on, numbering and move limits skip this top row.
        mLabelLineOffset = 1
        tCtrl.UC.Tag = nd
        newCL.Tag = tCtrl
        CType(newCL, Control).Width = mWidth - 16
        ' The label row gets its extra pixel through the height only; mYP is not advanced.
        CType(newCL, Control).Height = mYP - iYPPrev + 1
        newCL.RegisterEventsForChildren()

        AddHandler newCL.RowDeleted, AddressOf Handle_RowDeleted
        AddHandler newCL.SelectionChanged, AddressOf Handle_SelectionChanged
        AddHandler newCL.MoveDown, AddressOf Handle_MoveDown
        AddHandler newCL.MoveUp, AddressOf Handle_MoveUp
        AddHandler newCL.PriorUpdate, AddressOf EchoPriorUpdate
        AddHandler newCL.PostUpdate, AddressOf EchoPostUpdate

        AddHandler newCL.PriorUpdate, AddressOf Handle_PriorUpdate
        AddHandler newCL.UCSizeChanged, AddressOf Handle_UCSizeChanged

        If iText = "*" Then
            Return 0
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Builds the whole control from the collection instance. A null instance leaves the control
    ''' empty.
    ''' </summary>
    Private Sub SetNode(ByVal iNode As WADcParameterInstance)
        If iNode Is Nothing Then Return

        mPSParameter = iNode

        ' Huge collections get no rows at all, only a filling message label, and all edit buttons
        ' are disabled.
        If mPSParameter.IsHugeCollection Then
            btnDeleteRow.Enabled = False
            btnMoveRowDown.Enabled = False
            btnMoveRowUp.Enabled = False
            btnNewRow.Enabled = False
            Dim lLabel As New System.Windows.Forms.Label
            lLabel.Text = WADR3Text.WADText("545", "The collection is too large to be maintained with this control") + ". " _
                          + WADR3Text.WADText("546", "Please use a textual edit method and check your index attributes! (XHTML)")
            pnlPanelContent.Controls.Add(lLabel)
            lLabel.Dock = DockStyle.Fill
            lLabel.BackColor = PropColors.cColorCollPanelHugeBackColor
            PSParameterSet.ctlTooltip.SetToolTip(lLabel, lLabel.Text)
        Else
            pnlPanelContent.BackColor = WADPropertyGridColors.cBGColorCollectionPanel
            ' The move buttons are hidden and pnlLeftClipper moves up to cover their space.
            ' AdjustButtonVisibility later treats the clipper's Top as the record of this hidden
            ' state.
            If (Not mPSParameter.MDParam.isOrdered) OrElse mPSParameter.IsReadOnly Then
                btnMoveRowUp.Visible = False
                btnMoveRowDown.Visible = False
                pnlLeftClipper.Top = btnMoveRowUp.Top
                pnlLeftClipper.Height += 31
            Else
                ' ChildParamsCount includes the sample at index 0, so a count of 2 means one real
                ' row.
                If mPSParameter.ChildParamsCount < 2 OrElse mPSParameter.IsReadOnly Then
                    btnMoveRowUp.Visible = False
                    btnMoveRowDown.Visible = False
                    pnlLeftClipper.Top = btnMoveRowUp.Top
                    pnlLeftClipper.Height += 31
                End If
            End If


            If iNode.LabelText = Nothing Then
                txtLabel.Text = iNode.ParamName
            Else
                txtLabel.Text = iNode.LabelText
            End If

            If iNode.LabelDescription Is Nothing Then
                PSParameterSet.ctlTooltip.SetToolTip(txtLabel, iNode.ParamName + " [" + iNode.ParamName + "]")

            Else
                PSParameterSet.ctlTooltip.SetToolTip(txtLabel, iNode.LabelDescription + " [" + iNode.ParamName + "]")
            End If


            ' Rows start 16 pixels in and at the top of the panel.
            mXP = 16
            mYP = 0
            If mPSParameter.MDParam.isCompositeCollection Then
                Dim sampleLine As WADcParameterInstance = CType(iNode.ChildParams(0), WADcParameterInstance)
                If sampleLine Is Nothing Then
                    Log.Debug.Fail("No Sampleline / empty collection " & mPSParameter.DEBUGSTRING, "")
                    Exit Sub
                End If
                ' The label row's return value is added and then discarded by resetting mCount, so
                ' numbering of real rows starts at 1.
                mCount += AddLabelLine(sampleLine, (mCount + 1).ToString, False)
                mCount = 0
            End If
            Dim tCollection As ArrayList = iNode.ChildParams
            Dim lSample As WADcParameterInstance = Nothing
            If tCollection Is Nothing Then Exit Sub
            ' Index 0 is the sample instance; the loop below skips it and gives each real row an
            ' index that starts at 1.
            lSample = CType(tCollection(0), WADcParameterInstance)
            Dim ix As Integer = 0
            For Each tParam As WADcParameterInstance In tCollection
                If ix <> 0 Then
                    tParam.setIndex(mCount + 1)
                    mCount += Me.AddLine(tParam, (mCount + 1).ToString, False)
                End If
                ix += 1
            Next
            ' The sample row is added last, so it sits at z-index 0, at the bottom.
            Me.AddLine(lSample, "*", True)
        End If
        If mPSParameter.IsReadOnly Then
            btnDeleteRow.Enabled = False
            btnMoveRowDown.Enabled = False
            btnMoveRowUp.Enabled = False
            btnNewRow.Enabled = False
        End If
        SetHeightFrommYP()
        ' Example: a collection named Items with three real rows is captioned "Items (3)".
        txtLabel.Text = If(iNode.LabelText = Nothing, iNode.ParamName, iNode.LabelText) & " (" & mCount & ")"
        SetLabelFont()

        MakeExpansionDescription()

    End Sub


    ''' <summary>
    ''' Computes mExpandedHeight from mYP and the collection kind, and resizes the control only
    ''' while it is expanded.
    ''' </summary>
    Private Sub SetHeightFrommYP()

        If mPSParameter.IsHugeCollection Then
            mExpandedHeight = 80
        Else
            ' Ordered groups with two or more rows get at least 80 pixels, other groups at least
            ' 48, each with 16 pixels of header. Example: mYP = 100 gives 116 + 2 = 118; an
            ' unordered group with mYP = 20 gives 48 + 2 = 50.
            If (mPSParameter.MDParam.isOrdered) And (mCount >= 2) Then
                If (mYP + 16 > 80) Then
                    mExpandedHeight = mYP + 16
                Else
                    mExpandedHeight = 80  'mehrzeilige, geordnete Kollektionen sollen standardmäßig hoeher sein ! 
                End If
            Else
                If (mYP + 16 > 48) Then
                    mExpandedHeight = mYP + 16
                Else
                    mExpandedHeight = 48
                End If
            End If
            mExpandedHeight += cExtraSpaceAfterGroup

        End If
        ' A collapsed control keeps its 16-pixel height until it is expanded again.
        If CStr(btnExpand.Tag) = "-" Then MyBase.Height = mExpandedHeight
        ' The content panel keeps the full expanded height even while the control is collapsed.
        pnlPanelContent.Height = mExpandedHeight
        ' The clipper fills the expanded height minus the 16-pixel header and the 2-pixel gap.
        pnlLeftClipper.Height = mExpandedHeight - 16 - cExtraSpaceAfterGroup
    End Sub

    Private Sub SetLabelFont()
    End Sub

    ''' <summary>
    ''' Tag "-" means expanded and "+" means collapsed. Each click toggles the state, stores it in
    ''' the registry and tells the parent to lay out again.
    ''' </summary>
    Private Sub btnExpand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExpand.Click
        If CStr(btnExpand.Tag) = "-" Then
            MyBase.Height = 16
            btnExpand.Tag = "+"
            btnExpand.Image = PropColors.cImgExpand
            common.BExRegistryServices.RegistrySetBool("WAD\Expansion", mPSParameter.ExpansionKey, False)
            RaiseEvent UCSizeChanged()
        Else
            ' Heights are recomputed before expanding, because rows may have changed while the
            ' group was collapsed.
            RecalcHeightRenumbering()

            MyBase.Height = mExpandedHeight
            btnExpand.Image = PropColors.cImgExpanded
            btnExpand.Tag = "-"
            common.BExRegistryServices.RegistrySetBool("WAD\Expansion", mPSParameter.ExpansionKey, True)
            RaiseEvent UCSizeChanged()
        End If
        MakeExpansionDescription()

    End Sub
#End Region
#Region "RowHandling"

    ''' <summary>
    ''' The selected row raises its own MoveUp event, which ends in Handle_MoveUp; nothing happens
    ''' if no row is selected.
    ''' </summary>
    Private Sub btnMoveRowUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveRowUp.Click
        Dim tRow As CtlCollectionLine = GetSelectedRow()
        If tRow Is Nothing Then Exit Sub
        tRow.RaiseMoveUp()

    End Sub

    Private Sub btnMoveRowDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveRowDown.Click
        Dim tRow As CtlCollectionLine = GetSelectedRow()
        If tRow Is Nothing Then Exit Sub
        tRow.RaiseMoveDown()

    End Sub

    Private Sub btnDeleteRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteRow.Click

        Dim tRow As CtlCollectionLine = GetSelectedRow()
        If tRow Is Nothing Then Exit Sub
        tRow.RaiseRowDeleted()
        ' The deleted line is already removed when the event returns, so numbers and height are
        ' recomputed afterwards.
        RecalcHeightRenumbering()
    End Sub
    ''' <summary>
    ''' Moving up raises the line's z-index by one, because higher indexes are drawn higher and
    ''' carry lower numbers. The model moves first, and then the numbers are refreshed.
    ''' </summary>
    Private Sub Handle_MoveUp(ByVal Sender As Object, ByVal eArgs As EventArgs)
        'move down means HIGHER number - move UP means decreasing number
        Dim cl As CtlCollectionLine = Sender
        Dim ix As Integer = pnlPanelContent.Controls.IndexOf(cl)
        ' The top row cannot move. Example: with 4 controls and a label row, row 1 sits at index
        ' 2, and 2 + 1 >= 4 - 1 stops the move.
        If ix + 1 >= pnlPanelContent.Controls.Count - mLabelLineOffset Then Exit Sub
        pnlPanelContent.Controls.SetChildIndex(cl, ix + 1)
        MoveNodeUp(CType(CType(cl.Tag, IWADParameterUC).UC.Tag, WADcParameterInstance))
        RenumberControls(True)
    End Sub
    Private Sub Handle_MoveDown(ByVal Sender As Object, ByVal eArgs As EventArgs)
        Log.Debug.Assert(Not mPSParameter.IsReadOnly, "Attempt to modify Readonly Collection " & mPSParameter.ParamName, "")

        'move down means HIGHER number - move UP means decreasing number
        Dim cl As CtlCollectionLine = Sender
        ' Index 0 is the sample row, so a line at index 1 is already the lowest real row.
        Dim ix As Integer = pnlPanelContent.Controls.IndexOf(cl)
        'Only down to one since 0 == delete!
        If ix <= 1 Then Exit Sub
        'one = 2nd row = row 1
        pnlPanelContent.Controls.SetChildIndex(cl, ix - 1)
        MoveNodeDown(CType(CType(cl.Tag, IWADParameterUC).UC.Tag, WADcParameterInstance))
        ' Unlike moving up, this realigns the lines against the reordered model, and that
        ' realignment also renumbers the rows.
        alignCollectionMembers()
    End Sub

    ''' <summary>
    ''' Removes the row from the model. Unless stable indexes are configured, it also removes and
    ''' disposes the line and rebuilds the layout.
    ''' </summary>
    Private Sub Handle_RowDeleted(ByVal Sender As Object, ByVal eArgs As EventArgs)
        Log.Debug.Assert(Not mPSParameter.IsReadOnly, "Attempt to modify Readonly Collection " & mPSParameter.ParamName, "")
        RemoveHandler CType(Sender, CtlCollectionLine).RowDeleted, AddressOf Handle_RowDeleted
        RemoveHandler CType(Sender, CtlCollectionLine).MoveDown, AddressOf Handle_MoveDown
        RemoveHandler CType(Sender, CtlCollectionLine).MoveUp, AddressOf Handle_MoveUp
        RemoveHandler CType(Sender, CtlCollectionLine).RowDeleted, AddressOf Handle_RowDeleted


        ' A line's Tag holds its parameter control, and that control's Tag holds the parameter
        ' instance.
        Dim nd As WADcParameterInstance = CType(CType(CType(Sender, CtlCollectionLine).Tag, IWADParameterUC).UC.Tag, WADcParameterInstance)
        mPSParameter.DeleteRow(nd)

        ' With CollectionsStableIndex set, the line stays on screen after the model row is
        ' deleted.
        If WADConst.PubSettings.AppSettings.CollectionsStableIndex Then
        Else
            pnlPanelContent.Controls.Remove(Sender)
            CType(Sender, Control).Dispose()

            alignCollectionMembers()
            RecalcHeightRenumbering()
            RaiseEvent UCSizeChanged()
        End If

    End Sub

    ''' <summary>
    ''' A row changed size, so mYP, numbers and height are recomputed before the change is passed
    ''' on.
    ''' </summary>
    Private Sub Handle_UCSizeChanged()

        RecalcHeightRenumbering()

        RaiseEvent UCSizeChanged()
    End Sub

    ''' <summary>
    ''' Keeps at most one row selected.
    ''' </summary>
    Private Sub Handle_SelectionChanged(ByVal Sender As Object, ByVal eArgs As EventArgs)
        Dim cl As CtlCollectionLine = Sender
        AssureRadioSelection(cl)

    End Sub
    ''' <summary>
    ''' Editing the sample row turns it into a real row. It gets a number, its instance becomes a
    ''' non-sample row, and a fresh sample row is added below it.
    ''' </summary>
    Private Sub Handle_PriorUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs)
        Log.Debug.Assert(Not mPSParameter.IsReadOnly, "Attempt to modify Readonly Collection " & mPSParameter.ParamName, "")
        If CType(e, CtlCollectionLine).fSampleLine = CtlCollectionLine.EnumLineType.Sample Then
            CType(e, CtlCollectionLine).fSampleLine = CInt(IIf(mPSParameter.MDParam.isOrdered, CtlCollectionLine.EnumLineType.Numbered, CtlCollectionLine.EnumLineType.UnNumbered))

            'This was marked as SAMPLE - we need to modify important information in
            'parameter instance
            CType(e, CtlCollectionLine).SetNumber((pnlPanelContent.Controls.Count + mLabelLineOffset).ToString, False)
            ' Reads the instance through the line's parameter control, the same chain used
            ' elsewhere.
            Dim ltmp As WADcParameterInstance = CType(CType(CType(e, CtlCollectionLine).Tag, Control).Tag, WADcParameterInstance)

            ltmp.MakeNonSampleRow()
            ' ChildParams(0) is read after MakeNonSampleRow and is used as the new sample
            ' instance.
            Dim lSample As WADcParameterInstance = CType(mPSParameter.ChildParams(0), WADcParameterInstance)

            ' The label row is bound to the sample instance, so it is rebound to the new one.
            If mLabelLineOffset = 1 Then
                Dim lControl As Control = pnlPanelContent.Controls.Item(pnlPanelContent.Controls.Count - 1)
                Dim lParameterControl As IWADParameterUC = CType(CType(lControl, CtlCollectionLine).Tag, IWADParameterUC)
                lParameterControl.setNodeAgain(lSample)
                CType(lParameterControl, Control).Tag = lSample
            End If

            Me.AddLine(lSample, "*", True)

            ' Passes False so renumbering does not refresh the row that is being edited.
            RecalcHeightRenumbering(False)

            RaiseEvent UCSizeChanged()
        End If

    End Sub

    ''' <summary>
    ''' Clears the Selected flag on every line except iObj.
    ''' </summary>
    Private Sub AssureRadioSelection(ByVal iObj As CtlCollectionLine)
        Dim eSel As Boolean
        For Each ctl As Control In pnlPanelContent.Controls
            eSel = False
            If IsSelectionButton(ctl, eSel) Then
                If eSel And (ctl Is iObj = False) Then
                    CType(ctl, CtlCollectionLine).Selected = False
                End If
            End If
        Next
    End Sub
    Private Sub MoveNodeUp(ByVal iNode As WADcParameterInstance)
        mPSParameter.moveRowUp(iNode)
    End Sub
    Private Sub MoveNodeDown(ByVal iNode As WADcParameterInstance)
        mPSParameter.moveRowDown(iNode)
    End Sub
#End Region
#Region "helper"
    ''' <summary>
    ''' Returns the first selected line in z-order, or Nothing when no line is selected.
    ''' </summary>
    Private Function GetSelectedRow() As CtlCollectionLine
        For Each ctl As Control In pnlPanelContent.Controls
            Dim eSel As Boolean = False
            If IsSelectionButton(ctl, eSel) Then
                If eSel Then Return CType(ctl, CtlCollectionLine)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' True for any collection line; eSel receives that line's Selected flag.
    ''' </summary>
    Private Function IsSelectionButton(ByVal ic As Control, ByRef eSel As Boolean) As Boolean
        If TypeOf ic Is CtlCollectionLine Then
            eSel = CType(ic, CtlCollectionLine).Selected

            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Finds the iIndex-th parameter control in z-order and returns it together with its Tag as an
    ''' XmlNode. It logs a failure if there are fewer controls than that.
    ''' </summary>
    Private Sub GetNthRow(ByVal iIndex As Integer, ByRef eLine As Control, ByRef eNode As System.Xml.XmlNode)
        Dim ix As Integer = iIndex
        For Each cntrl As Control In pnlPanelContent.Controls
            If TypeOf cntrl Is IWADParameterUC Then
                Dim icw As IWADParameterUC = CType(cntrl, IWADParameterUC)
                If ix = 0 Then
                    'Found it
                    eLine = icw.UC
                    ' The cast expects the control's Tag to hold an XmlNode.
                    eNode = CType(icw.UC.Tag, System.Xml.XmlNode)
                    Exit Sub
                Else
                    ix -= 1
                End If
            End If
        Next
        Log.Debug.Fail("Node Not found " & iIndex & " /found only:  " & (iIndex - ix), "")
    End Sub

    ''' <summary>
    ''' Renumbers the rows first, because SetHeightFrommYP needs the fresh mYP and mCount.
    ''' </summary>
    Private Sub RecalcHeightRenumbering(Optional ByVal irefreshing As Boolean = True)
        RenumberControls(irefreshing)
        SetHeightFrommYP()
    End Sub


    ''' <summary>
    ''' Walks the lines from z-index 0 upward and numbers them downward. It also rebuilds mYP,
    ''' mCount and the caption.
    ''' </summary>
    Private Sub RenumberControls(ByVal iRefreshing As Boolean)
        Dim ix As Integer = 0
        mYP = 0
        For Each cntrl As Control In pnlPanelContent.Controls
            If TypeOf cntrl Is IWADParameterUC Then
                Dim icw As IWADParameterUC = CType(cntrl, IWADParameterUC)
                If TypeOf icw Is CtlCollectionLine Then
                    ' Example: 4 controls with a label row gives the sample 3, the lower row 2,
                    ' the upper row 1 and the label 0. Tab indexes run 8, 7, 6, 5, so tabbing
                    ' moves top to bottom.
                    CType(icw, CtlCollectionLine).SetNumber((pnlPanelContent.Controls.Count - mLabelLineOffset - ix).ToString, iRefreshing)
                    CType(icw, Control).TabIndex = 5 + pnlPanelContent.Controls.Count - mLabelLineOffset - ix
                End If
                mYP += icw.UC.Height
                ix += 1

            End If
        Next
        ' Subtracts the label row and the sample row; with the example above this is 4 - 1 - 1 =
        ' 2.
        mCount = pnlPanelContent.Controls.Count - mLabelLineOffset - 1
        AdjustButtonVisibility()
        txtLabel.Text = If(mPSParameter.LabelText = Nothing, mPSParameter.ParamName, mPSParameter.LabelText) & " (" & mCount & ")"
        SetLabelFont()
    End Sub


    ''' <summary>
    ''' For ordered collections, shows the move buttons only when there are at least two rows. The
    ''' clipper's Top marks whether the buttons are currently hidden.
    ''' </summary>
    Private Sub AdjustButtonVisibility()
        If mPSParameter.MDParam.isOrdered Then
            ' Acts only when the state actually changes, so repeated calls do not move the clipper
            ' again.
            If (mCount >= 2) AndAlso (pnlLeftClipper.Top = btnMoveRowUp.Top) Then
                btnMoveRowDown.Visible = True
                btnMoveRowUp.Visible = True
                pnlLeftClipper.Top = 80
                ' The clipper's height is at least 3 pixels and otherwise fills the space below
                ' its new Top.
                pnlLeftClipper.Height = Math.Max(Me.Height - pnlLeftClipper.Top, 3)
            ElseIf (mCount < 2) AndAlso pnlLeftClipper.Top <> btnMoveRowUp.Top Then
                btnMoveRowDown.Visible = False
                btnMoveRowUp.Visible = False
                pnlLeftClipper.Top = btnMoveRowUp.Top
                pnlLeftClipper.Height = Math.Max(Me.Height - pnlLeftClipper.Top, 3)
            End If
            pnlLeftClipper.Height = Math.Max(Me.Height - pnlLeftClipper.Top, 3)

        End If
    End Sub

#End Region
#Region "alignCollectionLine"

    ''' <summary>
    ''' Reconciles the lines with ChildParams after the model changed. It inserts lines for
    ''' instances that have none, checks that every line's index matches its position, and appends
    ''' lines for instances at the end.
    ''' </summary>
    Private Sub alignCollectionMembers()

        Dim controlFound As Boolean

        ' Starts from the top line and walks downward, so MyZ tracks the next line to compare.
        Dim MyZ As Integer = pnlPanelContent.Controls.Count - 1

        Dim counterCol As Integer = 0

        Dim counterPS As Integer = 0

        ' The label row must hold child 0; it is checked and skipped.
        If mLabelLineOffset = 1 Then
            Dim cntrl As IWADParameterUC = CType(pnlPanelContent.Controls.Item(MyZ), IWADParameterUC)
            Dim nd As WADcParameterInstance = CType(CType(cntrl, CtlCollectionLine).Tag, IWADParameterUC).UC.Tag
            Dim foundIndex As Integer = mPSParameter.ChildParams.IndexOf(nd)
            Log.Trace.Assert(foundIndex = 0 AndAlso CType(cntrl, CtlCollectionLine).fSampleLine = CtlCollectionLine.EnumLineType.Label, "No information provided")
            MyZ -= 1
        End If

        ' The Do loop runs once per model index because controlFound is never set to True. MyZ
        ' moves down only when a line matches or is out of order.
        For counterPS = 1 To mPSParameter.ChildParams.Count - 1
            controlFound = False
            Do
                ' Index 0 is the sample row and is never compared; model entries that are still
                ' missing are appended by the While loop below.
                If MyZ < 1 Then Exit For
                Dim cntrl As IWADParameterUC = CType(pnlPanelContent.Controls.Item(MyZ), IWADParameterUC)
                Dim nd As WADcParameterInstance = CType(CType(cntrl, CtlCollectionLine).Tag, IWADParameterUC).UC.Tag
                Dim foundIndex As Integer = mPSParameter.ChildParams.IndexOf(nd)

                If foundIndex = counterPS Then
                    MyZ -= 1
                    controlFound = False
                ElseIf foundIndex > counterPS Then

                    ' The model has an instance at counterPS that has no line. Example: lines for
                    ' children 1 and 3 and a new child 2: the new line is created at index 0 and
                    ' moved to Count - 1 - 2 = 2, between them, while MyZ still points to child 3.
                    nd = CType(mPSParameter.ChildParams.Item(counterPS), WADcParameterInstance)
                    AddLine(nd, counterPS.ToString, False)
                    'we are a person before sample line!!!!
                    Dim ctl As Control = pnlPanelContent.Controls(0)
                    Dim newpos As Integer = pnlPanelContent.Controls.Count - mLabelLineOffset - counterPS
                    pnlPanelContent.Controls.SetChildIndex(ctl, newpos)
                Else
                    ' A line whose instance sits earlier in the model, or is no longer in it, is
                    ' logged and skipped.
                    Log.Debug.Fail("Mismatch", "")
                    Log.Push("Mismatch in order " & foundIndex.ToString() & "-" & counterPS.ToString)
                    controlFound = False
                    MyZ -= 1
                End If


            Loop While controlFound
        Next

        'Now - let us have look from top down for empty line!
        For Each cntrl As Control In pnlPanelContent.Controls
            If TypeOf cntrl Is IWADParameterUC Then
                Dim tIcw As IWADParameterUC = CType(cntrl, IWADParameterUC)
                If TypeOf tIcw Is CtlCollectionLine Then
                    Dim nd As WADcParameterInstance = CType(CType(tIcw, CtlCollectionLine).Tag, IWADParameterUC).UC.Tag
                    ' The position a line should hold, counted the same way RenumberControls
                    ' counts.
                    Dim myfindex As Integer = pnlPanelContent.Controls.Count - mLabelLineOffset - counterCol
                    Dim cIndex As Integer = mPSParameter.ChildParams.IndexOf(nd)
                    ' Child 0 may only appear as the sample row at the bottom or as the label row
                    ' at the top.
                    If cIndex = 0 Then
                        Log.Debug.Assert((counterCol = 0 AndAlso CType(tIcw, CtlCollectionLine).fSampleLine = CtlCollectionLine.EnumLineType.Sample) OrElse (mLabelLineOffset = 1 AndAlso myfindex = 0 AndAlso CType(tIcw, CtlCollectionLine).fSampleLine = CtlCollectionLine.EnumLineType.Label), "No information provided", "")
                    Else
                        Log.Debug.Assert(cIndex = myfindex, "Misalignment in index!", "")
                    End If
                End If
                counterCol += 1

            End If
        Next
        'O keine platz fuer sample line!
        While counterCol - mLabelLineOffset < mPSParameter.ChildParams.Count
            ' Appends the instances after the last line. Each new line starts at index 0 and is
            ' moved to index 1, just above the sample row; AddLine returns 1, which advances
            ' counterCol.
            counterCol += AddLine(CType(mPSParameter.ChildParams(counterCol - mLabelLineOffset), WADcParameterInstance), (counterCol - mLabelLineOffset).ToString, False)
            Dim ctl As Control = pnlPanelContent.Controls(0)
            Log.Debug.Assert(CType(CType(CType(ctl, CtlCollectionLine).Tag, Control).Tag, WADcParameterInstance) Is CType(mPSParameter.ChildParams.Item(counterCol - 1 - mLabelLineOffset), WADcParameterInstance), "No information provided", "")
            pnlPanelContent.Controls.SetChildIndex(ctl, 1)
        End While
        ' The realigned set gets fresh numbers and height, and the parent is told to lay out
        ' again.
        RecalcHeightRenumbering()
        RaiseEvent UCSizeChanged()

    End Sub

#End Region
#Region "creation"

    ''' <summary>
    ''' Inserts into the model relative to the selected row, or with Nothing when no row is
    ''' selected, and then lets alignCollectionMembers create the matching line.
    ''' </summary>
    Private Sub btnNewRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNewRow.Click
        Log.Debug.Assert(Not mPSParameter.IsReadOnly, "Attempt to modify Readonly Collection " & mPSParameter.ParamName, "")
        Dim oRow As CtlCollectionLine
        Dim refparam As WADcParameterInstance = Nothing
        oRow = GetSelectedRow()
        If Not oRow Is Nothing Then
            refparam = CType(CType(oRow.Tag, IWADParameterUC).UC.Tag, WADcParameterInstance)
        End If
        mPSParameter.insertRow(refparam)
        alignCollectionMembers()
        RecalcHeightRenumbering()
    End Sub

    Private Sub ctlOrderedCollection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Only parameter-control children are refreshed, so the message label of a huge collection is
    ''' left alone.
    ''' </summary>
    Friend Sub RefreshControl() Implements IWADParameterUC.RefreshControl
        ' The lines inside pnlPanelContent are refreshed.
        For Each cntrl As Control In pnlPanelContent.Controls
            If TypeOf cntrl Is IWADParameterUC Then
                CType(cntrl, IWADParameterUC).RefreshControl()
            End If
        Next

    End Sub


    ''' <summary>
    ''' Detaches every row and then drops the collection instance. Any exception is logged and
    ''' swallowed so that teardown finishes.
    ''' </summary>
    Friend Sub DetachNode() Implements IWADParameterUC.DetachNode
        Try
            For Each cntrl As Control In pnlPanelContent.Controls
                If TypeOf cntrl Is IWADParameterUC Then
                    CType(cntrl, IWADParameterUC).DetachNode()
                End If
            Next
            mPSParameter = Nothing
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Focusing any of the five side buttons shows the explanation for the whole collection
    ''' parameter.
    ''' </summary>
    Private Sub btnExpand_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExpand.GotFocus, btnNewRow.GotFocus, btnMoveRowDown.GotFocus, btnMoveRowUp.GotFocus, btnDeleteRow.GotFocus
        RaiseEvent DisplayParameterExplanation(Me, New IParameterExplanationEventArgs(Me.mPSParameter))
    End Sub

#End Region

    ''' <summary>
    ''' This control does not rebuild a line on this event; it only reports it to the debug log.
    ''' </summary>
    Private Sub mPSParameter_RecreateDefaultLine(ByVal iSender As System.Object, ByVal eEventArgs As WADcParameterInstance.WADcParameterInstanceEventArgs) Handles mPSParameter.RecreateDefaultLine
        Log.Debug.Fail("WHYHERE", "")

    End Sub


    ''' <summary>
    ''' Does not rebind to the new instance; it only logs and keeps the current node.
    ''' </summary>
    Public Sub setNodeAgain(ByVal iNewWadParameterInstance As WADcParameterInstance) Implements IWADParameterUC.setNodeAgain
        Log.Debug.Fail("NIY: setNodeAgain" & Me.GetType.Name, "")
    End Sub

    Private Sub txtLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLabel.Click
        RaiseEvent DisplayParameterExplanation(Me, New IParameterExplanationEventArgs(Me.mPSParameter))
    End Sub

    ''' <summary>
    ''' Builds the accessible name for the expand button from the current caption, which includes
    ''' the row count, and the current state. Tag "x" is only reported through an assertion.
    ''' </summary>
    Private Sub MakeExpansionDescription()
        Dim lHeader As String = WADR3Text.WADText("936", "Collapse - Expand Button for Group &1.", txtLabel.Text)

        If CStr(btnExpand.Tag) = "-" Then
            btnExpand.AccessibleName = lHeader + " " + cAccDescriptionExpanded + " " + cAccDescriptionToDo
        ElseIf CStr(btnExpand.Tag) = "x" Then
            Log.Debug.Assert(False, "Should not happen", "")

        Else
            btnExpand.AccessibleName = lHeader + " " + cAccDescriptionCollapsed + " " + cAccDescriptionToDo
        End If

    End Sub


    Private Sub btnExpand_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnExpand.KeyDown
        If GlobalConst.KeyShortCuts.cSpace.isKey(e) Then

        End If
    End Sub
End Class
