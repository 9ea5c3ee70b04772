' A drop-down list that selects one parameter value from key/text rows, with a not-set marker
' "%NV%" and a mandatory marker "%NM%". It starts with a one-row list built from the parameter
' instance. The full list is loaded from WADF4HelpProvider only when the control is entered or
' dropped down, and it is reloaded on each such call for volatile parameters. OrgKey holds the
' last recorded key. Selection and text changes made while mInitializing is True only reset that
' baseline and the colors. User changes that move KeyText away from OrgKey are written back by
' RecordChange, between PriorUpdate and PostUpdate. SetValue and SetValueColor derive the unset
' state from KeyText and pick colors for mandatory, unset, changed, unchanged or unknown values.
Option Explicit On
Option Strict On

Imports com.sap.bi.et
Imports System.ComponentModel
Imports com.sap.bi.et.wad.WADServices
Imports com.sap.bi.et.wad.wadconst
Imports System.Windows.Forms
Imports System.Xml

Public Class WADctlTSDDListBox
    Inherits System.Windows.Forms.ComboBox
    Friend ChangeBCFont As Boolean = True
    Friend OrgText As String = WADR3Text.cDEFAULT
    Friend OrgKey As String = "%NV%"
    Private oOrgChecked As Boolean
    Private mDTVInitialized As Boolean = False : 'needed to initialize the list in a deferred way
    Private mActualizingRightNow As Boolean : 'needed to avoid that two threads refresh the list at the same time
    Private mDisplayMember As String
    ''' <summary>
    ''' Assigned at the end of the constructor. It feeds the volatility check and is used by
    ''' RecordChange to write selected values.
    ''' </summary>
    Private mPSParameter As WADcParameterInstance
    ''' <summary>
    ''' Raised around every programmatic change so both change handlers treat that change as
    ''' initialization. Callers save and restore the previous value, so a nested guard never clears
    ''' an outer one.
    ''' </summary>
    Friend mInitializing As Boolean = True
    Private oIndetermined As Boolean
    ''' <summary>
    ''' Binds the parameter instance and shows only a one-row list for its current value. The full
    ''' list is marked as not loaded so that InitializeDTV fetches it later.
    ''' </summary>
    Public WriteOnly Property Node() As WADcParameterInstance
        Set(ByVal value As WADcParameterInstance)
            Me.Tag = value
            mDTVInitialized = False
            Me.BeginUpdate()
            Dim b As Boolean = mInitializing
            mInitializing = True
            Me.DataSource = GetDefaultTrivialDTV(value)
            mInitializing = b
            Me.EndUpdate()
        End Set
    End Property

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        MyBase.OnEnter(e)
        Me.InitializeDTV()
    End Sub

    Protected Overrides Sub OnDropDown(ByVal e As System.EventArgs)
        MyBase.OnDropDown(e)
        ' Polls every 20 ms until a running InitializeDTV clears the busy flag, so the list is not
        ' filled a second time while it is loading.
        Do While mActualizingRightNow
            System.Threading.Thread.Sleep(20)
        Loop
        If Not mDTVInitialized Then
            Me.InitializeDTV()
        End If
    End Sub

    Public Sub InitializeDTV()
        mActualizingRightNow = True
        ' The Finally clears the busy flag even when loading throws, so OnDropDown stops waiting.
        Try
            Me.InitializeDTV(CType(Me.Tag, WADcParameterInstance))
            mDTVInitialized = True
        Finally
            mActualizingRightNow = False
        End Try
    End Sub
    Public Sub InitializeDTV(ByVal iValue As WADcParameterInstance)
        ' For a volatile parameter, the list is fetched anew on every call.
        If mPSParameter IsNot Nothing AndAlso mPSParameter.MDParam.isVolatile Then mDTVInitialized = False
        If mDTVInitialized Then Return 'this flag guarantees that the (potentially costly) initialization is done only once and only if it is used
        Dim lDTV As WADKeyValueSet
        Dim b As Boolean = mInitializing
        mInitializing = True
        Try
            lDTV = WADF4HelpProvider.getDtv(iValue)
        Finally
            mInitializing = b
        End Try
        Me.BeginUpdate()
        b = mInitializing
        mInitializing = True
        ' Replacing DataSource moves the selection. With mInitializing set, SelectedIndexChanged
        ' only resets OrgKey and the colors, and SetValueFromNode then reselects the node's value.
        Me.DataSource = lDTV
        mDTVInitialized = True
        Me.EndUpdate()
        SetValueFromNode(iValue)
        mInitializing = b
    End Sub

    Public ReadOnly Property KeyText() As String
        Get
            ' Returns the selected row's key when a row is selected, otherwise the raw displayed
            ' text.
            If Me.SelectedItem IsNot Nothing Then Return Me.GetCurrentDataRow.KeyValue
            Return MyBase.Text
        End Get
    End Property
    Overloads Property Text() As String
        Get
            If oIndetermined Then
                Return "%NV%"
            End If
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            ' Assigning "%NV%" only marks the control unset; the displayed text and selection stay
            ' as they are until SetValue or SetDefaultItem runs.
            If value = "%NV%" Then
                oIndetermined = True
            Else
                Dim b As Boolean = mInitializing
                mInitializing = True
                MyBase.Text = value
                mInitializing = b
            End If
        End Set
    End Property
    Public Sub New(ByVal ips As WADcParameterInstance, ByVal ictl As Control)
        MyBase.new()
        mInitializing = True
        Me.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
             Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.BackColor = System.Drawing.Color.Turquoise
        Me.Location = New System.Drawing.Point(-2, -3)
        Me.Name = "ctlTSDDListBox" + ips.ParamName + "_" + ips.getUniqueTreePosition
        Me.Size = New System.Drawing.Size(109, 20)
        Me.TabIndex = 9
        If ictl IsNot Nothing Then ictl.Controls.Add(Me)
        '
        'set initial value
        '
        OrgKey = ips.Value
        ' Setting Node fires SelectedIndexChanged under mInitializing, which overwrites OrgKey.
        ' The trivial list built here may also rewrite ips.Value (for example "??" becomes
        ' "%NV%"), so OrgKey is read again at the end.
        Me.Node = ips
        If ips.IsNotSet Then
            SetDefaultItem()
        Else
            SetInitialValue(ips.Value, ips.ValueText)
        End If
        mInitializing = False
        ' This first recolor runs with the change handlers live; the parameter instance is stored
        ' only afterwards.
        SetValue()
        mPSParameter = ips
        OrgKey = ips.Value
    End Sub
    ''' <summary>
    ''' Row index found by SetKey and reapplied in OnCreateControl; -1 means no index was found.
    ''' </summary>
    Private mSafeInitialIndex As Integer = -1
    ''' <summary>
    ''' Returns True after selecting the row whose KeyValue equals iKey. With no DataSource, the key
    ''' is shown as plain text and False is returned. An unmatched key also returns False and leaves
    ''' the selection unchanged.
    ''' </summary>
    Private Function SetKey(ByVal iKey As String) As Boolean
        Dim kv As WADKeyValue
        Dim index As Int32 = 0
        If DataSource Is Nothing Then
            Dim b As Boolean = mInitializing
            mInitializing = True
            Me.Text = iKey
            mInitializing = b
            Return False
        End If
        For Each kv In CType(DataSource, System.Collections.IList)
            If kv.KeyValue = iKey Then
                Dim b As Boolean = mInitializing
                mInitializing = True
                mSafeInitialIndex = index
                Me.SelectedItem = kv
                MyBase.Text = kv.Text
                mInitializing = b
                Return True
            End If
            index += 1
        Next
        Return False
    End Function
    Private Function IsKey(ByVal iKey As String) As Boolean
        ' Before the full list is loaded, every key counts as known, so no warning color is shown
        ' for a value that has not been checked yet.
        If Not mDTVInitialized Then Return True
        For Each kv As WADKeyValue In CType(DataSource, System.Collections.IList)
            If kv.KeyValue = iKey Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' An unknown key is shown as it is, with a tooltip of key and text: key "A1" with text "Alpha"
    ''' gives "A1 (Alpha)".
    ''' </summary>
    Private Sub SetInitialValue(ByVal iKey As String, ByVal iText As String)
        If SetKey(iKey) = False Then
            Dim b As Boolean = mInitializing
            mInitializing = True
            MyBase.Text = iKey
            mInitializing = b
            PSParameterSet.ctlTooltip.SetToolTip(Me, iKey & " (" & iText & ")")
        End If
        SetValue()
    End Sub
    Property Indetermined() As Boolean
        Get
            Return oIndetermined
        End Get
        Set(ByVal value As Boolean)
            oIndetermined = value
            ' Selecting the default row is deferred while initializing.
            If Not mInitializing AndAlso oIndetermined Then SetDefaultItem()
        End Set
    End Property
    Private ReadOnly Property IsArtificial() As Boolean
        Get
            If Me.SelectedItem Is Nothing Then Return False
            If Me.GetCurrentDataRow.mArtificial Then Return True
            Return False
        End Get
    End Property
    Private Function GetCurrentDataRow() As WADKeyValue
        Return CType(SelectedItem, WADKeyValue)
    End Function
    ''' <summary>
    ''' The control is unset when KeyText is "%NV%" or "%NM%". In that case the "%NV%" row is
    ''' selected, or row 0 when there is none, so DataSource must be a non-empty list. Otherwise the
    ''' colors compare KeyText with OrgKey, artificial or unknown keys get the warning fore color,
    ''' and the row matching KeyText is reselected.
    ''' </summary>
    Private Sub SetValue()
        oIndetermined = Me.KeyText = "%NV%" OrElse Me.KeyText = "%NM%"
        If oIndetermined Then
            If ChangeBCFont Then
                If Me.KeyText = "%NM%" Then
                    Me.BackColor = WADPropertyGridColors.cBGColorMandatory
                    Me.Font = WADPropertyGridColors.cFontMandatory
                    Me.ForeColor = WADPropertyGridColors.cFGColorMandatory
                Else
                    Me.BackColor = WADPropertyGridColors.cBGColorNotSet
                    Me.Font = WADPropertyGridColors.cFontNotSet
                    Me.ForeColor = WADPropertyGridColors.cFGColorNotSet
                End If

                Dim b As Boolean = mInitializing
                mInitializing = True
                Dim k As Common.BExControls.BExBCTwoColumnDD.IBExCBItemKeyText
                k = WADKeyValueSet.GetValueKey(CType(Me.DataSource, IList), "%NV%")
                If k Is Nothing Then
                    Me.SelectedItem = CType(Me.DataSource, IList).Item(0)
                Else
                    Me.SelectedItem = k
                End If
                mInitializing = b
            End If
        Else
            If ChangeBCFont Then
                If OrgKey <> Me.KeyText Then
                    Me.BackColor = WADPropertyGridColors.cBGColorDifferent
                    Me.ForeColor = WADPropertyGridColors.cFGColorDifferent
                    Me.Font = WADPropertyGridColors.cFontDifferent
                Else
                    Me.BackColor = WADPropertyGridColors.cBGColorSame
                    Me.ForeColor = WADPropertyGridColors.cFGColorSame
                    Me.Font = WADPropertyGridColors.cFontSame
                End If
            End If
            If IsArtificial Or Not IsKey(KeyText) Then Me.ForeColor = WADPropertyGridColors.cFGColorWarning
            Dim vk As Common.BExControls.BExBCTwoColumnDD.IBExCBItemKeyText = WADKeyValueSet.GetValueKey(CType(Me.DataSource, IList), Me.KeyText)
            Me.SelectedItem = vk
        End If
    End Sub
    ''' <summary>
    ''' Applies the same coloring as SetValue but leaves the selection alone, so SetDefaultItem can
    ''' call it right after choosing row 0.
    ''' </summary>
    Private Sub SetValueColor()
        oIndetermined = Me.KeyText = "%NV%" OrElse Me.KeyText = "%NM%"
        If oIndetermined Then
            If ChangeBCFont Then
                If Me.KeyText = "%NM%" Then
                    Me.BackColor = WADPropertyGridColors.cBGColorMandatory
                    Me.Font = WADPropertyGridColors.cFontMandatory
                    Me.ForeColor = WADPropertyGridColors.cFGColorMandatory
                Else
                    Me.BackColor = WADPropertyGridColors.cBGColorNotSet
                    Me.Font = WADPropertyGridColors.cFontNotSet
                    Me.ForeColor = WADPropertyGridColors.cFGColorNotSet
                End If
            End If
        Else
            If ChangeBCFont Then
                If OrgKey <> Me.KeyText Then
                    Me.BackColor = WADPropertyGridColors.cBGColorDifferent
                    Me.ForeColor = WADPropertyGridColors.cFGColorDifferent
                    Me.Font = WADPropertyGridColors.cFontDifferent
                Else
                    Me.BackColor = WADPropertyGridColors.cBGColorSame
                    Me.ForeColor = WADPropertyGridColors.cFGColorSame
                    Me.Font = WADPropertyGridColors.cFontSame
                End If
            End If

            If IsArtificial Or Not IsKey(KeyText) Then Me.ForeColor = WADPropertyGridColors.cFGColorWarning
        End If
    End Sub
    ''' <summary>
    ''' Toggles the value. An unset control returns to OrgText, and a set one moves to the default
    ''' row. SetValue then recomputes the unset flag from KeyText before the result is written to
    ''' the tag node.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        If oIndetermined Then
            oIndetermined = False
            Me.Text = Me.OrgText
        Else
            oIndetermined = True
            SetDefaultItem()
        End If
        SetValue()
        PSParameterSet.SetTagNode(Me, Me.Text, oIndetermined)
    End Sub
    ''' <summary>
    ''' Selects row 0 as the default under mInitializing, so neither change handler records the
    ''' change as a user edit.
    ''' </summary>
    Private Sub SetDefaultItem()
        If DataSource Is Nothing Then Return

        Dim b As Boolean = mInitializing
        mInitializing = True
        Try
            Me.SelectedItem = CType(Me.DataSource, IList).Item(0)
            If SelectedItem IsNot Nothing Then
                SetValueColor()
                Me.RefreshItem(0)
            End If
            Me.Select(0, 0)
        Catch ex As Exception
            ' Any exception is logged and swallowed, so the guard below is always restored.
            Common.appl.Log.Debug.Fail("WHY")
        End Try
        mInitializing = b
    End Sub
    Protected Sub On_TextChanged(ByVal es As Object, ByVal e As EventArgs) Handles Me.TextChanged
        If mInitializing Then Return
        ' When the full list is loaded but no row is selected, the text is matched exactly against
        ' the item texts. "%NV%" switches to the default row, and any other free text counts as a
        ' set value.
        If mDTVInitialized AndAlso SelectedItem Is Nothing Then
            If 0 <= FindStringExact(MyBase.Text) Then
                Dim b As Boolean = mInitializing
                mInitializing = True
                Me.SelectedIndex = FindStringExact(MyBase.Text)
                mInitializing = b
            ElseIf MyBase.Text = "%NV%" Then
                oIndetermined = True
                SetDefaultItem()
            Else
                oIndetermined = False
            End If
        End If
        ' Only a key that differs from the last recorded one is recolored and recorded.
        If Me.KeyText <> OrgKey Then
            SetValue()
            RecordChange()
        End If
    End Sub
    Protected Sub On_SelectedIndexChanged(ByVal es As Object, ByVal e As EventArgs) Handles Me.SelectedIndexChanged
        ' A programmatic selection becomes the new baseline, so it is never reported as a user
        ' change.
        If mInitializing Then
            OrgKey = Me.KeyText
            SetValue() 'adapt the color values
            Return
        End If
        If Me.KeyText <> OrgKey Then
            SetValue()
            RecordChange()
        End If
    End Sub
    Event PriorUpdate(ByVal e As Object, ByVal eTag As Object)
    Event PostUpdate(ByVal e As Object, ByVal eTag As Object)
    ''' <summary>
    ''' Does nothing when KeyText equals OrgKey. A selected row is written through mPSParameter as
    ''' key and text, with "%NV%" marking it unset, so the constructor must have finished. Free text
    ''' with no row goes to the tag node as a set value, and its text attribute is set when Tag is
    ''' an XmlElement. OrgKey is updated last so the same value is not recorded twice.
    ''' </summary>
    Sub RecordChange()
        If Me.KeyText = OrgKey Then Return
        RaiseEvent PriorUpdate(Me, Me.Tag)
        If Me.SelectedIndex >= 0 Then
            oIndetermined = Me.KeyText = "%NV%"
            mPSParameter.setValue(Me.KeyText, Me.Text)
        Else
            oIndetermined = False
            PSParameterSet.SetTagNode(Me, Me.KeyText, oIndetermined)
            Try : CType(Me.Tag, XmlElement).SetAttribute("text", Me.Text) : Catch ex As Exception : Common.appl.Log.Debug.Fail("WHY") : Common.appl.Log.Debug.Exception("$", ex) : End Try
        End If
        RaiseEvent PostUpdate(Me, Me.Tag)
        OrgKey = Me.KeyText
    End Sub
    ''' <summary>
    ''' Once the control is created, reapplies the index remembered by SetKey and recolors. This
    ''' runs under mInitializing, so only OrgKey and the colors follow the change.
    ''' </summary>
    Protected Overrides Sub OnCreateControl()
        Dim b As Boolean = mInitializing
        mInitializing = True
        MyBase.OnCreateControl()
        If mSafeInitialIndex <> -1 Then
            Me.SelectedIndex = mSafeInitialIndex
            SetValue()
        End If
        mInitializing = b
    End Sub
    ''' <summary>
    ''' Drops the current list and reloads it through InitializeDTV, which sets the busy flag.
    ''' </summary>
    Sub RefreshDTS()
        mDTVInitialized = False
        Dim b As Boolean = mInitializing
        mInitializing = True
        Me.DataSource = Nothing
        mInitializing = b
        InitializeDTV()
    End Sub
    Sub SetValueFromNodeAgain()
        'also called from the OC to update all controls if individual parameter names are changed
        If TypeOf (Me.Tag) Is WADcParameterInstance Then
            SetValueFromNode(CType(Me.Tag, WADcParameterInstance))
        Else
            SetValueFromNode(CType(Me.Tag, XmlElement))
        End If
    End Sub
    Private Sub SetValueFromNode(ByVal iNode As XmlElement)
        Dim b As Boolean = mInitializing
        mInitializing = True
        ' A value attribute of "%NV%" means unset; otherwise the value and text attributes are
        ' used as key and text.
        If iNode.GetAttribute("value") = "%NV%" Then
            SetDefaultItem()
        Else
            SetInitialValue(iNode.GetAttribute("value"), iNode.GetAttribute("text"))
        End If
        mInitializing = b
    End Sub
    Private Sub SetValueFromNode(ByVal iNode As WADcParameterInstance)
        Dim b As Boolean = mInitializing
        mInitializing = True
        If iNode.IsNotSet Then
            SetDefaultItem()
        Else
            SetInitialValue(iNode.Value, iNode.ValueText)
        End If
        mInitializing = b
    End Sub

#Region "Trivial DTV"
    ''' <summary>
    ''' Shared counter passed as the first Add argument for each trivial list. It wraps from near
    ''' Long.MaxValue to near Long.MinValue, so incrementing never overflows.
    ''' </summary>
    Shared smCnt As Int64
    Private Function GetDefaultTrivialDTV(ByVal iNode As WADcParameterInstance) As WADKeyValueSet
        Dim rDTV As WADKeyValueSet = New WADKeyValueSet("dummy", iNode.MDParam.isKeyValue)
        Dim ltxt As String
        Dim ldescr As String
        smCnt = smCnt + 1
        If smCnt > Long.MaxValue - 10 Then smCnt = Long.MinValue + 10
        Dim lcode As String = Common.BExGUID.GetGuid25()
        ltxt = iNode.ValueText
        ldescr = iNode.ValueDescription
        ' Markers are normalized on the node itself. "??" becomes "%NV%". Then "%NV%" on a
        ' mandatory parameter, or an existing "%NM%", becomes "%NM%" with the mandatory text. For
        ' example, "??" on a mandatory parameter ends up as "%NM%".
        If iNode.hasValue AndAlso iNode.Value = "??" Then
            iNode.Value = "%NV%" : ltxt = GlobalConst.cNOVALUEFixText : ldescr = GlobalConst.cNOVALUEFixText
        End If
        If iNode.hasValue AndAlso (iNode.Value = "%NV%" AndAlso iNode.MDParam.MANDATORY OrElse iNode.Value = "%NM%") Then
            iNode.Value = "%NM%" : ltxt = GlobalConst.cMANDATORYFixText : ldescr = GlobalConst.cMANDATORYFixText
        End If
        If ltxt = String.Empty AndAlso iNode.hasValue AndAlso iNode.Value <> "%NV%" AndAlso iNode.MDParam.F4TYPE = "LI" Then
            'we know the value for certain but we do not have the text => this can only happen if bc does not deliver the text 
            'while it promised it would be a list. In order to provide the text, we double-check whether we know it because
            'otherwise the value might be used in a different selection...
            Dim ls As WADKeyValue = WADF4HelpProvider.GetValueRow(iNode)
            ' When the value row is found, the single row takes that row's key, text, F4 type and
            ' artificial flag, and the list is returned early.
            If ls IsNot Nothing Then
                ls = rDTV.Add(smCnt, 1, "dummy", ls.KeyValue, ls.Text, "", True, Date.Now, ls.mF4Type, ls.mArtificial)
                rDTV.EndInit()
                Return rDTV
            End If
        End If
        ' Otherwise the single row uses the node's value, text and description, with a fresh GUID
        ' as its code.
        rDTV.Add(smCnt, 1, lcode, iNode.Value, ltxt, ldescr, True, Date.Now, "", True)
        rDTV.EndInit()
        Return rDTV
    End Function
#End Region
End Class
