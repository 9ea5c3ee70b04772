' Displays a composite parameter on one line by giving each child parameter its own editor
' control, placed side by side in equal columns. When there are more children than
' PSParameterSet.cCompositeMaxColsCompact, it shows a single summary label with a count and a
' button instead. SetNode first simulates the column pass to count the children and build the
' summary text, then either builds the columns or switches to the summary. Child update,
' explanation and size events are re-raised as this control's own events, and refresh, rebind and
' detach calls are passed down to the children.
Option Strict On
Option Explicit On 
Imports com.sap.bi.et.wad.WADServices
Imports com.sap.bi.et.wad.WADServices.WADPropertyGridColors


Imports com.sap.bi.et.wad.WADServices.PSParameterSet
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.wad.wadconst

Partial Friend Class ctlParameterCompositeLabelLine : Inherits UserControl : Implements IWADParameterUC
    Sub New()
        InitializeComponent()
    end sub
    ''' <summary>
    ''' Handed unchanged to every child control that AddColumn creates; -1 when the caller passes no
    ''' fixed width.
    ''' </summary>
    Private mFirstColWidthRec As Int32 = - 1 'may contain some fixed value to be applied always for first colwidth (i.e. label width for singlecolumn)
    Private Property mColWidth() As Int32
        Get
            ' Integer width per column plus one, so neighbouring columns overlap by one pixel:
            ' width 300 with 3 columns gives 101, with columns starting every 100 pixels. The
            ' setter ignores its value.
            Return (width \ mColumns) + 1
        End Get
        Set(ByVal Value As Int32)
        End Set
    End Property
    Sub New(byVal iParam as WADcParameterInstance , ByVal iX as Int32 , ByVal iY as Int32 , ByVal iWidth as Int32, iHeight as Int32 , Optional ByVal iFirstColWidth as integer = -1)
        InitializeComponent()
        Top = iY
        Left = iX
        Width = iWidth
        ' MyBase.Height is set directly because the Height property below is the fixed interface
        ' height.
        MyBase.Height = iHeight
        mFirstColWidthRec = iFirstColWidth
        ' Position and size are set before SetNode so the columns are laid out against the final
        ' width; the resize raised above only evaluates mColWidth for parameter child controls,
        ' and none exist yet while mColumns is still 0.
        setNode(iParam)
    end sub

    ''PSP UC Declarations
    Friend Event PostUpdate As IWADParameterUC.PostUpdateEventHandler Implements IWADParameterUC.PostUpdate
    Friend Event PriorUpdate As IWADParameterUC.PriorUpdateEventHandler Implements IWADParameterUC.PriorUpdate
    Friend Event DisplayParameterExplanation As IWADParameterUC.DisplayParameterExplanationEventHandler Implements IWADParameterUC.DisplayParameterExplanation
    Private mAttributeVal As IWADParameterUC

    Friend Event UCSizeChanged As IWADParameterUC.UCSizeChangedEventHandler Implements IWADParameterUC.UCSizeChanged
    Private mPSParameter As WADcParameterInstance


    Friend Sub EchoDisplayParameterExplanation(ByVal e As Object, ByVal args As IParameterExplanationEventArgs)
        ' Re-raised with Me as sender, so listeners see this composite rather than the child that
        ' raised it.
        RaiseEvent DisplayParameterExplanation(Me, args)
    end Sub
    private sub EchoPriorUpdate(ByVal e as Object, byVal args as IPUCUpdateChangeEventArgs) 
            RaiseEvent PriorUpdate(me, args)
    End sub
    Private Sub EchoPostUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs)
        RaiseEvent PostUpdate(Me, args)
    End Sub
    Private Sub EchoPriorUpdate2(ByVal e as Object, byVal eTag as object) 
        ' Wraps a raw sender and tag into update arguments; the casts throw if the sender is not a
        ' Control or the tag is not a WADcParameterInstance.
        RaiseEvent PriorUpdate(me, new IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
    End sub
    Private sub EchoPostUpdate2(byVal e as object , Byval eTag as object)
        RaiseEvent PostUpdate(me, new IPUCUpdateChangeEventArgs(Me, CType(e, Control), CType(eTag, WADcParameterInstance)))
    End sub

    Friend ReadOnly Property UC() As System.Windows.Forms.Control Implements IWADParameterUC.UC
        Get
            Return Me
        End Get
    End Property

    '' New ... Resize interface
    Property Height() As Int32 Implements IWADParameterUC.Height
        Get
            ' The reported height is always 16 regardless of MyBase.Height; together with
            ' CanYShrink returning False this keeps the line height fixed.
            Return 16
        End Get
        Set(ByVal Value As Int32)
            If value <> 16 Then Throw New ParameterSetResizeException("Height must be fixed" & Value.ToString) ' should not happen any time
        End Set
    End Property

    Property Width() As Int32 Implements IWADParameterUC.Width
        Get
            Return MyBase.Width
        End Get
        Set(ByVal Value As Int32)

            ' Changing the base width raises Resize, which lays the columns out again in
            ' Control_resized.
            MyBase.Width = value

        End Set
    End Property
    ReadOnly Property CanXShrink() As Boolean Implements IWADParameterUC.CanXShrink
        Get
            Return True
        End Get
    End Property
    ReadOnly Property CanYShrink() As Boolean Implements IWADParameterUC.CanYShrink
        Get
            Return False
        End Get
    End Property
    Sub ForceReSize(ByVal iWidth As Int32, iheight As Int32) Implements IWADParameterUC.ForceReSize

    End Sub
    Private Sub SetNodeAlternative(ByVal iel As WADcParameterInstance, ByVal iCount As Int32, ByVal iTexts As String)
        mPSParameter = iel
        MyBase.Height = 16

        ' Example: label A with three children gives "A (3) x=1 (X);y=2 (Y);z=3 (Z)"; the tooltip
        ' repeats this with LabelDescription in place of LabelText.
        ctlLabel.Text = mPSParameter.LabelText & " (" & iCount.ToString & ") " & iTexts
        ctlLabel.Visible = True
        btnMore.Visible = True


        ' The label spans the full control width because no columns are built in this mode.
        ctlLabel.Width = width
        MyBase.Height = 16
        PSParameterSet.ctlTooltip.SetToolTip(ctlLabel, mPSParameter.LabelDescription & " (" & iCount.ToString & ") " & iTexts)
    End Sub

    Dim mColumns As Int32 = 0
    Dim mYP As Int32 = 0
    Dim mXP As Int32 = 0
    Dim mYPMax As Int32 = 0
    Friend fIsSubDialog As Boolean = False ' to be set by caller - for R3Helpdialog
    Dim mCount As Int32 = 0



    '''' adds a column on child, returns if node was successfully added'''
    Private Function AddColumn(ByVal nd As WADcParameterInstance, ByVal iCount As Int32, ByVal iSimul As Boolean, ByRef eAltText As String) As Int32
        ' A missing child counts as zero columns, so it neither advances the column index nor
        ' appears in the summary text.
        If nd Is Nothing Then Return 0
        Dim c As IWADParameterUC
        If iSimul Then  'just change counter and texts
            ' Simulation only builds the summary entry name=value (label) and counts one column;
            ' no control is created.
            eAltText = nd.ParamName & "=" & nd.Value & " (" & nd.LabelText & ")"
            Return 1

        End If
        Dim yp As Int32 = mYP
        Dim w As Int32 = mColWidth
        ' Column iCount starts mColWidth - 1 pixels after each preceding column, e.g. 0, 100 and
        ' 200 for width 300 and three columns, matching the positions Control_resized uses.
        Dim xp As Int32 = mXP + ((mColWidth - 1) * (iCount))
        c = WADctlPropertiesTable.AddControl(Me, xp, yp, w, mFirstColWidthRec, nd, 1, True, True, True)
        '-- events will be reported while most resize events!
        AddHandler c.PriorUpdate, AddressOf EchoPriorUpdate
        ' Child events go through the Echo methods so the owner only needs to subscribe to this
        ' control.
        AddHandler c.PostUpdate, AddressOf EchoPostUpdate
        AddHandler c.DisplayParameterExplanation, AddressOf EchoDisplayParameterExplanation
        AddHandler c.UCSizeChanged, AddressOf Handle_UCSizeChanged
        ' Keeps the largest column top, which SetNode applies as the base height after building.
        mYPMax = System.Math.Max(mYPMax, yp)
        Return 1
    End Function

    Private Sub Handle_UCSizeChanged()
        RaiseEvent UCSizeChanged()
    End Sub

    Public Sub SetNode(ByVal iNode As WADcParameterInstance)
        If iNode Is Nothing Then Exit Sub
        mXP = 0 ' iX
        mYP = 0 ' iY
        Dim sTexts As String = ""
        mCount = 0
        Dim nd As WADcParameterInstance
        Dim ALTTEXT As String
        Dim lAddCount As Int32
        Dim fSimul As Boolean = True
        Dim lNodes As ArrayList = iNode.ChildParams
        If lNodes Is Nothing Then Exit Sub ' composite added without childs
        ' simulate process to derive appropriate settings and count of values
        For Each nd In lNodes
            lAddCount = AddColumn(nd, mCount, fSimul, ALTTEXT)
            If lAddCount > 0 Then
                ' Entries are joined with semicolons, with no leading separator.
                If sTexts <> String.Empty Then sTexts &= ";"
                sTexts &= ALTTEXT
            End If
            mCount += lAddCount
        Next
        mColumns = mCount 'avoid mcount as it is sometimes recalced
        ' Zero columns, for example when every child is Nothing, leaves the control without
        ' columns and logs the parameter.
        If mColumns = 0 Then
            Log.Push("$Composite collection, no columns ! " & iNode.DEBUGSTRING) '=BETATest, should never happen 
            Exit Sub
        End If
        ' Above the compact limit no columns are built: the label shows the summary and
        ' fIsSubDialog is set.
        If mColumns > PSParameterSet.cCompositeMaxColsCompact Then
            SetNodeAlternative(iNode, mCount, sTexts)
            fIsSubDialog = True
        Else

            ' The real pass restarts the count so each AddColumn call receives its zero-based
            ' column index from the running total.
            mCount = 0

            If Not lNodes Is Nothing Then
                For Each nd In lNodes
                    mCount += AddColumn(nd, mCount, False, ALTTEXT)
                Next
                btnMore.AccessibleName = WADR3Text.WADText("938", "Open custom dialog")
                MyBase.Height = mYPMax
            End If

        End If
    End Sub

    ' =========================================================================
    ' CONTROL RESIZED (RESRVED !!!)
    Private Sub Control_resized(ByVal e As Object, ByVal u As System.EventArgs) Handles MyBase.Resize


        Dim lUC As Control
        ' The index starts at Controls.Count - 3 and drops by one per parameter child, so the
        ' first child enumerated takes the rightmost position and later ones move left, matching
        ' the reversed order noted in setNodeAgain.
        Dim lIndex As Int32 = Me.Controls.Count - 3
        Dim c As IWADParameterUC
        Dim lExtraWidth As Int32 ' for the last columns we may add extra width as all columns should use the full width
        For Each lUC In Me.Controls
            If TypeOf lUC Is IWADParameterUC Then
                c = CType(lUC, IWADParameterUC)
                ' c can't be null as we have built the object before !!!!
                c.UC.Left = mXP + ((mColWidth - 1) * (lIndex))
                If lIndex = (Me.Controls.Count - 3) Then 'only for the last column!
                    ' The rightmost column absorbs the remainder of the integer division: width
                    ' 302 with 3 columns gives mColWidth 101 and extra 302 - 300 = 2, so that
                    ' column is 102 wide starting at 200 and ends at the right edge.
                    lExtraWidth = Me.Width - ((mColWidth - 1) * mColumns)
                    c.UC.Width = mColWidth + lExtraWidth - 1
                Else 'for all other columns only use the standard column width
                    ' Other columns keep mColWidth, overlapping the next column by one pixel.
                    c.UC.Width = mColWidth
                End If
                lIndex -= 1
            End If
        Next
    End Sub


    Friend Sub RefreshControl() Implements IWADParameterUC.RefreshControl
        Dim ctl As Control
        For Each ctl In Me.Controls
            If TypeOf ctl Is IWADParameterUC Then
                ' Each parameter child refreshes itself; other child controls are skipped.
                CType(ctl, IWADParameterUC).RefreshControl()
            End If
        Next
    End Sub

    Friend Sub setNodeAgain(ByVal iNewWPC As WADcParameterInstance) Implements IWADParameterUC.setNodeAgain
        mPSParameter = iNewWPC
        ' The columns were added last first, so the first child's column is at index mColumns - 1.
        Dim i As Int32 = mColumns - 1
        Dim nd As WADcParameterInstance
        For Each nd In iNewWPC.ChildParams
            ' Requires the new parameter to have the same children, in the same order, as the ones
            ' the columns were built from; only the control's type is checked, not which child it
            ' was bound to.
            If TypeOf (Me.Controls(i)) Is IWADParameterUC Then
                CType(Me.Controls(i), IWADParameterUC).setNodeAgain(nd)
            End If
            i -= 1
        Next

    End Sub

    Friend Sub DetachNode() Implements IWADParameterUC.DetachNode
        Try
            Dim ctl As Control
            For Each ctl In Me.Controls
                If TypeOf ctl Is IWADParameterUC Then
                    CType(ctl, IWADParameterUC).DetachNode()
                End If
            Next
            mPSParameter = Nothing
        Catch ex As Exception
            ' Any exception while detaching children is logged and swallowed, and mPSParameter
            ' stays set if a child throws before it is cleared.
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub
End Class
