' Hosts the child parameters of one composite parameter instance as a single row of side-by-side
' editors inside a properties panel. SetNode first makes a counting pass over the instance's
' ChildParams that also builds a text summary. If the count exceeds
' PSParameterSet.cCompositeMaxColsCompact, it shows that summary in a label with the more button;
' otherwise it creates one editor per child through WADctlPropertiesTable.AddControl. Each created
' editor's update, explanation and size events are re-raised with this host as sender, so the
' surrounding panel deals only with the host. Resizing, refreshing and detaching are passed on to
' those editors, and the column width is recomputed from the current width on every read.
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports com.sap.bi.et.wad.WADServices

Public Class WADdlgExtendedHost
    Implements IWADParameterUC

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call.

	End Sub

#Region " HostforCompositeUser Control as Element in Properties Panel"

	''' <summary>
	''' Derived on each read from the host's current width by integer division, so 301 pixels over 3
	''' columns gives 100 and the leftover pixel stays unused; assigning it has no effect. It is
	''' only read once child editors exist, which SetNode creates only after setting mColumns above
	''' zero.
	''' </summary>
	Private Property mColWidth() As Integer
		Get
			Return MyBase.Width \ mColumns
		End Get
		Set(ByVal Value As Integer)
		End Set
	End Property

	''' <summary>
	''' Passed unchanged to every child editor as its first-column width; -1 is the constructor
	''' default.
	''' </summary>
	Private mFirstColWidthRec As Integer = -1
	''' <summary>
	''' Number of columns SetNode counted; stays 0 for a node without usable children.
	''' </summary>
	Private mColumns As Integer = 0
	''' <summary>
	''' Position and size are applied before SetNode because AddColumn lays out each column from
	''' MyBase.Width.
	''' </summary>
	Public Sub New(ByVal iParam As WADcParameterInstance, ByVal iX As Integer, ByVal iY As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer, Optional ByVal iFirstColWidth As Integer = -1)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		' reserve for "more" button
		Me.Top = iY
		Me.Left = iX
		MyBase.Width = iWidth
		MyBase.Height = iHeight
		mFirstColWidthRec = iFirstColWidth

		SetNode(iParam)

	End Sub

#Region " UC - Events"

#Region "Post/Prior Update"

	Friend Event PostUpdate As IWADParameterUC.PostUpdateEventHandler Implements IWADParameterUC.PostUpdate

	Friend Event PriorUpdate As IWADParameterUC.PriorUpdateEventHandler Implements IWADParameterUC.PriorUpdate

	Friend Event DisplayParameterExplanation As IWADParameterUC.DisplayParameterExplanationEventHandler Implements IWADParameterUC.DisplayParameterExplanation

	''' <summary>
	''' Re-raised with the host as sender so panel listeners see one control for the whole
	''' composite.
	''' </summary>
	Friend Sub EchoDisplayParameterExplanation(ByVal e As Object, ByVal args As IParameterExplanationEventArgs)
		RaiseEvent DisplayParameterExplanation(Me, args)
	End Sub

	' handles the message by raising the own message which other ucs can handle
	Private Sub EchoPriorUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs)
		RaiseEvent PriorUpdate(Me, args)
	End Sub
	Private Sub EchoPostUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs)
		RaiseEvent PostUpdate(Me, args)
	End Sub
	' handles the message by raising the own message which other ucs can handle (without eventargs TAG)
	Private Sub EchoPriorUpdate2(ByVal e As Object, ByVal eTag As Object)
		' Builds fresh event args from the raw sender and tag; the casts throw if the sender is
		' not a Control or the tag is not a parameter instance.
		RaiseEvent PriorUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
	End Sub
	Private Sub EchoPostUpdate2(ByVal e As Object, ByVal eTag As Object)
		RaiseEvent PostUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
	End Sub
#End Region

#Region " IF UC"
	Private mAttributeVal As IWADParameterUC

	Friend ReadOnly Property UC() As Control Implements IWADParameterUC.UC
		Get
			Return Me
		End Get
	End Property
	Friend Event UCSizeChanged As IWADParameterUC.UCSizeChangedEventHandler Implements IWADParameterUC.UCSizeChanged


	' get the height (fixed)
	Public Property Height() As Integer Implements IWADParameterUC.Height
		Get
			Return 16
		End Get
		Set(ByVal value As Integer)

			If value <> 16 Then
				Throw New ParameterSetResizeException("Height must be fixed" & value.ToString)
			End If
		End Set
	End Property

	Public Property Width() As Integer Implements IWADParameterUC.Width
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

	' force a reSize			
	Public Sub ForceReSize(ByVal iWidth As Integer, ByVal iheight As Integer) Implements IWADParameterUC.ForceReSize
	End Sub

#End Region


#End Region

#Region " Initial Draw"

    Private mPSParameter As WADcParameterInstance
    Private mYP As Integer = 0
    Private mXP As Integer = 0
    Private mYPMax As Integer = 0
    Private mCount As Integer = 0

#End Region


    ''' <summary>
    ''' Compact fallback: one label reads LabelText, the child count in parentheses and the summary,
    ''' e.g. "Range (2) low=1 (From);high=9 (To)", and the tooltip repeats it with LabelDescription
    ''' in place of LabelText.
    ''' </summary>
    Private Sub SetNodeAlternative(ByVal iel As WADcParameterInstance, ByVal iCount As Integer, ByVal iTexts As String)
        mPSParameter = iel
        MyBase.Height = 16
        ctlLabel.Text = mPSParameter.LabelText & " (" & iCount.ToString & ") " & iTexts
        ctlLabel.Visible = True
        btnMore.Visible = True
        ctlLabel.Width = MyBase.Width
        MyBase.Height = 16

        PSParameterSet.ctlTooltip.SetToolTip(Me.ctlLabel, mPSParameter.LabelDescription & " (" & iCount.ToString & ") " & iTexts)
    End Sub
	''' <summary>
	''' With iSimul true nothing is created and only the summary fragment is returned through
	''' eAltText; with iSimul false one editor is placed in column iCount. Either way a null child
	''' yields 0 and adds no column.
	''' </summary>
	Private Function AddColumn(ByVal nd As WADcParameterInstance, ByVal iCount As Integer, ByVal iSimul As Boolean, ByRef eAltText As String) As Integer
		Dim wadctl As IWADParameterUC
		Dim y, x, w As Integer

		If nd Is Nothing Then Return 0

		If iSimul Then
			' Each child adds "ParamName=value (LabelText)" to the summary, and every
			' non-null child counts as one column.
			eAltText = nd.ParamName & "=" & nd.Value & " (" & nd.LabelText & ")"
			Return 1

		Else
			y = mYP
			w = mColWidth
			' Column offset: with width 300 and 3 columns, index 2 lands at x 200.
			x = mXP + mColWidth * iCount

			wadctl = WADctlPropertiesTable.AddControl(Me, x, y, w, mFirstColWidthRec, nd, 0, True, True, False)
			' Child events are routed through the host's own events so subscribers of the host
			' receive them.
			AddHandler wadctl.PriorUpdate, AddressOf Me.EchoPriorUpdate
			AddHandler wadctl.PostUpdate, AddressOf Me.EchoPostUpdate
			AddHandler wadctl.DisplayParameterExplanation, AddressOf Me.EchoDisplayParameterExplanation

			AddHandler wadctl.UCSizeChanged, AddressOf Me.Handle_UCSizeChanged

			mYPMax = Math.Max(mYPMax, y)
			Return 1
		End If


	End Function
	Private Sub Handle_UCSizeChanged()
		RaiseEvent UCSizeChanged()
	End Sub
	''' <summary>
	''' Does nothing for a null node or null ChildParams.
	''' </summary>
	Public Sub SetNode(ByVal iNode As WADcParameterInstance)
		If iNode Is Nothing Then Return
		Dim elColSub As WADcParameterInstance

		mXP = 0 : mYP = 0

		Dim eAltText As String = ""
		Dim eAltTextEl As String

		mCount = 0

		Dim sc As ArrayList = iNode.ChildParams
		If sc Is Nothing Then Return

		' check
		Dim iCountRet As Integer
		For Each elColSub In sc
			' First pass only counts and collects summary text; no controls exist yet.
			iCountRet = AddColumn(elColSub, mCount, True, eAltTextEl)
			If iCountRet > 0 Then
				If eAltText <> String.Empty Then eAltText &= ";"
				eAltText &= eAltTextEl
			End If
			mCount += iCountRet 'Colsub could be a comoposite control again! multiple columns

		Next
		mColumns = mCount
		If mColumns = 0 Then
			' After the loop elColSub holds the last child visited, or Nothing when the list was
			' empty or held only nulls; in that case the log text omits the debug string.
			Log.Push("$Composite collection, no columns ! " & If(elColSub Is Nothing, "", elColSub.DEBUGSTRING))
			Return
		End If

		' The limit is exclusive: a count equal to cCompositeMaxColsCompact still gets separate
		' editors.
		If mColumns > PSParameterSet.cCompositeMaxColsCompact Then
			' too many - just add the texts as additional info (or revert to BIR2 format)
            SetNodeAlternative(iNode, mCount, eAltText)
			Return
		End If

		' add the columns
		mCount = 0
		If sc Is Nothing Then Return
		For Each elColSub In sc
			mCount += AddColumn(elColSub, mCount, False, eAltTextEl)
		Next

		MyBase.Height = mYPMax
	End Sub

#Region " Resize Events"

	' must done because MS cannt handle propery control resizing, may be later
	Private Sub Control_resized(ByVal e As Object, ByVal u As System.EventArgs) Handles MyBase.Resize
		Dim nCtrlPrio As Control
		Dim lIndex As Integer = 0

		' Only child editors are repositioned. Controls holds them last added first, so the first
		' one found takes the rightmost slot. The label and the button are skipped and do not
		' advance the column index.
		For Each nCtrlPrio In MyBase.Controls
			If TypeOf nCtrlPrio Is IWADParameterUC Then
				Dim wadCtrlPrio As IWADParameterUC = CType(nCtrlPrio, IWADParameterUC)
				' With 3 columns of width 100, the first editor found gets Left 200, the second
				' 100 and the third 0.
				wadCtrlPrio.UC.Left = mXP + mColWidth * (mColumns - 1 - lIndex)
				wadCtrlPrio.UC.Width = mColWidth
				lIndex += 1
			End If
		Next
	End Sub

#End Region

#Region " Refresh Content of the whole PSElement Panel"

	''' <summary>
	''' Only child editors are refreshed; the summary label is not rebuilt.
	''' </summary>
	Friend Sub RefreshControl()
		Dim nCtrlPrio As Control


		For Each nCtrlPrio In MyBase.Controls
			If TypeOf nCtrlPrio Is IWADParameterUC Then
				CType(nCtrlPrio, IWADParameterUC).RefreshControl()
			End If
		Next
	End Sub

	Private Sub IWADParameterUC_RefreshControl() Implements IWADParameterUC.RefreshControl
		RefreshControl()
	End Sub

#End Region

#Region "detach Things"

	' destroy Window
	Friend Sub DetachNode()
		' Children are detached before the host drops its parameter and clears its controls; any
		' exception is logged and swallowed, so callers never see a failure.
		Try
			Dim nCtrlPrio As Control
			For Each nCtrlPrio In MyBase.Controls
				If TypeOf nCtrlPrio Is IWADParameterUC Then
					CType(nCtrlPrio, IWADParameterUC).DetachNode()
				End If

			Next
			mPSParameter = Nothing
			WADctlPropertiesPanel.ClearControlsRecursive(Me)

		Catch ex As Exception
			Log.Debug.Exception(ex, Nothing)

		End Try
	End Sub

    ' destroy Window
    Private Sub IWADParameterUC_DetachNode() Implements IWADParameterUC.DetachNode
        DetachNode()
    End Sub

#End Region


    Public Sub setNodeAgain(ByVal iNewWadParameterInstance As com.sap.bi.et.wad.WADServices.WADcParameterInstance) Implements com.sap.bi.et.wad.prop3.IWADParameterUC.setNodeAgain
        Log.Debug.Fail("NIY: setNodeAgain" & Me.GetType.Name, "")
    End Sub
#End Region
End Class
