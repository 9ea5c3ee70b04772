' Provides a dialog that edits one parameter instance through an embedded property table and
' passes the table's update events on to its listener. The constructor sets the form's position
' and size, then calls SetNode, which writes the captions and loads the node into ctlPropTable
' while refresh is switched on. Update events raised by the table are raised again unchanged. On
' resize, every child that implements IWADParameterUC is laid out in equal-width columns. Closing
' is refused, with a message, unless the OK button started it.
Imports com.sap.bi.et.wad.WADServices
Public Class WADdlgParameterPopup
    Implements IWADParameterUC
    ''' <summary>
    ''' Holds the optional first-column width from the constructor; the default of -1 means none was
    ''' given.
    ''' </summary>
    Private mFirstColWidthRec As Integer = -1
    Private mColumns As Integer = 0
    Private Property mColWidth() As Integer
        Get
            ' Math.Max keeps the divisor at least 1, so with mColumns still 0 a 400-pixel form
            ' gives 400 \ 1 - 10 = 390. The division is integer division, so any remainder is
            ' dropped.
            Return MyBase.Width \ Math.Max(1, mColumns) - 10
        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property
    Sub New()

        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' iWidth and iHeight are written to the base form's size, not to the fixed interface Height.
    ''' </summary>
    Public Sub New(ByVal iParam As com.sap.bi.et.wad.WADServices.WADcParameterInstance, ByVal iX As Integer, ByVal iY As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer, Optional ByVal iFirstColWidth As Integer = -1)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Top = iY
        Me.Left = iX
        MyBase.Width = iWidth
        MyBase.Height = iHeight
        mFirstColWidthRec = iFirstColWidth
        ' A Nothing iParam is ignored by SetNode, which leaves the form with its designer
        ' captions.
        SetNode(iParam, False)
    End Sub

    Friend Event PostUpdate As IWADParameterUC.PostUpdateEventHandler Implements IWADParameterUC.PostUpdate

    Friend Event PriorUpdate As IWADParameterUC.PriorUpdateEventHandler Implements IWADParameterUC.PriorUpdate

    Friend Event DisplayParameterExplanation As IWADParameterUC.DisplayParameterExplanationEventHandler Implements IWADParameterUC.DisplayParameterExplanation

    Private mAttributeVal As IWADParameterUC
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
    ''' Puts the sender and tag into one IPUCUpdateChangeEventArgs, so listeners see a single event
    ''' type. DirectCast throws if e is not a Control or eTag is not a WADcParameterInstance.
    ''' </summary>
    Private Sub EchoPriorUpdate2(ByVal e As Object, ByVal eTag As Object) 'one evennt type! hide event attributes except sender
        RaiseEvent PriorUpdate(Me, New IPUCUpdateChangeEventArgs(Me, DirectCast(e, System.Windows.Forms.Control), DirectCast(eTag, com.sap.bi.et.wad.WADServices.WADcParameterInstance)))
    End Sub
    Private Sub EchoPostUpdate2(ByVal e As Object, ByVal eTag As Object)  'one evennt type! hide event attributes except sender
        RaiseEvent PostUpdate(Me, New IPUCUpdateChangeEventArgs(Me, DirectCast(e, System.Windows.Forms.Control), DirectCast(eTag, com.sap.bi.et.wad.WADServices.WADcParameterInstance)))
    End Sub

    Friend ReadOnly Property UC() As System.Windows.Forms.Control Implements IWADParameterUC.UC
        Get
            Return Me
        End Get
    End Property

    Friend Event UCSizeChanged As IWADParameterUC.UCSizeChangedEventHandler Implements IWADParameterUC.UCSizeChanged

    Private mXP As Integer
    Private mYP As Integer

    ''' <summary>
    ''' Always reports 16 to the interface caller, whatever the real form height is.
    ''' </summary>
    Public Property Height() As Integer Implements IWADParameterUC.Height
        Get
            Return 16
        End Get
        Set(ByVal Value As Integer)
            ' Any height other than 16 is rejected with an exception, so callers can change only
            ' the width.
            If Value <> 16 Then
                Throw New com.sap.bi.et.wad.WADServices.ParameterSetResizeException("Height must be fixed" & Value.ToString)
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

    ''' <summary>
    ''' isRoot is passed straight through to the property table.
    ''' </summary>
    Friend Sub SetNode(ByVal iNode As com.sap.bi.et.wad.WADServices.WADcParameterInstance, Optional ByVal isRoot As Boolean = False)
        If iNode Is Nothing Then Exit Sub


        ' Resets the layout origin that Control_resized adds to each column's Left.
        mXP = 0
        mYP = 0

        Me.Text = com.sap.bi.et.wad.wadconst.WADR3Text.WADText("939", "Edit Parameter")
        txtTopName.Text = com.sap.bi.et.wad.wadconst.WADR3Text.WADText("940", "Edit the Parameter '&1'", iNode.LabelText)
        ' Refresh is on while the node loads and is switched off again after SetParameterset
        ' returns.
        ctlPropTable.SetRefresh(True)
        ctlPropTable.SetParameterset(iNode, 0, isRoot)
        ctlPropTable.SetRefresh(False)
    End Sub

    ''' <summary>
    ''' i counts only IWADParameterUC children, so other controls do not take a column. At a column
    ''' width of 390, the second such child is placed at Left 390.
    ''' </summary>
    Private Sub Control_resized(ByVal e As Object, ByVal u As System.EventArgs) Handles Me.Resize
        Dim i As Integer = 0
        Dim thisControl As System.Windows.Forms.Control
        For Each thisControl In Me.Controls
            If TypeOf thisControl Is IWADParameterUC Then
                Dim myUC As IWADParameterUC = CType(thisControl, IWADParameterUC)

                myUC.UC.Left = mXP + mColWidth * i
                myUC.UC.Width = mColWidth
                i += 1
            End If

        Next
    End Sub
    ''' <summary>
    ''' Passes the refresh on to each direct child that implements the interface. Other controls are
    ''' skipped.
    ''' </summary>
    Friend Sub RefreshControl() Implements IWADParameterUC.RefreshControl
        Dim thisControl As System.Windows.Forms.Control
        For Each thisControl In Me.Controls
            If TypeOf thisControl Is IWADParameterUC Then
                DirectCast(thisControl, IWADParameterUC).RefreshControl()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Detaches the children before ClearControlsRecursive removes the controls. Any exception is
    ''' logged and not rethrown, so callers always return normally.
    ''' </summary>
    Friend Sub DetachNode() Implements IWADParameterUC.DetachNode
        Try
            Dim thisControl As System.Windows.Forms.Control
            For Each thisControl In Me.Controls
                If TypeOf thisControl Is IWADParameterUC Then
                    DirectCast(thisControl, IWADParameterUC).DetachNode()
                End If
            Next
            WADctlPropertiesPanel.ClearControlsRecursive(Me)

        Catch e1 As Exception
            com.sap.bi.et.common.appl.Log.Debug.Exception(e1, Nothing)
        End Try
    End Sub

    Private mClosingWithOk As Boolean = False
    ''' <summary>
    ''' The flag must be set before Close, because the closing checks cancel any close that happens
    ''' without it.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        mClosingWithOk = True
        Me.Close()
    End Sub

    Public Sub setNodeAgain(ByVal iNewWadParameterInstance As com.sap.bi.et.wad.WADServices.WADcParameterInstance) Implements IWADParameterUC.setNodeAgain
        com.sap.bi.et.common.appl.Log.Debug.Fail("NIY: setNodeAgain" & Me.GetType.Name, "")
    End Sub

    ''' <summary>
    ''' Re-raises with the table's own sender and args, unlike EchoPriorUpdate, which puts Me as the
    ''' sender.
    ''' </summary>
    Private Sub ctlPropTable_PriorUpdate(ByVal e As Object, ByVal eArgs As IPUCUpdateChangeEventArgs) Handles ctlPropTable.PriorUpdate
        RaiseEvent PriorUpdate(e, eArgs)
    End Sub

    Private Sub ctlPropTable_PostUpdate(ByVal e As Object, ByVal eArgs As IPUCUpdateChangeEventArgs) Handles ctlPropTable.PostUpdate
        RaiseEvent PostUpdate(e, eArgs)
    End Sub

	''' <summary>
	''' Load runs when the form is first shown, after the constructor's SetNode, so this heading
	''' replaces the per-parameter heading that SetNode wrote.
	''' </summary>
	Private Sub WADdlgParameterPopup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		btnCancel.Text = com.sap.bi.et.wad.wadconst.WADR3Text.cCANCEL
		btnOK.Text = com.sap.bi.et.wad.wadconst.WADR3Text.cOK
		txtTopName.Text = com.sap.bi.et.wad.wadconst.WADR3Text.WADText("926", "Determine the Parameters for the Web Item")
        txtTopDescription.Text = com.sap.bi.et.wad.wadconst.WADR3Text.WADText("820", "Assign the required values to the parameters. ") & " " & com.sap.bi.et.wad.wadconst.WADR3Text.WADText("828", "To copy the default value, leave the entry as it is.") & " " & com.sap.bi.et.wad.wadconst.WADR3Text.WADText("941", "Changes taken in this window cannot be cancelled. All changes will be applied.")

        ' Clears the flag each time the form loads, so only an OK click made after loading lets it
        ' close.
        mClosingWithOk = False
	End Sub

    ''' <summary>
    ''' Any close that the OK button did not start, such as the window's close box, is cancelled
    ''' after the user sees that changes are applied anyway.
    ''' </summary>
    Private Sub WADdlgParameterPopup_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not mClosingWithOk Then
            Message.MsgBox(com.sap.bi.et.wad.wadconst.WADR3Text.WADText("941", "Changes taken in this window cannot be cancelled. All changes will be applied."), MsgBoxStyle.OkOnly, Nothing)
            e.Cancel = True
        End If

    End Sub
    ''' <summary>
    ''' Applies the same mClosingWithOk check at the override level and cancels the close when OK
    ''' was not used.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        If Not mClosingWithOk Then
            Message.MsgBox(com.sap.bi.et.wad.wadconst.WADR3Text.WADText("941", "Changes taken in this window cannot be cancelled. All changes will be applied."), MsgBoxStyle.OkOnly, Nothing)
            e.Cancel = True
        End If
    End Sub
End Class
