' Shows a parameter instance's label text, with a tooltip, in a panel of fixed 16-pixel height,
' and implements IWADParameterUC so it can sit in a parameter grid next to editable fields. The
' constructor positions and sizes the panel, then SetNode stores the parameter and fills ctlText
' through SetValue. The Echo handlers re-raise update and explanation events with this panel as
' sender. RefreshControl and DetachNode forward to child controls that implement the interface,
' and DetachNode then drops the stored parameter. The shared GetField picks an editing control by
' parameter type.
Imports System.ComponentModel
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.wad.WADServices
Imports com.sap.bi.et.wad.WADConst
Imports System.Windows.Forms

Public Class WADctlParameterLabel
    Inherits Panel
    Implements IWADParameterUC

    Friend Event PostUpdate As IWADParameterUC.PostUpdateEventHandler Implements IWADParameterUC.PostUpdate
    Friend Event PriorUpdate As IWADParameterUC.PriorUpdateEventHandler Implements IWADParameterUC.PriorUpdate
    Friend Event DisplayParameterExplanation As IWADParameterUC.DisplayParameterExplanationEventHandler Implements IWADParameterUC.DisplayParameterExplanation
    Dim mAttributeVal As IWADParameterUC

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Re-raises an explanation request with this panel as sender, so listeners see the label
    ''' rather than the child that raised it.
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
    ''' Builds its own event args from the sender cast to Control and the tag cast to
    ''' WADcParameterInstance; a sender or tag of any other type makes DirectCast throw
    ''' InvalidCastException.
    ''' </summary>
    Private Sub EchoPriorUpdate2(ByVal e As Object, ByVal eTag As Object)
        RaiseEvent PriorUpdate(Me, New IPUCUpdateChangeEventArgs(Me, DirectCast(e, Control), DirectCast(eTag, WADcParameterInstance)))
    End Sub

    Private Sub EchoPostUpdate2(ByVal e As Object, ByVal eTag As Object)
        RaiseEvent PostUpdate(Me, New IPUCUpdateChangeEventArgs(Me, DirectCast(e, Control), DirectCast(eTag, WADcParameterInstance)))
    End Sub

    Public Sub New(ByVal iParam As WADcParameterInstance, ByVal iX As Integer, ByVal iY As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer, Optional ByVal iFirstColWidth As Integer = -1)
        MyBase.New()

        ' Position and size are set before SetNode because SetNode copies the panel width into
        ' ctlText; SetNode then forces the height to 16.
        Me.InitializeComponent()
        Me.Top = iY
        Me.Left = iX
        MyBase.Width = iWidth
        MyBase.Height = iHeight
        Me.SetNode(iParam)
    End Sub

    ''' <summary>
    ''' Color parameters get a CtlColorField and every other type gets a WADctlParameterField, so
    ''' this factory never returns a label.
    ''' </summary>
    Friend Shared Function GetField(ByVal iParam As WADcParameterInstance, ByVal iX As Integer, ByVal iY As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer, Optional ByVal iFirstColWidth As Integer = -1) As IWADParameterUC
        ' parameter group for color should always have one child of color
        If iParam.PARAMTYPE Is PSParameterSet.PARAMTYPE.COLOR Then
            Return New CtlColorField(iParam, iX, iY, iWidth, iHeight, iFirstColWidth)
        Else
            Return New WADctlParameterField(iParam, iX, iY, iWidth, iHeight, False, iFirstColWidth)
        End If
    End Function


    Friend ReadOnly Property UC() As Control Implements IWADParameterUC.UC
        Get
            Return Me
        End Get
    End Property

    Friend Event UCSizeChanged As IWADParameterUC.UCSizeChangedEventHandler Implements IWADParameterUC.UCSizeChanged

    ''' <summary>
    ''' The getter always reports 16, whatever the actual height is. Setting any other value throws,
    ''' so layout code cannot resize the label vertically: Height = 20 fails with the message
    ''' "Height must be fixed20".
    ''' </summary>
    Public Property Height As Integer Implements IWADParameterUC.Height
        Get
            Return 16
        End Get
        Set(ByVal Value As Integer)
            If Value <> 16 Then _
                Throw New ParameterSetResizeException("Height must be fixed" + Value.ToString)
        End Set
    End Property

    Public Property Width As Integer Implements IWADParameterUC.Width
        Get
            Return MyBase.Width
        End Get
        Set(ByVal Value As Integer)
            MyBase.Width = Value
        End Set
    End Property
    Public ReadOnly Property CanXShrink As Boolean Implements IWADParameterUC.CanXShrink
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Cannot shrink vertically, which matches the fixed Height; it can shrink horizontally through
    ''' Width.
    ''' </summary>
    Public ReadOnly Property CanYShrink As Boolean Implements IWADParameterUC.CanYShrink
        Get
            Return False
        End Get
    End Property

    Public Sub ForceReSize(ByVal iWidth As Integer, ByVal iheight As Integer) Implements IWADParameterUC.ForceReSize

    End Sub

    Dim mPSParameter As WADcParameterInstance

    Private Sub SetNode(ByVal iel As WADcParameterInstance)
        mPSParameter = iel
        MyBase.Height = 16
        ' This text is overwritten by SetValue with the parameter's LabelText, so the order of the
        ' two steps matters.
        Me.ctlText.Text = "tEXT"
        MyBase.Height = 16
        Me.ctlText.Width = MyBase.Width
        Me.ctlText.Visible = True
        ' The tag holds the parameter instance so handlers that receive ctlText can find its
        ' parameter.
        Me.ctlText.Tag = iel
        Me.SetValue()
        Me.ctlText.Enabled = True
        Me.ctlPanel.BackColor = WADPropertyGridColors.cBGColorColumnHeadLabel
    End Sub

    Private Shared Sub SetBCFont(ByVal i As Control, ByVal iPSPar As WADcParameterInstance)
        i.Font = WADPropertyGridColors.cFontLabel
        i.BackColor = WADPropertyGridColors.cBGColorLabel
    End Sub

    Private Shared Sub SetFont(ByVal i As Control, ByVal iPSPar As WADcParameterInstance)
        i.Font = WADPropertyGridColors.cFontLabel
    End Sub

    ''' <summary>
    ''' Needs mPSParameter to be set; called with it still Nothing, the LabelText access throws a
    ''' NullReferenceException. The tooltip comes from ValueDescription(False) on the shared
    ''' PSParameterSet tooltip component.
    ''' </summary>
    Private Sub SetValue()

        SetBCFont(Me.ctlText, Me.mPSParameter)
        Me.ctlText.Text = mPSParameter.LabelText
        PSParameterSet.ctlTooltip.SetToolTip(ctlText, Me.mPSParameter.ValueDescription(False))

    End Sub

    Friend Sub RefreshControl() Implements IWADParameterUC.RefreshControl
        Dim aCtl As Control
        ' Only children that implement IWADParameterUC are refreshed; the label text itself is not
        ' re-read here.
        For Each aCtl In Me.Controls ' only ctlParameterField
            If TypeOf aCtl Is IWADParameterUC Then
                DirectCast(aCtl, IWADParameterUC).RefreshControl()
            End If
        Next
        Return
    End Sub

    Friend Sub DetachNode() Implements IWADParameterUC.DetachNode
        Try
            Dim aCtl As Control
            For Each aCtl In Me.Controls ' only ctlParameterField
                If TypeOf aCtl Is IWADParameterUC Then
                    DirectCast(aCtl, IWADParameterUC).DetachNode()
                End If
            Next
            mPSParameter = Nothing
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub


    Public Sub setNodeAgain(ByVal iNewWadParameterInstance As WADcParameterInstance) Implements IWADParameterUC.setNodeAgain
        ' Only the stored reference changes; ctlText's text, tooltip and Tag keep showing the
        ' previous parameter.
        Me.mPSParameter = iNewWadParameterInstance
    End Sub

End Class
