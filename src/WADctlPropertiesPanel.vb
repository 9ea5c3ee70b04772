' The panel stacks one editor per parameter inside pnlChildren, creating each through
' WADctlPropertiesTable.AddControl. It re-raises their size, explanation and update events as its
' own, so an outer panel can treat it like any single editor. SetParameterset first tears down the
' previous editors by unhooking handlers, detaching nodes and disposing controls, and only then
' builds new ones. Whenever a child reports a size change, the panel's height is recomputed from
' its children. WADctlQSCheckBox cycles through "no value", "changed" and "original" relative to a
' stored original value and writes the result back to the WADcParameterInstance held in its Tag.
Imports com.sap.bi.et.wad.WADServices
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl

Partial Public Class WADctlPropertiesPanel
    Implements IWADParameterUC

    Private Const sSrcollbarWidth As Integer = 32

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#Region " Functions for ParameterSet "

#Region " Fill with Children "

    ''' <summary>
    ''' mYP is the y position handed to AddControl and also the value the Height property reports;
    ''' ClearScreen and Handle_UCSizeChanged reset it to 0 before it is rebuilt.
    ''' </summary>
    Private mXP As Integer = 0
    Private mYP As Integer = 0
    ''' <summary>
    ''' Fallback width used by SetParameterset when the base control reports a negative width.
    ''' </summary>
    Private mWidth As Integer = 200
    Private mFirstColWidthRec As Integer = -1
    Private mActualParameterinstance As WADcParameterInstance = Nothing

    ''' <summary>
    ''' Only read when SetParameterset passes it to AddControl, so a new value affects editors built
    ''' afterwards, not the ones already shown.
    ''' </summary>
    Friend WriteOnly Property FirstColWidthRec() As Integer
        Set(ByVal Value As Integer)
            mFirstColWidthRec = Value
        End Set
    End Property

    ''' <summary>
    ''' Handlers added in SetParameterset are removed before DetachNode disposes the children, so
    ''' the disposed editors no longer hold references to this panel's handlers.
    ''' </summary>
    Protected Friend Sub ClearScreen()
        mYP = 0
        Dim x As IWADParameterUC
        For Each x In Me.pnlChildren.Controls
            RemoveHandler x.UCSizeChanged, AddressOf Handle_UCSizeChanged
            RemoveHandler x.DisplayParameterExplanation, AddressOf Me.EchoDisplayParameterExplanation
            RemoveHandler x.PriorUpdate, AddressOf EchoPriorUpdate
            RemoveHandler x.PostUpdate, AddressOf EchoPostUpdate
        Next
        DetachNode()
    End Sub

    ''' <summary>
    ''' With isRoot the instance gets one editor of its own. Otherwise there is one editor per
    ''' visible child parameter. A null instance, or one without visible children, just clears the
    ''' panel and resumes its layout.
    ''' </summary>
    Public Sub SetParameterset(ByVal iXMLNode As WADcParameterInstance, ByVal iLevel As Integer, Optional ByVal isRoot As Boolean = False)
        ' Layout stays suspended until SetSizeOfTheChildren resumes it, including on both early
        ' exits below.
        Try
            Me.SuspendLayout()
            Me.pnlChildren.SuspendLayout()
            Me.ClearScreen()
            mActualParameterinstance = iXMLNode
            If iXMLNode Is Nothing Then
                Me.SetSizeOfTheChildren()
                Exit Sub
            End If

            Dim aWidth As Integer
            If MyBase.Width < 0 Then
                aWidth = mWidth
            Else
                aWidth = MyBase.Width
            End If

            If isRoot Then
                Dim aUC As IWADParameterUC = Nothing
                aUC = WADctlPropertiesTable.AddControl(CType(Me.pnlChildren, Control), mXP, mYP, aWidth, mFirstColWidthRec, iXMLNode, iLevel, False, False, False)
                AddHandler aUC.UCSizeChanged, AddressOf Handle_UCSizeChanged
                AddHandler aUC.DisplayParameterExplanation, AddressOf EchoDisplayParameterExplanation
                AddHandler aUC.PriorUpdate, AddressOf EchoPriorUpdate
                AddHandler aUC.PostUpdate, AddressOf EchoPostUpdate
            Else
                ' A Nothing collection clears the panel and exits; an empty one runs the loop zero
                ' times. Either way mYP is 0 after ClearScreen, so SetSizeOfTheChildren leaves the
                ' panel 1 pixel high.
                Dim aColl As ArrayList = iXMLNode.VisibleChildParams
                If aColl Is Nothing Then
                    Me.SetSizeOfTheChildren()
                    Exit Sub
                End If
                Dim aC As WADcParameterInstance
                For Each aC In aColl
                    Dim aUC As IWADParameterUC = Nothing
                    aUC = WADctlPropertiesTable.AddControl(CType(Me.pnlChildren, Control), mXP, mYP, aWidth, mFirstColWidthRec, aC, iLevel, False, False, False)
                    ' AddControl may return Nothing, so each handler is attached only for a real
                    ' editor.
                    If aUC IsNot Nothing Then
                        AddHandler aUC.UCSizeChanged, AddressOf Handle_UCSizeChanged
                    End If
                    If aUC IsNot Nothing Then
                        AddHandler aUC.DisplayParameterExplanation, AddressOf EchoDisplayParameterExplanation
                    End If
                    If aUC IsNot Nothing Then
                        AddHandler aUC.PriorUpdate, AddressOf EchoPriorUpdate
                    End If
                    If aUC IsNot Nothing Then
                        AddHandler aUC.PostUpdate, AddressOf EchoPostUpdate
                    End If
                Next
            End If

            Me.SetSizeOfTheChildren()
        Catch ex As Exception
            Log.Trace.Exception(ex, "Filling Properties Panel")
        End Try
    End Sub

    Private mActualState As Boolean = False
    ''' <summary>
    ''' Acts only when the state changes, so a second SetRefresh(True) neither resizes nor repaints.
    ''' pnlInfo is sized to cover the child area before it is shown or hidden.
    ''' </summary>
    Public Sub SetRefresh(ByVal iOnOff As Boolean)
        If mActualState <> iOnOff Then
            pnlInfo.Size = pnlChildren.Size
            pnlInfo.Visible = iOnOff
            pnlInfo.Refresh()
            mActualState = iOnOff
        End If
    End Sub

#End Region

#End Region

#Region " Assigning of new ParameterSet "

    ''' <summary>
    ''' Hands this panel's tooltip to PSParameterSet.ctlTooltip when the control loads.
    ''' </summary>
    Private Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PSParameterSet.ctlTooltip = ToolTip1
    End Sub 'Control_Load

#End Region

#Region "Handling of Events"

    'propagation to superior user control 

#Region " Public variables of this control "

    ''' <summary>
    ''' Returning itself lets a containing panel host this panel like any other editor.
    ''' </summary>
    Friend ReadOnly Property UC() As Control Implements IWADParameterUC.UC
        Get
            Return Me
        End Get
    End Property ' UC

    Friend Event UCSizeChanged() Implements IWADParameterUC.UCSizeChanged

    ''' <summary>
    ''' The getter reports the stacked height held in mYP. The setter discards its value because the
    ''' height is always derived from the children.
    ''' </summary>
    Public Shadows Property Height() As Integer Implements IWADParameterUC.Height
        Get
            Return mYP
        End Get
        Set(ByVal Value As Integer)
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

    Public Sub ForceReSize(ByVal iWidth As Integer, ByVal iheight As Integer) Implements IWADParameterUC.ForceReSize
    End Sub
#End Region

    ''' <summary>
    ''' Example: children 20 and 35 high give mYP 55, which SetSizeOfTheChildren turns into 56.
    ''' UCSizeChanged is then raised so any enclosing panel repeats this recomputation.
    ''' </summary>
    Public Sub Handle_UCSizeChanged()
        Me.SuspendLayout()
        Me.pnlChildren.SuspendLayout()
        mYP = 0
        Dim c As Control
        For Each c In Me.pnlChildren.Controls
            mYP += c.Height
        Next
        Me.SetSizeOfTheChildren()
        RaiseEvent UCSizeChanged()
        Me.pnlChildren.ResumeLayout()
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Adds one pixel to mYP and applies it to both panels, so it must follow a reset of mYP, or
    ''' the height grows on every call. It also ends the layout suspension its callers began.
    ''' </summary>
    Private Sub SetSizeOfTheChildren()
        mYP += 1
        Me.pnlChildren.Height = mYP
        MyBase.Height = mYP
        Me.pnlChildren.ResumeLayout()
        Me.ResumeLayout()
    End Sub

#Region " Changes in Parametersetcontrol must be transferred to Mainapp "

    Friend Event PostUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs) Implements IWADParameterUC.PostUpdate
    Friend Event PriorUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs) Implements IWADParameterUC.PriorUpdate
    Friend Event DisplayParameterExplanation(ByVal e As Object, ByVal args As IParameterExplanationEventArgs) Implements IWADParameterUC.DisplayParameterExplanation

    ''' <summary>
    ''' Re-raises the event with the panel itself as sender and passes the child's arguments
    ''' unchanged.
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
    ''' Matches the (sender, tag) signature of WADctlQSCheckBox's events and wraps them in
    ''' IPUCUpdateChangeEventArgs. e must be a Control and eTag a WADcParameterInstance, or the
    ''' casts throw.
    ''' </summary>
    Private Sub EchoPriorUpdate2(ByVal e As Object, ByVal eTag As Object)
        RaiseEvent PriorUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
    End Sub

    Private Sub EchoPostUpdate2(ByVal e As Object, ByVal eTag As Object)
        RaiseEvent PostUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
    End Sub
#End Region

#Region " Do a refresh on all Child controls "

    ''' <summary>
    ''' Only children implementing IWADParameterUC are refreshed; other controls are skipped.
    ''' </summary>
    Friend Sub RefreshControl() Implements IWADParameterUC.RefreshControl
        Dim aControl As Control
        For Each aControl In Me.pnlChildren.Controls
            If TypeOf aControl Is IWADParameterUC Then
                CType(aControl, IWADParameterUC).RefreshControl()
            End If
        Next
    End Sub

#End Region

#Region " Set node data to new Wadparameterinstance "

    ''' <summary>
    ''' Children detach from their nodes before being disposed. An exception is logged at debug
    ''' level and swallowed, which can leave later children in place.
    ''' </summary>
    Friend Sub DetachNode() Implements IWADParameterUC.DetachNode
        Try
            Dim aControl As Control
            For Each aControl In Me.pnlChildren.Controls
                If TypeOf aControl Is IWADParameterUC Then
                    CType(aControl, IWADParameterUC).DetachNode()
                End If
            Next
            ClearControlsRecursive(Me.pnlChildren)
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Depth-first. The index only advances past a WADctlQSCheckBox, because disposing any other
    ''' control removes it from its parent's Controls and the next one shifts into the same slot.
    ''' Example: [A, CB, B] disposes A, steps over CB and disposes B. Controls.Clear then removes CB
    ''' without disposing it.
    ''' </summary>
    Public Shared Sub ClearControlsRecursive(ByVal lControl As Control)
        Dim aCounter As Integer
        aCounter = 0
        While lControl.Controls.Count > aCounter
            Dim aControl As Control = lControl.Controls(aCounter)
            ClearControlsRecursive(aControl)

            If TypeOf aControl Is WADctlQSCheckBox Then
                aCounter = aCounter + 1
            ElseIf Not (aControl.Disposing Or aControl.IsDisposed) Then
                aControl.Dispose()
            End If
            aControl = Nothing
        End While
        lControl.Controls.Clear()
    End Sub

    Public Sub setNodeAgain(ByVal iNewWadParameterInstance As WADcParameterInstance) Implements IWADParameterUC.setNodeAgain
        Log.Debug.Fail("NIY: setNodeAgain" & Me.GetType.Name, "")
    End Sub
#End Region

#End Region

 End Class

'------------------------------------------------------------------------------------------------

#Region "WADctlQSCheckbox: Spezial Checkbox for Quickselect"
''' <summary>
''' The base class's checked state only drives drawing; the real state lives in oChecked,
''' oIndetermined and oOrgChecked.
''' </summary>
Public Class WADctlQSCheckBox
    Inherits System.Windows.Forms.CheckBox

    ''' <summary>
    ''' When False, SetValue leaves colours and font alone. In the indeterminate case it also leaves
    ''' the drawn check mark as it was.
    ''' </summary>
    Public ChangeBCFont As Boolean = True

    ''' <summary>
    ''' Captions for the two states; while indeterminate they are wrapped by cNoValueText.
    ''' </summary>
    Public TextChecked As String = "On"
    Public TextUnChecked As String = "Off"

    Public Sub New()
        ' Turning AutoCheck off stops the base class from toggling on click, so OnClick alone
        ' decides the next state.
        AutoCheck = False
    End Sub

    Private oOrgChecked As Boolean
    ''' <summary>
    ''' The reference value the current state is compared against for colouring and for the click
    ''' cycle. Setting it redraws.
    ''' </summary>
    Property OrgChecked() As Boolean
        Get
            Return oOrgChecked
        End Get
        Set(ByVal Value As Boolean)
            oOrgChecked = Value
            SetValue()
        End Set
    End Property

    Protected oChecked As Boolean = False
    ''' <summary>
    ''' Shadows the base property, so code holding this control as a plain CheckBox reads the drawn
    ''' state instead.
    ''' </summary>
    Shadows Property Checked() As Boolean
        Get
            Return oChecked
        End Get
        Set(ByVal Value As Boolean)
            oChecked = Value
            SetValue()
        End Set
    End Property

    Private oIndetermined As Boolean
    ''' <summary>
    ''' Unlike the other setters it does not redraw; call SetValue or set Checked afterwards.
    ''' </summary>
    Property Indetermined() As Boolean
        Get
            Return oIndetermined
        End Get
        Set(ByVal Value As Boolean)
            oIndetermined = Value
        End Set
    End Property

    ''' <summary>
    ''' Indeterminate takes precedence when read. Setting Indeterminate keeps oChecked and does not
    ''' redraw, whereas Checked and Unchecked redraw through the Checked setter.
    ''' </summary>
    Shadows Property CheckState() As CheckState
        Get
            If oIndetermined Then
                Return System.Windows.Forms.CheckState.Indeterminate
            ElseIf Checked Then
                Return System.Windows.Forms.CheckState.Checked
            Else
                Return System.Windows.Forms.CheckState.Unchecked
            End If
        End Get
        Set(ByVal Value As CheckState)
            Select Case Value
                Case System.Windows.Forms.CheckState.Checked
                    oIndetermined = False
                    Checked = True
                Case System.Windows.Forms.CheckState.Unchecked
                    oIndetermined = False
                    Checked = False
                Case System.Windows.Forms.CheckState.Indeterminate
                    oIndetermined = True
            End Select
        End Set
    End Property


    ''' <summary>
    ''' The caption follows MyBase.Checked. While indeterminate with ChangeBCFont on, that shows the
    ''' original value in "no value" form.
    ''' </summary>
    Friend Sub SetValue()
        ' 1. Defining the FlatStyle
        If oIndetermined Then
            If ChangeBCFont Then
                Me.BackColor = WADPropertyGridColors.cBGColorNotSet
                Me.Font = WADPropertyGridColors.cFontNotSet
                Me.ForeColor = WADPropertyGridColors.cFGColorNotSet
                MyBase.Checked = OrgChecked
            End If
            Me.FlatStyle = FlatStyle.Popup
        Else
            Me.FlatStyle = FlatStyle.Standard
            MyBase.Checked = oChecked
            If ChangeBCFont Then
                If OrgChecked <> Checked Then
                    Me.BackColor = WADPropertyGridColors.cBGColorDifferent
                    Me.ForeColor = WADPropertyGridColors.cFGColorDifferent
                    Me.Font = WADPropertyGridColors.cFontDifferent
                Else
                    Me.BackColor = WADPropertyGridColors.cBGColorSame
                    Me.ForeColor = WADPropertyGridColors.cFGColorSame
                    Me.Font = WADPropertyGridColors.cFontSame
                End If
            End If
        End If

        ' 2. Defining the right text
        If oIndetermined Then
            If MyBase.Checked Then
                Me.Text = wadconst.GlobalConst.cNoValueText(TextChecked)
            Else
                Me.Text = wadconst.GlobalConst.cNoValueText(TextUnChecked)
            End If
        Else
            If MyBase.Checked Then
                Me.Text = TextChecked
            Else
                Me.Text = TextUnChecked
            End If
        End If

    End Sub

    ''' <summary>
    ''' Cycle with OrgChecked False: indeterminate, then checked (differs from the original), then
    ''' unchecked (equals it), then indeterminate again; with True the values are mirrored.
    ''' MyBase.OnClick is not called, so Click handlers are not raised.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        Me.AutoCheck = False
        If oIndetermined Then
            oIndetermined = False
            If Not oOrgChecked Then
                oChecked = True
            Else
                oChecked = False
            End If
        ElseIf Not oChecked Then
            If oOrgChecked Then
                oChecked = True
            Else
                oIndetermined = True
            End If
        ElseIf oChecked Then
            If Not oOrgChecked Then
                oChecked = False
            Else
                oIndetermined = True
            End If
        Else
            Log.Trace.Fail("Not Possible", "")
        End If

        SetValue()
        RaiseEvent PriorUpdate(Me, Me.Tag)
        ' Tag must be a WADcParameterInstance. Checked writes "X" and unchecked writes an empty
        ' string, together with the indeterminate flag; when indeterminate, the previous oChecked
        ' is written. PriorUpdate and PostUpdate bracket the write, after the redraw.
        CType(Me.Tag, WADcParameterInstance).setValue(HelperFunctions.IIfString(oChecked, "X", ""), oIndetermined)
        RaiseEvent PostUpdate(Me, Me.Tag)

    End Sub

    Friend Event PriorUpdate(ByVal e As Object, ByVal eTag As Object)
    Friend Event PostUpdate(ByVal e As Object, ByVal eTag As Object)

End Class
#End Region
