' Builds the fixed-height row control that edits one parameter instance, hosting a text box, a
' combo box, a check box, a color field and a button that opens a custom dialog. Construction
' places and sizes the control and then binds the parameter through SetNode, which hands most of
' the setup to the shared WADfieldctlServices routines. Those routines reach the inner controls,
' the width, the owning form and the bound parameter through the E-prefixed properties. They
' report value changes back through the Echo handlers, which re-raise them as PriorUpdate and
' PostUpdate with this control as sender. Focus on any inner control raises
' DisplayParameterExplanation for the bound parameter.
Imports com.sap.bi.et.common.BExControls
Imports com.sap.bi.et.common.BExControls.BExControlsConst
Imports com.sap.bi.et.wad.WADServices
Imports com.sap.bi.et.wad.WADPageobjects
Imports com.sap.bi.et.wad.WADBackendServices
Imports com.sap.bi.et.wad.wadconst
Imports com.sap.bi.et.common.appl

''' <summary>
'''   field for a parameter (InputField / Dropdown) consists of a panel and a control
''' </summary>
''' <remarks></remarks>
Public Class WADctlParameterField
    Implements IWADParameterUC
    Implements WADfieldctlServices.IWADFieldCtl

#Region "Code of User Control UC_WADParameterWithBtn.vb"

    Private Sub AddCtlTSDD()
        ' The location is relative to the combo box's parent, so (-2, -3) shifts it two pixels
        ' left and three up from that parent's corner.
        ctlTSDD.Location = New Drawing.Point(-2, -3)
        ctlTSDD.TabIndex = 9
        ' Selects the first character of the text box, or an empty selection if the text is
        ' shorter.
        ctlText.Select(0, 1)

    End Sub

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The width is stored before SetNode runs because SetNode sizes the inner panel from it. For
    ''' example, iWidth = 200 gives a panel 199 pixels wide at left 1.
    ''' </summary>
    Public Sub New(ByVal iParam As WADcParameterInstance, ByVal iX As Integer, ByVal iY As Integer, _
                   ByVal iWidth As Integer, ByVal iHeight As Integer, ByVal iASSubDialog As Boolean, _
                   Optional ByVal iFirstColWidth As Integer = -1)
        InitializeComponent()
        Me.Top = iY
        Me.Left = iX

        ' MyBase is used so the fixed-height Height setter below is bypassed. An iHeight of 20 is
        ' accepted here, where the class property would throw, and SetNode then resets the base
        ' height to 16.
        MyBase.Width = iWidth
        MyBase.Height = iHeight
        ' Set before SetNode so the flag is already in place when the shared setup receives this
        ' control through the field interface.
        mVHSubDialog = iASSubDialog
        SetNode(iParam)
    End Sub

    Dim mFirstColWidth As Integer = 0

    Dim i_mVHSubdialog As Boolean = False

#Region "Events"
    Friend Event PostUpdate As IWADParameterUC.PostUpdateEventHandler Implements IWADParameterUC.PostUpdate
    Friend Event PriorUpdate As IWADParameterUC.PriorUpdateEventHandler Implements IWADParameterUC.PriorUpdate
    Friend Event DisplayParameterExplanation As IWADParameterUC.DisplayParameterExplanationEventHandler Implements IWADParameterUC.DisplayParameterExplanation
    Dim mAttributeVal As IWADParameterUC

#Region "WADparameterUCImpl"
    Friend Event UCSizeChanged As IWADParameterUC.UCSizeChangedEventHandler Implements IWADParameterUC.UCSizeChanged

    Private i_mPSParameter As WADcParameterInstance

    ''' <summary>
    ''' Forwards the color field's explanation request unchanged in its arguments, but with this
    ''' control as sender so listeners see the outer field.
    ''' </summary>
    Friend Sub EchoDisplayParameterExplanation(ByVal e As Object, ByVal args As IParameterExplanationEventArgs) Handles ctlColField.DisplayParameterExplanation
        RaiseEvent DisplayParameterExplanation(Me, args)
    End Sub


#End Region

    Private Sub PriorUpdateHandler(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs) Implements WADfieldctlServices.IWADFieldCtl.EchoPriorUpdate
        RaiseEvent PriorUpdate(Me, args)
    End Sub
    Private Sub PostUpdateHandler(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs) Implements WADfieldctlServices.IWADFieldCtl.EchoPostUpdate
        RaiseEvent PostUpdate(Me, args)
    End Sub
    ''' <summary>
    ''' Wraps a raw sender and tag into update arguments. CType throws InvalidCastException if the
    ''' sender is not a Control or the tag is not a parameter instance.
    ''' </summary>
    Private Sub PriorUpdate2Handler(ByVal e As Object, ByVal eTag As Object) Implements WADfieldctlServices.IWADFieldCtl.EchoPriorUpdate2
        RaiseEvent PriorUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
    End Sub
    Private Sub PostUpdate2Handler(ByVal e As Object, ByVal eTag As Object) Implements WADfieldctlServices.IWADFieldCtl.EchoPostUpdate2
        RaiseEvent PostUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
    End Sub

#End Region

#Region "GetFields"
    ''' <summary>
    ''' Factory for parameter row controls. The label check comes first, so iAsLabel wins even for
    ''' color parameters. Color parameters get a CtlColorField, and every other parameter gets this
    ''' class. iAsSubDialog is passed only to this class.
    ''' </summary>
    Friend Shared Function GetField(ByVal iParam As WADcParameterInstance, ByVal iX As Integer, ByVal iY As Integer, _
                                    ByVal iWidth As Integer, ByVal iHeight As Integer, ByVal iAsSubDialog As Boolean, _
                                    Optional ByVal iFirstColWidth As Integer = -1, Optional ByVal iAsLabel As Boolean = False) _
              As IWADParameterUC
        If iAsLabel Then
            Return New WADctlParameterLabel(iParam, iX, iY, iWidth, iHeight, iFirstColWidth)
        End If
        If iParam.PARAMTYPE Is PSParameterSet.PARAMTYPE.COLOR Then
            Return New CtlColorField(iParam, iX, iY, iWidth, iHeight, iFirstColWidth)
        End If

        Return New WADctlParameterField(iParam, iX, iY, iWidth, iHeight, _
                                         iAsSubDialog, iFirstColWidth)
    End Function
#End Region

#Region "IWADParameterUC methods"
    Friend ReadOnly Property UC() As System.Windows.Forms.Control Implements IWADParameterUC.UC
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' The height is pinned at 16: the getter ignores the real size, and the setter throws for any
    ''' other value, so layout code cannot stretch the row vertically.
    ''' </summary>
    Public Property Height() As Integer Implements IWADParameterUC.Height
        Get
            Return 16
        End Get
        Set(ByVal Value As Integer)
            If Value <> 16 Then
                Throw New ParameterSetResizeException("Height must be fixed" & Value.ToString)
            End If
        End Set
    End Property

    Public Property Width() As Integer Implements IWADParameterUC.Width
        Get
            Return MyBase.Width
        End Get
        Set(ByVal Value As Integer)
            MyBase.Width = Value
        End Set
    End Property


    ''' <summary>
    '''   TRUE if panel can shrink
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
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
    ''' Implemented as a no-op; resizing goes through the Width property instead.
    ''' </summary>
    Public Sub ForceReSize(ByVal iWidth As Integer, ByVal iheight As Integer) Implements IWADParameterUC.ForceReSize
    End Sub

#End Region


    ''' <summary>
    ''' Binds the parameter before calling the shared setup, because SetNodeCommon and FormatInner
    ''' read it back through mPSParameter.
    ''' </summary>
    Private Sub SetNode(ByVal iel As WADcParameterInstance)

        mPSParameter = iel
        MyBase.Height = 16

        WADfieldctlServices.SetNodeCommon(Me, iel)

        ' Leaves a one-pixel margin on the left, so the panel ends exactly at the control's right
        ' edge.
        ctlPanel.Width = MyBase.Width - 1
        ctlPanel.Left = 1

        WADfieldctlServices.FormatInner(Me)

        btnMoreFH.AccessibleName = WADR3Text.WADText("938", "Open custom dialog")

        If Not ctlText Is Nothing Then
            PSParameterSet.ctlTooltip.SetToolTip(ctlText, WADR3Text.WADText("767", "Double-click or use Ctrl+Space to return to default value"))
        End If
    End Sub

    Private Sub btnMoreFH_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoreFH.Click
        WADfieldctlServices.btnMoreFH_Click(Me, sender, e)
    End Sub

    ''' <summary>
    ''' Re-initialises the text box from the bound parameter only while it is visible, then cascades
    ''' the refresh to direct children that are parameter controls themselves. Deeper descendants
    ''' are reached only if those children cascade further.
    ''' </summary>
    Friend Sub RefreshControl() Implements IWADParameterUC.RefreshControl
        If ctlText.Visible Then
            ctlText.Init(mPSParameter)
        End If
        Dim childControl As Control

        For Each childControl In Me.Controls

            If (TypeOf (childControl) Is IWADParameterUC) Then
                CType(childControl, IWADParameterUC).RefreshControl()
            End If

        Next

    End Sub

    ''' <summary>
    ''' Children are detached before the parameter reference is cleared. Any exception is logged and
    ''' swallowed, so if a child throws, mPSParameter keeps its old value.
    ''' </summary>
    Friend Sub DetachNode() Implements IWADParameterUC.DetachNode
        Try
            Dim childControl As Control
            For Each childControl In Me.Controls
                If (TypeOf (childControl) Is IWADParameterUC) Then
                    CType(childControl, IWADParameterUC).DetachNode()
                End If
            Next
            mPSParameter = Nothing
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' All three key handlers route to the same shared dispatcher, passing this control rather than
    ''' the sender, so key behaviour is the same for each inner control.
    ''' </summary>
    Private Sub ctlCheck_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ctlCheck.KeyDown
        WADfieldctlServices.DispatchKey(Me, e)
    End Sub

    Private Sub ctlText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ctlText.KeyDown
        WADfieldctlServices.DispatchKey(Me, e)
    End Sub

    Private Sub ctlTSDD_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ctlTSDD.KeyDown
        WADfieldctlServices.DispatchKey(Me, e)
    End Sub

    Private Sub ctlText_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlText.GotFocus
        ' Uses the currently bound parameter, which is Nothing after DetachNode has completed.
        RaiseEvent DisplayParameterExplanation(Me, New IParameterExplanationEventArgs(mPSParameter))
    End Sub

    Private Sub ctlTSDD_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlTSDD.GotFocus
        RaiseEvent DisplayParameterExplanation(Me, New IParameterExplanationEventArgs(mPSParameter))
    End Sub

    Private Sub ctlTSDD_TSDDGotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlTSDD.TSDDGotFocus
        RaiseEvent DisplayParameterExplanation(Me, New IParameterExplanationEventArgs(mPSParameter))
    End Sub

    Private Sub ctlCheck_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlCheck.GotFocus
        RaiseEvent DisplayParameterExplanation(Me, New IParameterExplanationEventArgs(mPSParameter))
    End Sub
    Public Sub setNodeAgain(ByVal iNewWadParameterInstance As WADcParameterInstance) Implements IWADParameterUC.setNodeAgain
        Log.Debug.Fail("NIY: setNodeAgain" & Me.GetType.Name, "")
    End Sub
#Region "IWADParameterUC"
    ''' <summary>
    ''' The E-prefixed properties expose the designer-created inner controls to the shared field
    ''' services. Their setters replace the field references this class uses.
    ''' </summary>
    Public Property EbtnMoreFH() As System.Windows.Forms.Button Implements WADfieldctlServices.IWADFieldCtl.EbtnMoreFH
        Get
            Return btnMoreFH
        End Get
        Set(ByVal Value As System.Windows.Forms.Button)
            btnMoreFH = Value
        End Set
    End Property
    Public Property EctlCheck() As WADctlQSCheckBox Implements WADfieldctlServices.IWADFieldCtl.EctlCheck
        Get
            Return ctlCheck
        End Get
        Set(ByVal Value As WADctlQSCheckBox)
            ctlCheck = Value
        End Set
    End Property


    Public Property EctlColField() As CtlColorField Implements WADfieldctlServices.IWADFieldCtl.EctlColField
        Get
            Return ctlColField
        End Get
        Set(ByVal Value As CtlColorField)
            ctlColField = Value
        End Set
    End Property

    Public Property EctlPanel() As System.Windows.Forms.Panel Implements WADfieldctlServices.IWADFieldCtl.EctlPanel
        Get
            Return ctlPanel
        End Get
        Set(ByVal Value As System.Windows.Forms.Panel)
            ctlPanel = Value
        End Set
    End Property
    Public Property EctlText() As WADctlQSTextBox Implements WADfieldctlServices.IWADFieldCtl.EctlText
        Get
            Return ctlText
        End Get
        Set(ByVal Value As WADctlQSTextBox)
            ctlText = Value
        End Set
    End Property
    Public Property EctlTSDD() As WADctlTSDDComboBox Implements WADfieldctlServices.IWADFieldCtl.EctlTSDD
        Get
            Return ctlTSDD
        End Get
        Set(ByVal Value As WADctlTSDDComboBox)
            ctlTSDD = Value
        End Set
    End Property
    ''' <summary>
    ''' Reports mFirstColWidth, which keeps its initial value of 0 here, because the constructor's
    ''' iFirstColWidth is not stored in it.
    ''' </summary>
    ReadOnly Property EmFirstColWidth() As Integer Implements WADfieldctlServices.IWADFieldCtl.EmFirstColWidth
        Get
            Return mFirstColWidth
        End Get
    End Property
    ReadOnly Property EParentForm() As System.Windows.Forms.Form Implements WADfieldctlServices.IWADFieldCtl.EParentForm
        Get
            ' Walks up the parent chain. Since c is always a Control, the loop runs while c has a
            ' parent. The first UserControl parent yields its ParentForm, and a Form parent is
            ' returned directly.
            Dim c As Control = Me
            'Das "OrElse TypeOf c.Parent Is UserControl" ist notwendig, da Controls wie z.B. CtlColorIcon in CtlColorField liegen, das wiederum in UC_WADParameterWithBtn.
            'Das Parent von CtlColorIcon ist dann nicht UC_WADParameterWithBtn, sondern CtlColorField.
            While Not (c.Parent Is Nothing) AndAlso (TypeOf c Is Control OrElse TypeOf c.Parent Is UserControl)
                If TypeOf (c.Parent) Is UserControl Then
                    Return CType(c.Parent, UserControl).ParentForm
                ElseIf TypeOf (c.Parent) Is Form Then
                    Return CType(c.Parent, Form)
                End If
                c = c.Parent
            End While
            ' When the walk ends without a match, c is never Nothing, so this branch is skipped.
            ' The getter then returns Nothing anyway, because that is the implicit result of a
            ' reference-typed property.
            If c Is Nothing Then
                Return Nothing
            End If
        End Get
    End Property
    ReadOnly Property EWidth() As Integer Implements WADfieldctlServices.IWADFieldCtl.EWidth
        Get
            Return MyBase.Width
        End Get
    End Property

    Private m_mPSParameter As WADcParameterInstance

    Property mPSParameter() As WADcParameterInstance Implements WADfieldctlServices.IWADFieldCtl.mPSParameter
        Get
            Return m_mPSParameter
        End Get
        Set(ByVal Value As WADcParameterInstance)
            m_mPSParameter = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by i_mVHSubdialog, which the constructor sets from iASSubDialog.
    ''' </summary>
    Property mVHSubDialog() As Boolean Implements WADfieldctlServices.IWADFieldCtl.mVHSubDialog
        Get
            Return i_mVHSubdialog
        End Get
        Set(ByVal Value As Boolean)
            i_mVHSubdialog = Value
        End Set
    End Property

#End Region

End Class
