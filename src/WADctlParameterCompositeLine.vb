' Shows a composite parameter's child parameters side by side as one row of columns, inside a user
' control that implements IWADParameterUC. SetNode first does a dry run over the children to count
' the visible ones and build a summary text. It then either builds one child control per column
' or, when there are more columns than PSParameterSet.cCompositeMaxColsCompact, shows a label and
' a button that opens a popup dialog instead. Update, explanation and size events from the child
' controls are raised again with this control as sender. Column positions and widths come from
' mColWidth, which depends on the mColumns value set by SetNode, and they are recomputed on every
' resize.
Imports com.sap.bi.et.wad.WADServices
Imports com.sap.bi.et.common.appl

Public Class WADctlParameterCompositeLine
	Implements IWADParameterUC

#Region " Windows Form Designer generated code "

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	'Overloaded constructor for calculated sizes.
	Public Sub New(ByVal iParam As WADcParameterInstance, _
				   ByVal iX As Integer, ByVal iY As Integer, _
				   ByVal iWidth As Integer, ByVal iHeight As Integer, _
				   Optional ByVal iFirstColWidth As Integer = -1)
		InitializeComponent()

		' Position and size are set before SetNode because AddColumn derives column widths from
		' Me.Width. MyBase.Height is used because this class's Height setter rejects any value
		' other than 16.
		Me.Top = iY
		Me.Left = iX
		Me.Width = iWidth
		MyBase.Height = iHeight
		Me.mFirstColWidthRec = iFirstColWidth

		SetNode(iParam)
	End Sub

#End Region

	''' <summary>
	''' Passed unchanged to WADctlPropertiesTable.AddControl for every column; -1 is the default
	''' when the caller gives none.
	''' </summary>
	Private mFirstColWidthRec As Integer = -1

	''' <summary>
	''' Number of visible columns, set by SetNode and used as the divisor in mColWidth.
	''' </summary>
	Private mColumns As Integer = 0

	''' <summary>
	''' Width of one column: the control width divided by the column count with integer division,
	''' plus one. Example: Width 300 with 3 columns gives 101, and columns are placed 100 apart, so
	''' neighbours overlap by one pixel. The setter ignores its value.
	''' </summary>
	Private Property mColWidth() As Integer
		Get
			Return Me.Width \ mColumns + 1
		End Get
		Set(ByVal Value As Integer)
		End Set
	End Property

#Region "Events"

	Friend Event PostUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs) Implements IWADParameterUC.PostUpdate
	Friend Event PriorUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs) Implements IWADParameterUC.PriorUpdate
	Friend Event DisplayParameterExplanation(ByVal e As Object, ByVal args As IParameterExplanationEventArgs) Implements IWADParameterUC.DisplayParameterExplanation
	Private mAttributeVal As IWADParameterUC

	''' <summary>
	''' The Echo handlers raise a child's event again with this control as sender, so listeners only
	''' need to subscribe to the composite.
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

	Private Sub EchoPriorUpdate2(ByVal e As Object, ByVal eTag As Object)
		RaiseEvent PriorUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
	End Sub
	Private Sub EchoPostUpdate2(ByVal e As Object, ByVal eTag As Object)
		RaiseEvent PostUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
	End Sub

	Friend ReadOnly Property UC As System.Windows.Forms.Control Implements IWADParameterUC.UC
		Get
			Return Me
		End Get
	End Property

	Friend Event UCSizeChanged() Implements IWADParameterUC.UCSizeChanged

#End Region 'Events


#Region "General"

	''' <summary>
	''' The reported height is fixed at 16 whatever the real height is. Setting any other value
	''' throws, so code that must size the control goes through MyBase.Height.
	''' </summary>
	Public Property Height() As Integer Implements IWADParameterUC.Height
		Get
			Return 16
		End Get
		Set(ByVal Value As Integer)
			If Value <> 16 Then Throw New ParameterSetResizeException("Height must be fixed" & Value.ToString)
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

	''' <summary>provide information illiciting the width of this component is to be shrunk if necessary</summary>
	''' <remarks>result always true as the component shall use all space available. I.e. shrink first</remarks>
	Public ReadOnly Property CanXShrink() As Boolean Implements IWADParameterUC.CanXShrink
		Get
			Return True
		End Get
	End Property

	''' <summary>provide information illiciting the height of this component is to be shrunk if necessary</summary>
	''' <remarks>result always false as the height of this component is fixed</remarks>
	Public ReadOnly Property CanYShrink() As Boolean Implements IWADParameterUC.CanYShrink
		Get
			Return False
		End Get
	End Property

	Public Sub ForceReSize(ByVal iWidth As Integer, ByVal iheight As Integer) Implements IWADParameterUC.ForceReSize

	End Sub

	''' <summary>
	''' Compact form used when there are too many columns. One 16-pixel label shows the label text,
	''' the column count and the semicolon-separated name=value summaries, and the button becomes
	''' visible for editing in a dialog. The tooltip repeats this with the description.
	''' </summary>
	Private Sub SetNodeAlternative(ByVal iel As WADcParameterInstance, ByVal iCount As Integer, ByVal iTexts As String)

		mPSParameter = iel
		MyBase.Height = 16
		ctlLabel.Text = mPSParameter.LabelText & " (" & iCount.ToString & ") " & iTexts
		ctlLabel.Visible = True
		btnMore.Visible = True
		ctlLabel.Width = Me.Width
		MyBase.Height = 16

		PSParameterSet.ctlTooltip.SetToolTip(ctlLabel, mPSParameter.LabelDescription & " (" & iCount.ToString & ") " & iTexts)

	End Sub

#End Region 'General

#Region "Node Handling"

	Private mYP As Integer = 0
	Private mXP As Integer = 0
	Private mYPMax As Integer = 0				' Maximum Y-Pos of columns

	''' <summary>
	''' Returns the number of columns the child takes, 0 or 1; the caller adds it to its running
	''' count, which is also the next column index. Null children take no column, and neither do
	''' hidden ones unless the UnhideHidden setting is on. In simulation mode only eAltText is
	''' filled and no control is made; otherwise a control is created and its events are chained to
	''' this one.
	''' </summary>
	Private Function AddColumn(ByVal nd As WADcParameterInstance, ByVal iCount As Integer, _
						   ByVal iSimul As Boolean, _
						   ByRef eAltText As String, ByVal iLevel As Integer) As Integer
		Dim uc As IWADParameterUC
		Dim y As Integer
		Dim w As Integer
		Dim x As Integer

		If nd Is Nothing Then Return 0

		If nd.isHidden AndAlso Not wadconst.PubSettings.AppSettings.UnhideHidden Then
			Return 0
		End If

		If iSimul Then
			eAltText = nd.ParamName & "=" & nd.Value & " (" & nd.LabelText & ")"
			Return 1
		End If

		y = mYP
		w = mColWidth
		' Columns step by mColWidth - 1, the same placement Control_resized uses.
		x = mXP + (mColWidth - 1) * iCount

		uc = WADctlPropertiesTable.AddControl(Me, x, y, w, mFirstColWidthRec, nd, iLevel, True, True, False)

		AddHandler uc.PriorUpdate, AddressOf EchoPriorUpdate
		AddHandler uc.PostUpdate, AddressOf EchoPostUpdate
		AddHandler uc.DisplayParameterExplanation, AddressOf EchoDisplayParameterExplanation

		AddHandler uc.UCSizeChanged, AddressOf Handle_UCSizeChanged

		' Tracks the largest top position seen; SetNode applies it as the final height.
		mYPMax = Math.Max(mYPMax, y)

		Return 1
	End Function

	Private Sub Handle_UCSizeChanged()
		RaiseEvent UCSizeChanged()
	End Sub


	Public Sub SetNode(ByVal iNode As WADcParameterInstance)
		Dim nd As WADcParameterInstance
		Dim ncols As ArrayList
		Dim addedCount As Integer
		Dim lAltTexts As String = ""
		Dim lAltText As String

		' ---------Set result pointers -------
		If iNode Is Nothing Then Exit Sub
		' ----------- reset position -----------
		mXP = 0
		mYP = 0

		mCount = 0

		ncols = iNode.ChildParams
		If ncols Is Nothing Then Exit Sub

		' First pass is a dry run: it counts the visible columns and joins their summaries with
		' ';' without creating any control.
		For Each nd In ncols
			addedCount = Me.AddColumn(nd, mCount, True, lAltText, 1)
			If addedCount > 0 Then
				If lAltTexts <> String.Empty Then
					lAltTexts &= ";"
				End If
				lAltTexts &= lAltText
			End If
			mCount += addedCount
		Next
		mColumns = mCount
		If mColumns = 0 Then
			' After the loop nd holds the last child visited, or Nothing if the list was empty, so
			' the log names the last entry when there is one.
			If nd IsNot Nothing Then
				Log.Push("$Composite collection, no columns ! " & nd.DEBUGSTRING)
			Else
				Log.Push("$Composite collection, no columns ! ")
			End If
			Exit Sub
		End If

		If mColumns > PSParameterSet.cCompositeMaxColsCompact Then
			SetNodeAlternative(iNode, mCount, lAltTexts)
			Exit Sub
		End If
		' Second pass creates the controls. mCount restarts at zero so it serves as the column
		' index, and because this pass skips the same children as the dry run, the indices run
		' from 0 to mColumns - 1.
		mCount = 0
		If ncols Is Nothing Then Exit Sub
		For Each nd In ncols
			mCount += Me.AddColumn(nd, mCount, False, lAltText, 1)
		Next

		btnMore.AccessibleName = wadconst.WADR3Text.WADText("938", "Open custom dialog") '   "Open custom dialog"

		MyBase.Height = mYPMax

	End Sub

#End Region 'Node Handling


#Region "Resize"

	''' <summary>make sure all columns are correctly shown at all times. The last column shall shrink first</summary>
	''' <param name="e"></param>
	''' <param name="u"></param>
	''' <remarks></remarks>
	Private Sub Control_resized(ByVal e As Object, ByVal u As System.EventArgs) Handles Me.Resize
		Dim ctl As Control
		' j starts at Controls.Count - 3, which assumes exactly two children besides the parameter
		' controls (the label and the button). With N columns it equals N - 1, the last column
		' index, and slots are assigned downward from there in Controls order.
		Dim j As Integer = Me.Controls.Count - 3

		' ----------------- only first row (actual proxy has some controls (label, button) ----
		Dim mCtrl1 As IWADParameterUC

		For Each ctl In Me.Controls
			If TypeOf ctl Is IWADParameterUC Then    ' this is for the iteration below hard to read...
				mCtrl1 = CType(ctl, IWADParameterUC)
				mCtrl1.UC.Left = mXP + (mColWidth - 1) * j

				' The first parameter control found takes the rightmost slot and absorbs the
				' leftover width, so the row ends at the right edge. Example: Width 302 with 3
				' columns gives mColWidth 101 and dw = 302 - 100*3 = 2, so this control is 102
				' wide at Left 200 and ends at 302.
				If j = Me.Controls.Count - 3 Then
					Dim dw As Integer = Me.Width - (mColWidth - 1) * Me.mColumns
					mCtrl1.UC.Width = mColWidth + dw - 1
				Else
					mCtrl1.UC.Width = mColWidth
				End If
				j -= 1

			End If

		Next

	End Sub

#End Region 'Resize

#Region "IWADParameterUC  Implementation"

	Friend Sub RefreshControl() Implements IWADParameterUC.RefreshControl
		Dim ctl As Control

		' Refresh is passed on to each child parameter control; the label and the button are
		' skipped.
		For Each ctl In Controls
			If TypeOf ctl Is IWADParameterUC Then
				CType(ctl, IWADParameterUC).RefreshControl()
			End If
		Next
	End Sub
	Friend Sub DetachNode() Implements IWADParameterUC.DetachNode
		Try
			mPSParameter = Nothing
		Catch ex As Exception
			com.sap.bi.et.common.appl.Log.Debug.Exception(ex, Nothing)
		End Try
	End Sub

	Public Sub setNodeAgain(ByVal iNewWadParameterInstance As WADcParameterInstance) Implements IWADParameterUC.setNodeAgain
		Log.Debug.Fail("NIY: setNodeAgain" + Me.GetType.Name, "")
		Exit Sub
	End Sub

#End Region 'IWADParameterUC  Implementation

	Private mPSParameter As WADcParameterInstance

	Private mCount As Integer = 0

	''' <summary>
	''' Opens the popup editor on the same composite parameter. Its PriorUpdate is forwarded only
	''' while the dialog is shown; the handler is removed and the node detached before Dispose, so
	''' the disposed dialog no longer raises events into this control.
	''' </summary>
	Private Sub btnMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMore.Click
		Dim dlg As New WADdlgParameterPopup
		dlg.SetNode(mPSParameter, False)
		AddHandler CType(dlg, IWADParameterUC).PriorUpdate, AddressOf EchoPriorUpdate

		' function which handles the dialog depending on the WAD mode set (Browser dependent!)
		com.sap.bi.et.wad.wadconst.WADDialogStarter.ShowDialog(CType(dlg, System.Windows.Forms.Form), Nothing, Nothing, Nothing)


		RemoveHandler CType(dlg, IWADParameterUC).PriorUpdate, AddressOf EchoPriorUpdate
		dlg.DetachNode()

		dlg.Dispose()
		dlg = Nothing
	End Sub
End Class
