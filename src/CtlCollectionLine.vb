' A fixed-height row in a parameter grid: a selection button beside hosted child parameter
' controls. The row re-raises its children's update, explanation and size events with itself as
' sender, tracks its own selected state, and raises delete, move and selection events to its
' owner. The line type decides the behaviour: numbered and unnumbered rows react to clicks, focus
' and keys, while sample and label rows stay passive. RegisterEventsForChildren has to run after
' the children are added, or their events never reach the row's listeners. SetNumber sets the
' button caption and tooltip by type, and refreshes the children only when the shown number
' changes.
Imports com.sap.bi.et.wad.wadconst.GlobalConst
Imports com.sap.bi.et.wad.wadconst
Imports WADBackend = com.sap.bi.et.wad.wadbackendservices
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports WADPageObjects.GlobalIDs
Imports com.sap.bi.et.wad.WADServices
Imports WADPageObjects

Imports System.ComponentModel
Imports System.Drawing


Partial Class CtlCollectionLine
    Inherits Panel
    Implements IWADParameterUC

    Dim mInitializing As Boolean = True
    ''' <summary>
    ''' Line type that every input handler checks before acting; it stays Numbered when the
    ''' parameterless constructor is used.
    ''' </summary>
    Friend fSampleLine As EnumLineType = EnumLineType.Numbered

    Friend Enum EnumLineType As Integer
        Sample = 1
        Numbered = 2
        UnNumbered = 3
        Label = 4
    End Enum

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        'setting the picture of the row as "Header is not selected".
        Me.pnlSelectionBtn.Image = PropColors.cImgHeadNotSelected
    End Sub

    ''' <summary>
    ''' For label rows the last two assignments must come after Selected = False, because setting
    ''' Selected repaints the button with the unselected image and colour, which would replace the
    ''' label look.
    ''' </summary>
    Friend Sub New(ByVal iNr As String, ByVal iSampleLine As EnumLineType)
        MyBase.New()
        Me.InitializeComponent()
        pnlSelectionBtn.Text = iNr
        mInitializing = False
        If iSampleLine = EnumLineType.Label Then
            pnlSelectionBtn.Image = Nothing
            pnlSelectionBtn.BackColor = Color.Red
            pnlSelectionBtn.Text = " "
            pnlSelectionBtn.Enabled = False
        End If
        Me.fSampleLine = iSampleLine
        ' With oSelected False, SetColorAndAlign only repaints and raises no SelectionChanged.
        Me.Selected = False
        Me.pnlSelectionBtn.Image = PropColors.cImgHeadNotSelected
        If iSampleLine = EnumLineType.Label Then
            Me.pnlSelectionBtn.Image = PropColors.cImgHeadPlain
            Me.pnlSelectionBtn.BackColor = WADPropertyGridColors.cBGCompositeLineUnSelected
        End If
    End Sub

    'This is the flag for selected element
    Protected oSelected As Boolean


#Region " event UCSizechanged "
    'simple event forwarding
    Friend ReadOnly Property UC() As Control Implements IWADParameterUC.UC
        Get
            Return Me
        End Get
    End Property
    Friend Event UCSizeChanged() Implements IWADParameterUC.UCSizeChanged
    ''' <summary>
    ''' The row reports a constant height of 16 and refuses any other value; setting 20, for
    ''' example, throws ParameterSetResizeException with a message ending in "20".
    ''' </summary>
    Public Shadows Property Height() As Integer Implements IWADParameterUC.Height
        Get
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
            MyBase.Width = Value
        End Set
    End Property
    ''' <summary>
    ''' Only the width may shrink; the height is held fixed by the Height property.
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
    Public Sub ForceReSize(ByVal iWidth As Integer, ByVal iheight As Integer) Implements IWADParameterUC.ForceReSize
        'not implemented
    End Sub

#End Region

#Region " UpDate Events "
    Friend Event PostUpdate(ByVal sender As System.Object, ByVal args As IPUCUpdateChangeEventArgs) Implements IWADParameterUC.PostUpdate
    Friend Event PriorUpdate(ByVal sender As System.Object, ByVal args As IPUCUpdateChangeEventArgs) Implements IWADParameterUC.PriorUpdate
    Friend Event DisplayParameterExplanation(ByVal sender As System.Object, ByVal args As IParameterExplanationEventArgs) Implements IWADParameterUC.DisplayParameterExplanation

    ''' <summary>
    ''' The Echo methods re-raise a child's event with the row as sender, passing the child's
    ''' arguments unchanged, so listeners see one source per row.
    ''' </summary>
    Friend Sub EchoDisplayParameterExplanation(ByVal e As Object, ByVal args As IParameterExplanationEventArgs)
        RaiseEvent DisplayParameterExplanation(Me, args)
    End Sub

    ''' <summary>
    ''' Sums the heights of all children except the selection button. For example, children of 16
    ''' and 32 give 48. The button is stretched to that height so it spans the row. MyBase.Height is
    ''' used because the shadowed Height setter throws for anything but 16. UCSizeChanged then lets
    ''' the parent lay out again.
    ''' </summary>
    Friend Sub Handle_UCSizeChanged()
        Dim lTotalHeight As Integer = 0
        For Each lc As Control In Controls
            If lc Is pnlSelectionBtn Then
            Else
                lTotalHeight += lc.Height
            End If
        Next
        MyBase.Height = lTotalHeight
        Me.pnlSelectionBtn.Height = lTotalHeight
        RaiseEvent UCSizeChanged()
    End Sub
    Friend Sub EchoPriorUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs)
        RaiseEvent PriorUpdate(Me, args)
    End Sub
    Friend Sub EchoPostUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs)
        RaiseEvent PostUpdate(Me, args)
    End Sub
    ''' <summary>
    ''' Builds new update arguments from a sender and a tag; the CType casts throw if the sender is
    ''' not a Control or the tag is not a WADcParameterInstance.
    ''' </summary>
    Private Sub EchoPriorUpdate2(ByVal e As Object, ByVal eTag As Object)
        RaiseEvent PriorUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
    End Sub
    Private Sub EchoPostUpdate2(ByVal e As Object, ByVal eTag As Object)
        RaiseEvent PostUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
    End Sub
    ''' <summary>
    ''' DirectCast throws InvalidCastException for children that do not implement IWADParameterUC,
    ''' the selection button among them; the catch skips such children. Calling this twice attaches
    ''' each handler twice, so each child event would then be echoed twice.
    ''' </summary>
    Friend Sub RegisterEventsForChildren()
        For Each lc As Control In Me.Controls
            Try
                AddHandler DirectCast(lc, IWADParameterUC).PostUpdate, AddressOf EchoPostUpdate
                AddHandler DirectCast(lc, IWADParameterUC).PriorUpdate, AddressOf EchoPriorUpdate
                AddHandler DirectCast(lc, IWADParameterUC).DisplayParameterExplanation, AddressOf EchoDisplayParameterExplanation
                AddHandler DirectCast(lc, IWADParameterUC).UCSizeChanged, AddressOf Handle_UCSizeChanged

            Catch ex As Exception
                'when is not implemented the interface...

            End Try
        Next
    End Sub
#End Region


#Region " Designer and Private stuff "

    ''' <summary>
    ''' Setting Selected always repaints, and raises SelectionChanged whenever the value set is
    ''' True, even if the row was already selected.
    ''' </summary>
    Friend Property Selected() As Boolean
        Get
            Return oSelected
        End Get
        Set(ByVal Value As Boolean)
            oSelected = Value
            Me.SetColorAndAlign()
        End Set
    End Property

#Region " What to do "
    ''' <summary>
    ''' Toggles only numbered and unnumbered rows. Through SetColorAndAlign, SelectionChanged fires
    ''' only when the toggle selects the row, not when it deselects it.
    ''' </summary>
    Public Sub Clicked(ByVal e As Object, ByVal iargs As EventArgs) Handles pnlSelectionBtn.Click
        'throw event selected/Unselected
        Select Case fSampleLine
            Case EnumLineType.Numbered, EnumLineType.UnNumbered
                'typemismatch
            Case Else
                Exit Sub
        End Select
        oSelected = Not oSelected
        Me.SetColorAndAlign()
    End Sub
    ''' <summary>
    ''' KeyDown on the row itself: Tab toggles selection like a click, and Delete asks the owner to
    ''' remove the row. The two checks are independent.
    ''' </summary>
    Public Sub Tab(ByVal e As Object, ByVal iargs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case fSampleLine
            Case EnumLineType.Numbered, EnumLineType.UnNumbered

                'typemismatch
            Case Else
                Exit Sub
        End Select
        If KeyShortCuts.cTab.isKey(iargs) Then
            Me.Clicked(Nothing, Nothing)
        End If
        If KeyShortCuts.cDelete.isKey(iargs) Then
            Me.RaiseRowDeleted()
        End If
    End Sub
    ''' <summary>
    ''' KeyDown on the button excludes only sample rows here. For a label row, Clicked and
    ''' RaiseRowDeleted still return early, so Tab and Delete do nothing there either.
    ''' </summary>
    Public Sub Tab2(ByVal e As Object, ByVal iargs As System.Windows.Forms.KeyEventArgs) Handles pnlSelectionBtn.KeyDown
        Select Case fSampleLine
            Case EnumLineType.Sample
                Exit Sub
        End Select
        If KeyShortCuts.cTab.isKey(iargs) Then
            Me.Clicked(Nothing, Nothing)
        End If
        If KeyShortCuts.cDelete.isKey(iargs) Then
            Me.RaiseRowDeleted()
        End If
    End Sub
    ''' <summary>
    ''' Selects only when focus arrives with no mouse button held, that is by keyboard; focus by
    ''' mouse is left to Clicked, which toggles the state.
    ''' </summary>
    Public Sub Handle_Enter(ByVal e As Object, ByVal iargs As EventArgs) Handles pnlSelectionBtn.Enter
        Select Case fSampleLine
            Case EnumLineType.Numbered, EnumLineType.UnNumbered
                'typemismatch
            Case Else
                Exit Sub
        End Select
        If MouseButtons = Windows.Forms.MouseButtons.None Then
            Me.Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Deselects only on a keyboard leave without Shift, so leaving with a mouse button down or
    ''' with Shift held keeps the row selected.
    ''' </summary>
    Public Sub Handle_leave(ByVal e As Object, ByVal iargs As EventArgs) Handles pnlSelectionBtn.Leave
        Select Case fSampleLine
            Case EnumLineType.Numbered, EnumLineType.UnNumbered
                'typemismatch
            Case Else
                Exit Sub
        End Select
        If MouseButtons <> Windows.Forms.MouseButtons.None Then
            Exit Sub
        End If
        ' The masked value is nonzero, and so True, exactly when Shift is among the held modifier
        ' keys.
        If (ModifierKeys And Keys.Shift) Then
            Exit Sub
        End If
        Me.Selected = False
    End Sub
    ''' <summary>
    ''' Paints the row and button by oSelected, and raises SelectionChanged only for the selected
    ''' state.
    ''' </summary>
    Friend Sub SetColorAndAlign()
        If Me.oSelected Then

            Me.BackColor = WADPropertyGridColors.cBGCompositeLineSelected
            pnlSelectionBtn.BackColor = WADPropertyGridColors.cBGCompositeLineSelected
            Me.pnlSelectionBtn.Image = PropColors.cImgHeadSelected
        Else

            Me.BackColor = WADPropertyGridColors.cBGColorTopline
            pnlSelectionBtn.BackColor = WADPropertyGridColors.cBGCompositeLineUnSelected
            Me.pnlSelectionBtn.Image = PropColors.cImgHeadNotSelected

        End If
        If Me.oSelected Then
            RaiseEvent SelectionChanged(Me, Nothing)
        End If

    End Sub
#End Region
    Friend Event RowDeleted(ByVal Sender As System.Object, ByVal eArgs As System.EventArgs)
    ''' <summary>
    ''' RowDeleted, MoveUp and MoveDown are raised only for numbered and unnumbered rows, always
    ''' with the row as sender and Nothing as arguments; the owner performs the actual removal or
    ''' move.
    ''' </summary>
    Friend Sub RaiseRowDeleted()
        Select Case fSampleLine
            Case EnumLineType.Numbered, EnumLineType.UnNumbered
                'type
            Case Else
                Exit Sub
        End Select

        RaiseEvent RowDeleted(Me, Nothing)
    End Sub
    Friend Event MoveUp(ByVal Sender As System.Object, ByVal eArgs As System.EventArgs)
    Friend Sub RaiseMoveUp()
        Select Case fSampleLine
            Case EnumLineType.Numbered, EnumLineType.UnNumbered
                'type
            Case Else
                Exit Sub
        End Select
        RaiseEvent MoveUp(Me, Nothing)
    End Sub

    Friend Event MoveDown(ByVal Sender As System.Object, ByVal eArgs As System.EventArgs)
    Friend Sub RaiseMoveDown()
        Select Case fSampleLine
            Case EnumLineType.Numbered, EnumLineType.UnNumbered
                'type
            Case Else
                Exit Sub
        End Select
        RaiseEvent MoveDown(Me, Nothing)
    End Sub
    Friend Event SelectionChanged(ByVal Sender As System.Object, ByVal eArgs As System.EventArgs)
    ''' <summary>
    ''' Number last passed to SetNumber, or "*" for sample rows; it is compared to detect a change
    ''' of position.
    ''' </summary>
    Dim pLastNumber As String = ""
    ''' <summary>
    ''' Example: an unnumbered row given "3" shows "(3)" with tooltip "(3)", but compares "3". A
    ''' sample row always compares "*". pLastNumber is updated even when iRefreshing is False, so
    ''' SetNumber("4", False) followed by SetNumber("4", True) triggers no refresh.
    ''' </summary>
    Friend Sub SetNumber(ByVal iString As String, ByVal iRefreshing As Boolean)
        Dim lnummer As String = iString
        'string by sampleLine is different
        Select Case fSampleLine
            Case EnumLineType.Sample
                pnlSelectionBtn.Text = "*"
                lnummer = "*"
            Case EnumLineType.Numbered
                pnlSelectionBtn.Text = iString
                ' A failure on the shared tooltip is swallowed, so the caption set above still
                ' stands.
                Try
                    PSParameterSet.ctlTooltip.SetToolTip(Me.pnlSelectionBtn, iString)
                Catch ex As Exception

                End Try

            Case EnumLineType.UnNumbered
                pnlSelectionBtn.Text = "(" & iString & ")"

                Try
                    PSParameterSet.ctlTooltip.SetToolTip(Me.pnlSelectionBtn, "(" + iString + ")")
                Catch ex As Exception

                End Try

            ' Label rows show no number, only a fixed tooltip.
            Case EnumLineType.Label
                pnlSelectionBtn.Text = ""
                Try
                    PSParameterSet.ctlTooltip.SetToolTip(Me.pnlSelectionBtn, "Label line")
                Catch ex As Exception

                End Try
            Case Else
                'error
        End Select
        'only when changing the line/position, not the contents
        If lnummer = pLastNumber Then
        Else
            If iRefreshing Then
                Me.RefreshControl()
                pLastNumber = lnummer
            End If

        End If
        pLastNumber = lnummer
    End Sub

    'this is where you show it

    Friend Sub RefreshControl()
        'go recursively through Controls and show them
        For Each lnode As Control In Me.Controls
            ' Only direct children that implement IWADParameterUC are refreshed, and each one
            ' refreshes its own subtree; the row's own controls, such as the button, are passed
            ' over.
            If TypeOf lnode Is IWADParameterUC Then
                CType(lnode, IWADParameterUC).RefreshControl()
            Else
                'just go through
            End If

        Next
    End Sub
    ''' <summary>
    ''' Explicit interface member that forwards to the Friend method of the same name.
    ''' </summary>
    Private Sub IWADParameterUC_RefreshControl() Implements IWADParameterUC.RefreshControl
        Me.RefreshControl()
    End Sub

    ''' <summary>
    ''' Asks each parameter child to detach in turn. An exception is logged and ends the loop, so
    ''' any children after the failing one are left attached.
    ''' </summary>
    Friend Sub DetachNode()
        'Not nec.: the linestructure get freed
        Try
            'IMS3857572 I do not know if I should free such objects or not
            'I can recreate the same structure of lines when I set a node
            For Each lnode As Control In Me.Controls
                If TypeOf lnode Is IWADParameterUC Then
                    CType(lnode, IWADParameterUC).DetachNode()
                Else
                    'ignore: these are my own controls
                End If

            Next
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)

        End Try


    End Sub

    ''' <summary>
    ''' Interface forwarder to DetachNode.
    ''' </summary>
    Private Sub IWADParameterUC_DetachNode() Implements IWADParameterUC.DetachNode
        Me.DetachNode()
    End Sub
    Public Sub setNodeAgain(ByVal iNewWadParameterInstance As WADcParameterInstance) Implements IWADParameterUC.setNodeAgain
        Log.Debug.Fail("NIY: setNodeAgain" & Me.GetType.Name, "")

    End Sub
#End Region


End Class
