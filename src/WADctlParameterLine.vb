' A single property-grid row control that shows one parameter instance as a caption on the left
' and an editing panel on the right. It is built through GetLine or the detailed constructor,
' which sizes it and calls SetNode. SetNode binds the parameter, lays out the caption and panel
' from the computed first-column width, and lets WADfieldctlServices format the inner editors
' through the E-prefixed accessors. Update and explanation events from child editors are raised
' again with this row as sender, and focus or clicks on any child announce the bound parameter.
' Resizing repeats the column layout.
Option Explicit On
Option Strict On
Option Infer Off

Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.wad.WADServices
Imports com.sap.bi.et.wad.WADpageobjects
Imports com.sap.bi.et.wad.wadconst


Partial Public Class WADctlParameterLine
    Inherits System.Windows.Forms.UserControl
    Implements com.sap.bi.et.wad.prop3.IWADParameterUC
    Implements WADfieldctlServices.IWADFieldCtl

    '------------------------
    ' (1) Standard Falgs
    '------------------------
    Private Sub AddCtlColField()
    End Sub

    '------------------------
    ' (2) Wrappers accessing Main-Classes
    '------------------------
    Private Property mFirstColWidth() As Integer
        Get

            ' Inside a Get accessor, the property name read as a value is the accessor's implicit
            ' return variable, still 0 at this point, so this part only checks that the row has
            ' positive width. The offset is computed once: it stays cached unless the requested
            ' width is exactly 100.
            If xCOlOff = 0 AndAlso mFirstColWidthRec > 0 AndAlso
            mFirstColWidth < Me.Width Then
                ' The offset makes the split lean toward the requested width, for example a
                ' requested width of 40 gives an offset of 60.
                xCOlOff = 100 - mFirstColWidthRec
                ' These diagnostic values are logged only on the pass that computes the offset.
                Log.Push("XWidth=" & vbTab & Me.Width.ToString & vbTab & xCOlOff.ToString _
                & vbTab & mFirstColWidthRec & vbTab & (mFirstColWidthRec Mod 15).ToString _
                & vbTab & HelperFunctions.IIfString(mPSParameter Is Nothing, "-", mPSParameter.ParamName))
            End If
            ' Width diagnostics are logged only for the parameter names listed in mPNAMES.
            If Not mPSParameter Is Nothing AndAlso Array.IndexOf(mPNAMES, mPSParameter.ParamName) > -1 Then
                Log.Push(" Width=" & vbTab & Me.Width.ToString & vbTab & xCOlOff.ToString _
                     & vbTab & ((Me.Width + xCOlOff) \ 2 - xCOlOff).ToString _
                     & vbTab & (((Me.Width + xCOlOff) \ 2 - xCOlOff) Mod 15).ToString _
                     & vbTab & HelperFunctions.IIfString(mPSParameter Is Nothing, "-", mPSParameter.ParamName))
            End If
            ' Worked example: with Width 300 and offset 60, (360 \ 2) - 60 gives 120. With offset
            ' 0 it is simply half the width, 150.
            Dim mFirstColWidthPar As Integer = (Me.Width + xCOlOff) \ 2 - xCOlOff
            ' A result of 20 or less falls back to half the width, for example Width 100 and
            ' offset 60 give 20, which falls back to 50.
            If mFirstColWidthPar > 20 Then Return mFirstColWidthPar
            mFirstColWidthPar = Me.Width \ 2
            Return mFirstColWidthPar
        End Get
        Set(ByVal Value As Integer)
            ' The width is always derived, so an assigned value is discarded and only reported as
            ' a failure.
            Log.Trace.Fail("Why here?", "")
        End Set
    End Property

#Region " (3) Constructor, Destructor, dtor "

    ''' <summary>
    ''' -1 means no requested first-column width, and the offset calculation runs only for values
    ''' above 0.
    ''' </summary>
    Private mFirstColWidthRec As Integer = -1
    ''' <summary>
    ''' Only parameters with these names get per-read width logging in mFirstColWidth.
    ''' </summary>
    Private mPNAMES As String() = {"CAPTION", "WITH_TRAY", "TARGET_DATA_PROVIDER_REF", "COLOR"}
    ''' <summary>
    ''' Column offset computed lazily by the mFirstColWidth getter and reused by later layouts.
    ''' </summary>
    Private xCOlOff As Integer = 0

    ''' <summary>
    ''' Designer constructor: no parameter is bound, so the Resize handler leaves the layout alone.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Position, size, requested column width and sub-dialog flag are all stored before SetNode,
    ''' because SetNode reads mFirstColWidth. Setting the width here raises Resize, but that handler
    ''' exits because no parameter is bound yet.
    ''' </summary>
    Friend Sub New(ByVal iParam As WADcParameterInstance, _
        ByVal iX As Integer, ByVal iY As Integer, _
        ByVal iWidth As Integer, ByVal iHeight As Integer, _
        ByVal iAsSubDialog As Boolean, _
        ByVal iFirstColWidth As Integer, _
        ByVal iLevel As Integer)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Both panels use the label background colour so the row reads as one band.
        Me.ctlPanelHead.BackColor = WADPropertyGridColors.cBGColorLabel
        Me.ctlPanel.BackColor = WADPropertyGridColors.cBGColorLabel

        Me.Top = iY : Me.Left = iX
        ' MyBase is used because Height and Width are shadowed, and the shadowed Height refuses
        ' values other than 16.
        MyBase.Width = iWidth : MyBase.Height = iHeight
        Me.mFirstColWidthRec = iFirstColWidth
        mVHSubDialog = iAsSubDialog

        SetNode(iParam, iLevel)
    End Sub

#End Region
    '------------------------
    ' (3,1) Source/Event Management
    '------------------------
    Friend Shadows Event PostUpdate As IWADParameterUC.PostUpdateEventHandler Implements IWADParameterUC.PostUpdate
    Friend Shadows Event PriorUpdate As IWADParameterUC.PriorUpdateEventHandler Implements IWADParameterUC.PriorUpdate
    Friend Event DisplayParameterExplanation As IWADParameterUC.DisplayParameterExplanationEventHandler Implements IWADParameterUC.DisplayParameterExplanation

    Private mAttributeVal As IWADParameterUC

    ''' <summary>
    ''' Re-raises the colour field's explanation request with this row as sender and the original
    ''' arguments.
    ''' </summary>
    Friend Sub EchoDisplayParameterExplanation(ByVal e As Object, ByVal args As IParameterExplanationEventArgs) Handles ctlColField.DisplayParameterExplanation

        RaiseEvent DisplayParameterExplanation(Me, args)
    End Sub

    ''' <summary>
    ''' The Echo methods let WADfieldctlServices raise this row's events. The plain forms pass the
    ''' arguments through, and the "2" forms build them from a control and its tag.
    ''' </summary>
    Private Sub EchoPriorUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs) Implements WADfieldctlServices.IWADFieldCtl.EchoPriorUpdate
        RaiseEvent PriorUpdate(Me, args)
    End Sub
    Private Sub EchoPostUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs) Implements WADfieldctlServices.IWADFieldCtl.EchoPostUpdate
        RaiseEvent PostUpdate(Me, args)
    End Sub
    Private Sub EchoPriorUpdate2(ByVal e As Object, ByVal eTag As Object) Implements WADfieldctlServices.IWADFieldCtl.EchoPriorUpdate2
        ' CType throws if e is not a Control or eTag is not a WADcParameterInstance.
        RaiseEvent PriorUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
    End Sub
    Private Sub EchoPostUpdate2(ByVal e As Object, ByVal eTag As Object) Implements WADfieldctlServices.IWADFieldCtl.EchoPostUpdate2
        RaiseEvent PostUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
    End Sub

    '------------------------
    ' (4) Public Methods
    '------------------------
    Friend Shared Function GetLine(ByVal iParam As WADcParameterInstance, _
        ByVal iX As Integer, ByVal iY As Integer, _
        ByVal iWidth As Integer, ByVal iHeight As Integer, _
        ByVal iAsSubDialog As Boolean, _
        ByVal iFirstColWidth As Integer, _
        ByVal iLevel As Integer, _
        Optional ByVal iAsLabel As Boolean = False) As IWADParameterUC
        ' The caption-only variant gets neither the sub-dialog flag nor the nesting level.
        If iAsLabel Then
            Return New WADctlParameterLabel(iParam, iX, iY, iWidth, iHeight, iFirstColWidth)
        Else
            Return New WADctlParameterLine(iParam, iX, iY, iWidth, iHeight, iAsSubDialog, iFirstColWidth, iLevel)
        End If

    End Function

#Region "Overriders for UCs"

    Friend ReadOnly Property UC() As Control Implements IWADParameterUC.UC
        Get
            ' The row is itself the control that hosts its editors.
            Return Me
        End Get
    End Property
    '------------------------
    '(4.1) Prop/Methods related to PUC
    '------------------------
    Friend Shadows Event UCSizeChanged As IWADParameterUC.UCSizeChangedEventHandler Implements IWADParameterUC.UCSizeChanged
    Public Shadows Property Height() As Integer Implements IWADParameterUC.Height
        Get
            ' Row height is fixed at 16, so any other value set here throws.
            Return 16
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
        Set(ByVal Value As Integer)
            ' Changing the width raises Resize, which recomputes the column split.
            MyBase.Width = Value
        End Set
    End Property
    ''' <summary>
    ''' Matches the fixed height: rows can narrow but never shrink vertically.
    ''' </summary>
    Public ReadOnly Property CanXShrink() As Boolean Implements IWADParameterUC.CanXShrink
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property CanYShrink() As Boolean Implements IWADParameterUC.CanYShrink
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Intentionally empty, so sizing goes through Width and the Resize handler instead.
    ''' </summary>
    Public Sub ForceReSize(ByVal iWidth As Integer, ByVal iheight As Integer) Implements IWADParameterUC.ForceReSize

    End Sub
#End Region

#Region "Node Related Functions"
    '------------------------
    ' (5) Nodes (COmmon) and initial Node-related functions
    '------------------------

    Private xOff As Integer = 0
    ''' <summary>
    ''' Bound parameter; it stays Nothing until SetNode runs and is cleared again by DetachNode.
    ''' </summary>
    Private m_mPSParameter As WADcParameterInstance

    Private Property mPSParameter() As WADcParameterInstance Implements WADfieldctlServices.IWADFieldCtl.mPSParameter
        Get
            Return m_mPSParameter
        End Get
        Set(ByVal Value As WADcParameterInstance)
            m_mPSParameter = Value
        End Set
    End Property

    ''' <summary>
    ''' Top-level rows (level 0) show the head panel and indent the caption by 16 px, and nested
    ''' rows use no indent. Example: level 0, Width 300, no requested width gives first column 150,
    ''' caption width 134 at left 16, and panel width 150 at left 151.
    ''' </summary>
    Private Sub SetNode(ByVal iel As WADcParameterInstance, ByVal iLevel As Integer)
        mPSParameter = iel
        '---------------
        If iLevel = 0 Then
            ctlPanelHead.Visible = True
            xOff = 16
        Else
            ctlPanelHead.Visible = False
            xOff = 0
        End If
        '---------------
        ctlLabel.Left = xOff
        MyBase.Height = 16

        ' The common node setup runs before the caption and panel are sized from mFirstColWidth,
        ' and FormatInner runs after that sizing.
        WADfieldctlServices.SetNodeCommon(Me, iel)
        ctlLabel.Width = Me.mFirstColWidth - xOff
        ctlPanel.Width = Me.Width - Me.mFirstColWidth
        ctlPanel.Left = Me.mFirstColWidth + 1
        ctlPanel.Height = 15

        WADfieldctlServices.FormatInner(Me)

        ' Without a label text the caption falls back to the raw parameter name.
        If mPSParameter.LabelText Is Nothing Then
            ctlLabel.Text = mPSParameter.ParamName
        Else
            ctlLabel.Text = mPSParameter.LabelText
        End If
        ctlLabel.BackColor = WADPropertyGridColors.cBGColorLabel

        btnMoreFH.AccessibleName = WADR3Text.WADText("938", "Open custom dialog")

        ' The tooltip reads "description [name]", or "name [name]" when no description exists.
        If mPSParameter.LabelDescription Is Nothing Then
            PSParameterSet.ctlTooltip.SetToolTip(ctlLabel, mPSParameter.ParamName & " [" & mPSParameter.ParamName & "]")
        Else
            PSParameterSet.ctlTooltip.SetToolTip(ctlLabel, mPSParameter.LabelDescription & " [" & mPSParameter.ParamName & "]")
        End If

        ' ctlText may be absent, so its tooltip is set only when it exists.
        If Not ctlText Is Nothing Then
            PSParameterSet.ctlTooltip.SetToolTip(ctlText, WADR3Text.WADText("767", "Double-click or use Ctrl+Space to return to default value"))
        End If
    End Sub

#Region "Button-Based Functions"
    Private Sub btnMoreFH_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoreFH.Click
        ' A blocked state makes the click do nothing. Otherwise the shared handler runs between
        ' State.Busy and State.Free.
        If State.isBlocked(True) Then Exit Sub
        State.Busy([Call].Other, btnMoreFH.Text, btnMoreFH)
        WADfieldctlServices.btnMoreFH_Click(Me, sender, e)
        State.Free()

    End Sub
#End Region

#Region "Common procedures for managing child UCs based on Me.Controls"
    Friend Sub RefreshControl() Implements IWADParameterUC.RefreshControl
        Dim ctrl As Control
        ' Only direct children are visited, and each child that is itself a parameter row recurses
        ' on its own.
        For Each ctrl In Controls
            If TypeOf ctrl Is IWADParameterUC Then CType(ctrl, IWADParameterUC).RefreshControl()
        Next
    End Sub
    Friend Sub DetachNode() Implements IWADParameterUC.DetachNode
        ' A failure while detaching is logged and swallowed, and in that case the bound parameter
        ' is not cleared.
        Try
            Dim ctrl As Control
            For Each ctrl In Controls
                If TypeOf ctrl Is IWADParameterUC Then CType(ctrl, IWADParameterUC).DetachNode()
            Next
            mPSParameter = Nothing
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Backing field for mVHSubDialog.
    ''' </summary>
    Dim i_mVHSubDialog As Boolean = False
#End Region


#End Region

#Region "(6) KeyDown and GotFocus handlers"
    Private Sub ctlCheck_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
     Handles ctlCheck.KeyDown
        ' Keys from the check box, text box and combo box all go to one shared dispatcher with
        ' this row as context.
        com.sap.bi.et.wad.prop3.WADfieldctlServices.DispatchKey(Me, e)

    End Sub
    Private Sub ctlText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
     Handles ctlText.KeyDown
        com.sap.bi.et.wad.prop3.WADfieldctlServices.DispatchKey(Me, e)
    End Sub
    Private Sub ctlTSDD_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
     Handles ctlTSDD.KeyDown
        com.sap.bi.et.wad.prop3.WADfieldctlServices.DispatchKey(Me, e)
    End Sub

    Private Sub ctlText_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlText.GotFocus
        ' Every focus handler below raises the same explanation event for the bound parameter, so
        ' the focused editor makes no difference.
        RaiseEvent DisplayParameterExplanation(Me, New IParameterExplanationEventArgs(Me.mPSParameter))

    End Sub
    ''' <summary>
    ''' The combo box's GotFocus and TSDDGotFocus are both handled, so both kinds of focus show the
    ''' explanation.
    ''' </summary>
    Private Sub ctlTSDD_TSDDGotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles ctlTSDD.GotFocus
        RaiseEvent DisplayParameterExplanation(Me, New IParameterExplanationEventArgs(Me.mPSParameter))
    End Sub
    Private Sub ctlTSDD_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles ctlTSDD.TSDDGotFocus
        RaiseEvent DisplayParameterExplanation(Me, New IParameterExplanationEventArgs(Me.mPSParameter))
    End Sub
    Private Sub ctlCheck_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles ctlCheck.GotFocus
        RaiseEvent DisplayParameterExplanation(Me, New IParameterExplanationEventArgs(Me.mPSParameter))
    End Sub
    Private Sub btnMoreFH_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles btnMoreFH.GotFocus
        RaiseEvent DisplayParameterExplanation(Me, New IParameterExplanationEventArgs(Me.mPSParameter))
    End Sub
    Public Sub setNodeAgain(ByVal iNewWadParameterInstance As com.sap.bi.et.wad.WADServices.WADcParameterInstance) Implements IWADParameterUC.setNodeAgain
        ' Rebinding is not implemented, and a call only logs a debug failure.
        Log.Debug.Fail("NIY: setNodeAgain" & Me.GetType.Name, "")
    End Sub

#End Region
    '-----------------------------------------
    ' (7) labels Click
    '-----------------------------------------
    Private Sub ctlLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlLabel.Click
        ' The shared click handling runs first, and then the explanation for this parameter is
        ' raised.
        WADfieldctlServices.ctlLabel_Click(Me, sender, e)
        RaiseEvent DisplayParameterExplanation(Me, New IParameterExplanationEventArgs(Me.mPSParameter))
    End Sub

#Region "Tooltip"
    '-----------------------------------------
    ' (6) MEMBER: Positioning
    '-----------------------------------------
    Private Sub Control_resized(ByVal e As Object, ByVal u As System.EventArgs) Handles MyBase.Resize
        ' Repeats the horizontal layout from SetNode without touching the height, and is skipped
        ' until a parameter is bound.
        If mPSParameter Is Nothing Then Exit Sub
        ctlLabel.Width = mFirstColWidth - xOff
        ctlPanel.Width = Me.Width - mFirstColWidth
        ctlPanel.Left = mFirstColWidth + 1
        WADfieldctlServices.FormatInner(Me)
    End Sub

    '-----------------------------------------
    ' (9) 
    '-----------------------------------------
    Public Property EbtnMoreFH() As System.Windows.Forms.Button Implements WADfieldctlServices.IWADFieldCtl.EbtnMoreFH
        Get
            Return btnMoreFH
        End Get
        Set(ByVal Value As System.Windows.Forms.Button)
            btnMoreFH = Value
        End Set
    End Property
    ''' <summary>
    ''' Like EbtnMoreFH, these accessors give WADfieldctlServices read and write access to the
    ''' designer-created editors of this row.
    ''' </summary>
    Public Property EctlCheck() As WADctlQSCheckBox Implements WADfieldctlServices.IWADFieldCtl.EctlCheck
        Get
            Return ctlCheck
        End Get
        Set(ByVal Value As WADctlQSCheckBox)
            ctlCheck = Value
        End Set
    End Property
    Public Property EctlColField() As com.sap.bi.et.wad.prop3.CtlColorField Implements WADfieldctlServices.IWADFieldCtl.EctlColField
        Get
            Return ctlColField
        End Get
        Set(ByVal Value As com.sap.bi.et.wad.prop3.CtlColorField)
            ctlColField = Value
        End Set
    End Property
    Friend Property EctlPanel() As Panel Implements WADfieldctlServices.IWADFieldCtl.EctlPanel
        Get
            Return ctlPanel
        End Get
        Set(value As Panel)
            ctlPanel = value
        End Set
    End Property
    Friend Property EctlText() As WADctlQSTextBox Implements WADfieldctlServices.IWADFieldCtl.EctlText
        Get
            Return ctlText
        End Get
        Set(ByVal Value As WADctlQSTextBox)
            ctlText = Value
        End Set
    End Property
    Friend Property EctlTSDD() As WADctlTSDDComboBox Implements WADfieldctlServices.IWADFieldCtl.EctlTSDD
        Get
            Return ctlTSDD
        End Get
        Set(ByVal Value As WADctlTSDDComboBox)
            ctlTSDD = Value
        End Set
    End Property
    Public ReadOnly Property EmFirstColWidth() As Integer Implements WADfieldctlServices.IWADFieldCtl.EmFirstColWidth
        Get
            ' Reading this runs the mFirstColWidth getter, so it can cache the offset and write
            ' width logs.
            Return mFirstColWidth
        End Get
    End Property
    Public ReadOnly Property EWidth() As Integer Implements WADfieldctlServices.IWADFieldCtl.EWidth
        Get
            Return Me.Width
        End Get
    End Property
    Public ReadOnly Property EParentForm() As System.Windows.Forms.Form Implements WADfieldctlServices.IWADFieldCtl.EParentForm
        Get
            ' Nothing is returned while the row is not placed on a form.
            Return Me.ParentForm()
        End Get
    End Property
    Public Property mVHSubDialog() As Boolean Implements WADfieldctlServices.IWADFieldCtl.mVHSubDialog
        Get
            ' Set by the constructor before SetNode runs.
            Return i_mVHSubDialog
        End Get
        Set(ByVal Value As Boolean)
            i_mVHSubDialog = Value
        End Set
    End Property
#End Region

End Class
