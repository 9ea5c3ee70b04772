' Wraps a two-column detached dropdown around one parameter instance so the user can pick its
' value. The constructor seeds the list with a one-row placeholder set built from the parameter's
' current value. The full value-help set is fetched only when the control first gets focus or the
' mouse enters it, through InitializeDTV, and the selection is then restored from the parameter.
' Selection changes flow through On_TextChanged to SetValue, which recolors the control against
' OrgKey, and to RecordChange, which writes the key back to the parameter unless explicit commit
' is on. Many steps save, set and restore mInitializing so that programmatic updates do not
' re-enter this change path.
Option Strict Off
Option Explicit On 

Imports com.sap.bi.et.wad.wadconst
Imports com.sap.bi.et.wad.wadconst.GlobalConst.KeyShortCuts
Imports com.sap.bi.et.wad.WADServices
Imports com.sap.bi.et.wad.WADServices.WADPropertyGridColors
Imports System.Xml
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.BExControls
Imports com.sap.bi.et.common.BExControls.BExBCTwoColumnDD

''' <summary>
'''  Description of The 2 column dropdown
''' </summary>
Public Class WADctlTSDDComboBox
    Inherits BExBCTwoColumnDD.BExBCTwoColumnDetachedDropDown

#Region "declarations controls controls"

    ''' <summary>
    ''' When False, the color methods skip all back color and font changes, but still apply the
    ''' warning fore color for keys missing from the loaded list.
    ''' </summary>
    Friend ChangeBCFont As Boolean = True
    ''' <summary>
    ''' Text restored by a double click that clears the indetermined state; this class assigns it
    ''' nothing beyond this default.
    ''' </summary>
    Friend OrgText As String = WADR3Text.cDEFAULT
    ''' <summary>
    ''' Last committed key. It is compared with KeyText to choose the 'different' or 'same' colors
    ''' and to decide whether RecordChange has anything to write; PerformRecordChange advances it.
    ''' </summary>
    Friend OrgKey As String = "%NV%"
    Private oOrgChecked As Boolean
    ''' <summary>
    ''' True once the full value-help set is loaded. While False, IsKey accepts every key, and
    ''' volatile parameters reset it on each InitializeDTV call.
    ''' </summary>
    Private mDTVInitialized As Boolean = False
    ''' <summary>
    ''' Result code copied from the last WADKeyValueSet given to SetDataSource; it is read only
    ''' through isUnavailableResultSet.
    ''' </summary>
    Private mResultSubrc As Integer
    Private mResultMessages As String
    ''' <summary>
    ''' Re-entry guards shared by OnEnter and OnMouseEnter, so a load started by one event does not
    ''' start a second one.
    ''' </summary>
    Private mInDropdown As Boolean = False
    Private mLoading As Boolean = False
    Friend Event TSDDGotFocus(ByVal Sender As Object, ByVal e As System.EventArgs)
    Private mPSParameter As WADcParameterInstance
    Public Shared si As Integer = 0
    ''' <summary>
    ''' While True, On_TextChanged ignores selection changes and SetValue does not take focus; it
    ''' starts True so that construction does not count as a user edit.
    ''' </summary>
    Friend mInitializing As Boolean = True
    ''' <summary>
    ''' True when the current value is the '%NV%' or '%NM%' marker; the Text getter then reports
    ''' '%NV%' instead of the shown text.
    ''' </summary>
    Private oIndetermined As Boolean
#End Region

    ''' <summary>
    ''' Automatic writes each changed key to the parameter at once; ExplicitCommit holds changes
    ''' until CommitValue is called.
    ''' </summary>
    Enum EnumCommitMode
        [Automatic]                 ' Default
        ExplicitCommit
    End Enum
    Public CommitMode As EnumCommitMode = EnumCommitMode.Automatic

    ''' <summary>
    ''' Forces a write of the current key even in explicit mode by switching to Automatic only for
    ''' the duration of PerformRecordChange, then restoring the caller's mode. Unlike RecordChange,
    ''' it does not skip a key equal to OrgKey.
    ''' </summary>
    Public Sub CommitValue()
        Dim lOrigMode = CommitMode
        CommitMode = EnumCommitMode.Automatic
        PerformRecordChange()
        CommitMode = lOrigMode
    End Sub
    ''' <summary>
    ''' Binds the control to a parameter: stores it in Tag, marks the full list as not loaded and
    ''' installs the placeholder set, so the real value help is fetched later on entry.
    ''' </summary>
    Public WriteOnly Property Node() As WADcParameterInstance
        Set(ByVal value As WADcParameterInstance)
            Tag = value
            mDTVInitialized = False
            BeginUpdate()
            Dim lInit As Boolean = mInitializing
            mInitializing = True
            SetDataSource(GetDefaultTrivialDTV(value), True)
            ' Non-list F4 types allow free typing in expert mode. List types allow it only when
            ' the value help is unavailable; otherwise the user must pick from the list.
            If value.MDParam.F4TYPE <> "LI" AndAlso PubSettings.AppSettings.ExpertMode Then
                DropDownStyle = ComboBoxStyle.DropDown
            Else    ' List
                If isUnavailableResultSet() Then  'Free Text / Unavailability of Value Help (display is not possible)
                    DropDownStyle = ComboBoxStyle.DropDown
                Else
                    DropDownStyle = ComboBoxStyle.DropDownList
                End If
            End If
            mInitializing = lInit
            EndUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Either bit 128 or bit 64 of the result code counts as unavailable. For example, a code of
    ''' 192 or 64 returns True, while 32 or 0 returns False.
    ''' </summary>
    Private Function isUnavailableResultSet() As Boolean
        If (mResultSubrc And 128) <> 0 OrElse (mResultSubrc And 64) <> 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' With iInit, the set is bound directly and no message is shown. Otherwise, parameters with
    ''' history or with unavailable value help go through the history-enabled binding, and an empty
    ''' result shows an information box in both branches.
    ''' </summary>
    Private Sub SetDataSource(ByVal iDatasource As IList, ByVal iInit As Boolean)
        ' Only a WADKeyValueSet carries a result code and messages; any other list keeps the
        ' previous values.
        If TypeOf iDatasource Is WADKeyValueSet Then
            mResultSubrc = CType(iDatasource, WADKeyValueSet).ResultSubrc
            mResultMessages = CType(iDatasource, WADKeyValueSet).ResultMessages
        End If
        If iInit Then
            DataSource = iDatasource
        Else
            If mPSParameter.MDParam.hasHistory Or isUnavailableResultSet() Then
                SetDataSourceWithHistoryOn("WAD", mPSParameter.ParamName, iDatasource, True)
                If Me.DataSource.Count <= 0 Then
                    Message.MsgBox(WADR3Text.WADText("838", "Value Help is not available for this parameter"), MsgBoxStyle.Information, Nothing)
                End If
            Else
                DataSource = iDatasource
                If Me.DataSource.Count <= 0 Then
                    Message.MsgBox(WADR3Text.WADText("838", "Value Help is not available for this parameter"), MsgBoxStyle.Information, Nothing)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the full value help the first time the control gets focus, then raises TSDDGotFocus.
    ''' mLoading blocks a nested enter raised while the base handler or the load is still running.
    ''' </summary>
    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        If mLoading Then Exit Sub
        mLoading = True
        MyBase.OnEnter(e)
        If mInDropdown Then Exit Sub
        mInDropdown = True
        InitializeDTV()
        mInDropdown = False
        RaiseEvent TSDDGotFocus(Me, New System.EventArgs())
        mLoading = False
    End Sub

    ''' <summary>
    ''' Runs the same lazy load as OnEnter when the mouse moves over the control, so the list is
    ''' ready before it is opened.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        If mLoading Then Exit Sub
        mLoading = True

        MyBase.OnMouseEnter(e)
        If mInDropdown Then Exit Sub
        mInDropdown = True
        InitializeDTV()
        mInDropdown = False
        RaiseEvent TSDDGotFocus(Me, New System.EventArgs())
        mLoading = False
    End Sub
    ''' <summary>
    ''' Shows the loading label over the control while the value help is fetched. Any exception is
    ''' logged and the label hidden, so the error does not reach the caller.
    ''' </summary>
    Public Sub InitializeDTV()
        Try
            lblLoading.Visible = True
            InitializeDTV(CType(Tag, WADcParameterInstance))
            mDTVInitialized = True
            lblLoading.Visible = False
        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
            lblLoading.Visible = False
        End Try
    End Sub
    Public Sub InitializeDTV(ByVal iValue As WADcParameterInstance)
        ' Volatile parameters reload on every call; all others load once, until RefreshDTS or the
        ' Node setter clears the flag.
        If Not mPSParameter Is Nothing AndAlso mPSParameter.MDParam.isVolatile Then mDTVInitialized = False
        If mDTVInitialized Then Exit Sub
        Dim Initializing As Boolean = mInitializing
        mInitializing = True
        ' Read the DTV
        Dim lDTV As WADKeyValueSet
        ' The Finally block restores mInitializing even if the fetch throws, so a failed load does
        ' not leave change handling suppressed.
        Try
            lDTV = WADF4HelpProvider.getDtv(iValue)
        Finally
            mInitializing = Initializing
        End Try
        Initializing = mInitializing
        mInitializing = True
        ' Bound with iInit False, so an empty set shows the 'not available' message.
        SetDataSource(lDTV, False)
        mDTVInitialized = True
        If mPSParameter.MDParam.F4TYPE <> "LI" AndAlso PubSettings.AppSettings.ExpertMode Then
            Me.DropDownStyle = ComboBoxStyle.DropDown
        Else
            ' An empty list also opens free text here, unlike the Node setter, which checks only
            ' the result code.
            If isUnavailableResultSet() Or (lDTV.Count = 0) Then  'Free Text / Unavailability of Value Help (display is not possible)
                DropDownStyle = ComboBoxStyle.DropDown
            Else
                DropDownStyle = ComboBoxStyle.DropDownList
            End If
        End If
        EndUpdate()

        ' And set correct entry in cb
        SetValueFromNode(iValue)
        mInitializing = Initializing
        Text = iValue.Value
        ' Writes the reselected key back to the parameter and moves OrgKey to it, so later
        ' comparisons start from the loaded state.
        PerformRecordChange()
    End Sub

    Public ReadOnly Property KeyText() As String
        Get
            Return Key
        End Get
    End Property

    ''' <summary>
    ''' Shadows the base Text. While indetermined, the getter reports '%NV%'. Setting '%NV%' only
    ''' flags the control as indetermined and leaves the shown text unchanged; any other value is
    ''' set under mInitializing, so it does not count as a user change.
    ''' </summary>
    Public Shadows Property Text() As String
        Get
            If oIndetermined Then
                Return "%NV%"
            Else
                Return MyBase.Text
            End If
        End Get
        Set(ByVal value As String)
            If value = "%NV%" Then
                oIndetermined = True
            Else
                Dim linit As Boolean = mInitializing
                mInitializing = True
                MyBase.Text = value
                mInitializing = linit
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds the control for one parameter and adds it to ictl's controls when ictl is given. With
    ''' text display style none, the dropdown returns its key as the text. The Node setter installs
    ''' the placeholder set before the initial colors are applied, and mInitializing is cleared only
    ''' at the end.
    ''' </summary>
    Public Sub New(ByVal ips As WADcParameterInstance, ByVal ictl As Control)
        MyBase.New()
        InitializeLoadingLabel()

        mInitializing = True

        Me.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.DropDownStyle = ComboBoxStyle.DropDownList
        Me.Font = New System.Drawing.Font(GlobalConst.Fonts.EnhancedFontFamily, 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(177, Byte))
        Me.BackColor = System.Drawing.Color.Turquoise
        Me.Location = New System.Drawing.Point(-2, -3)
        ' Combines the parameter name with its tree position, so two controls for the same
        ' parameter at different positions get distinct names.
        Me.Name = "ctlTSDDComboBox" + ips.ParamName + "_" + ips.getUniqueTreePosition
        Me.Size = New System.Drawing.Size(109, 20)
        Me.TabIndex = 9
        If Not ictl Is Nothing Then
            ictl.Controls.Add(Me)
        End If
        OrgKey = ips.Value
        mPSParameter = ips

        If ips.MDParam.TextDisplayStyle = WADcMDParam.EnumTextDisplayStyle.none Then
            DDKeyValueMode = BExBCTwoColumnDropDown.EnumDDKeyValueMode.Key2ReturnModeText
        Else
            DDKeyValueMode = BExBCTwoColumnDropDown.EnumDDKeyValueMode.normal
        End If
        Node = ips
        SetColorByValueInitial(ips.Value)
        mInitializing = False
        ' Set again after the Node setter, because the placeholder set may have rewritten the
        ' parameter's value. For example, a mandatory parameter holding '%NV%' leaves OrgKey as
        ' '%NM%'.
        mPSParameter = ips
        OrgKey = ips.Value
    End Sub

    ''' <summary>
    ''' Reports whether a key is in the loaded list. Before the full list is loaded, or when it is
    ''' empty, every key is accepted, so no warning color is shown.
    ''' </summary>
    Private Function IsKey(ByVal iKey As String) As Boolean
        If Not mDTVInitialized Then Return True
        If DataSource.Count = 0 Then Return True
        For Each lval As IBExCBItemKeyText In DataSource
            If lval.getKey = iKey Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Selects the key together with its text, then recolors through SetValue.
    ''' </summary>
    Private Sub SetInitialValue(ByVal iKey As String, ByVal iText As String)
        SetKeyValue(iKey, iText)
        SetValue()
    End Sub

    ''' <summary>
    ''' Setting True outside initialization also selects the '%NV%' entry; setting False changes
    ''' only the flag.
    ''' </summary>
    Public Property Indetermined() As Boolean
        Get
            Return oIndetermined
        End Get
        Set(ByVal value As Boolean)
            oIndetermined = value
            If Not mInitializing AndAlso oIndetermined Then
                SetDefaultItem()
            End If
        End Set
    End Property

    ''' <summary>
    ''' If DropDownStyle=Simple a special entry is put to DTS which is not to be displayed
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Private ReadOnly Property IsArtificial() As Boolean
        Get
            Dim lKeyValue = GetCurrentDataRow()
            If TypeOf lKeyValue Is WADKeyValue AndAlso CType(lKeyValue, WADKeyValue).mArtificial Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Looks up the row whose key matches the current Key; returns Nothing when no data source is
    ''' bound.
    ''' </summary>
    Private Function GetCurrentDataRow() As IBExCBItemKeyText
        Dim lkey = Key
        If DataSource Is Nothing Then Return Nothing
        Dim lRetValue As Object = BExBCTwoColumnDD.BExHistoryEnabledSet.IListGetKeyEntry(DataSource, lkey)
        Return lRetValue
    End Function

    ''' <summary>
    ''' Checks the value of the cb and sets the according font ctl value (only if ctl value is not set)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetColorByValue()
        oIndetermined = (KeyText = "%NV%" OrElse KeyText = "%NM%")
        If oIndetermined Then
            If ChangeBCFont Then
                If KeyText = "%NM%" Then
                    Me.BackColor = cBGColorMandatory
                    Me.Font = cFontMandatory
                    Me.ForeColor = cFGColorMandatory
                Else
                    Me.BackColor = cBGColorNotSet
                    Me.Font = cFontNotSet
                    Me.ForeColor = cFGColorNotSet
                End If

            End If

        Else
            If ChangeBCFont Then
                If OrgKey <> KeyText Then
                    Me.BackColor = cBGColorDifferent
                    Me.ForeColor = cFGColorDifferent
                    Me.Font = cFontDifferent
                Else
                    Me.BackColor = cBGColorSame
                    Me.ForeColor = cFGColorSame
                    Me.Font = cFontSame
                End If
            End If
            Dim Found As Boolean = IsKey(KeyText)
            If Not Found Then Me.ForeColor = cFGColorWarning
        End If
    End Sub

    ''' <summary>
    ''' Checks the value of the cb and sets the according font ctl value (only if ctl value is not set)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetColorByValueInitial(ByVal iValue As String)
        ' Applies the initial styling from a raw value. Unlike SetValue it never compares with
        ' OrgKey, so a fresh control with a real value always shows the 'same' colors.
        oIndetermined = (iValue = "%NV%" OrElse iValue = "%NM%")
        If oIndetermined Then
            If ChangeBCFont Then
                If iValue = "%NM%" Then
                    Me.BackColor = cBGColorMandatory
                    Me.Font = cFontMandatory
                    Me.ForeColor = cFGColorMandatory
                Else
                    Me.BackColor = cBGColorNotSet
                    Me.Font = cFontNotSet
                    Me.ForeColor = cFGColorNotSet
                End If
            End If
        Else

            If ChangeBCFont Then
                Me.BackColor = cBGColorSame
                Me.ForeColor = cFGColorSame
                Me.Font = cFontSame
            End If
            Dim Found As Boolean = IsKey(iValue)
            If Not Found Then Me.ForeColor = cFGColorWarning
        End If
    End Sub

    ''' <summary>
    ''' Recolors from KeyText. For a marker key it also reselects that marker under mInitializing,
    ''' so the selection matches the flag without firing change handling. Example: KeyText 'A' with
    ''' OrgKey 'B' gives the 'different' colors, plus the warning fore color once 'A' is missing
    ''' from a loaded, non-empty list.
    ''' </summary>
    Private Sub SetValue()
        oIndetermined = (KeyText = "%NV%" OrElse KeyText = "%NM%")
        If oIndetermined Then
            If ChangeBCFont Then
                If KeyText = "%NM%" Then
                    Me.BackColor = cBGColorMandatory
                    Me.Font = cFontMandatory
                    Me.ForeColor = cFGColorMandatory
                    Dim linit As Boolean = mInitializing

                    mInitializing = True
                    SetKey("%NM%")
                    mInitializing = linit
                Else
                    Me.BackColor = cBGColorNotSet
                    Me.Font = cFontNotSet
                    Me.ForeColor = cFGColorNotSet
                    Dim linit As Boolean = mInitializing

                    mInitializing = True
                    SetKey("%NV%")
                    mInitializing = linit
                End If
            End If

        Else
            If ChangeBCFont Then
                If OrgKey <> KeyText Then
                    Me.BackColor = cBGColorDifferent
                    Me.ForeColor = cFGColorDifferent
                    Me.Font = cFontDifferent
                Else
                    Me.BackColor = cBGColorSame
                    Me.ForeColor = cFGColorSame
                    Me.Font = cFontSame
                End If
            End If
            Dim Found As Boolean = IsKey(KeyText)
            If Not Found Then Me.ForeColor = cFGColorWarning
        End If
        ' Focus is taken only for user-driven changes, not during programmatic loading.
        If Not mInitializing Then Focus()
    End Sub

    ''' <summary>
    ''' Toggles between not set and the OrgText value, then recolors and reports the new text and
    ''' state through PSParameterSet.SetTagNode.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        If oIndetermined Then
            oIndetermined = False
            Text = OrgText
            Log.Push("439 Setting Text to " + OrgText)
        Else
            oIndetermined = True
            SetDefaultItem()
        End If
        SetValue()
        PSParameterSet.SetTagNode(Me, Text, oIndetermined)
    End Sub

    ''' <summary>
    ''' Selects the '%NV%' entry inside BeginUpdate/EndUpdate and under mInitializing; exceptions
    ''' from the selection are logged rather than raised. Does nothing when no data source is bound.
    ''' </summary>
    Private Sub SetDefaultItem()
        If DataSource Is Nothing Then Exit Sub
        Dim lInit As Boolean = mInitializing
        mInitializing = True
        BeginUpdate()
        Try
            SetKey("%NV%")
            MyBase.Select(0, 0)   ' code added to obviate a VB runtime error
        Catch ex As Exception
            Log.Debug.Fail("WHY" + ex.Message + ex.StackTrace, "")
        End Try
        EndUpdate()
        mInitializing = lInit
    End Sub

    ''' <summary>
    ''' Handles selection changes from the base control. Changes made while the base sets its own
    ''' data source, or during initialization, are ignored. Once the full list is loaded, picking
    ''' '%NV%' marks the value as not set; any key that differs from OrgKey is recolored and
    ''' recorded.
    ''' </summary>
    Protected Sub On_TextChanged(ByVal es As Object, ByVal e As System.EventArgs) Handles MyBase.SelectedKeyChanged
        If oDataSourceSetByMe Then Exit Sub
        If mInitializing Then Exit Sub

        If mDTVInitialized Then
            If Key = "%NV%" Then
                oIndetermined = True
                SetDefaultItem()
            Else
                oIndetermined = False
            End If
        End If
        If KeyText <> OrgKey Then
            SetValue()
            RecordChange()
        End If
    End Sub

    Public Event PriorUpdate(ByVal e As Object, ByVal eTag As Object)
    Public Event PostUpdate(ByVal e As Object, ByVal eTag As Object)
    ''' <summary>
    ''' Blocks re-entry into PerformRecordChange from PriorUpdate or PostUpdate handlers or from
    ''' setValue.
    ''' </summary>
    Private mPerformingChange As Boolean = False
    ''' <summary>
    ''' Skips unchanged keys and, in explicit mode, defers the write to CommitValue.
    ''' </summary>
    Public Sub RecordChange()
        If KeyText = OrgKey Then
            Exit Sub
        End If
        If CommitMode = EnumCommitMode.ExplicitCommit Then Exit Sub

        PerformRecordChange()
    End Sub
    ''' <summary>
    ''' Raises PriorUpdate, writes the key to the parameter in Automatic mode, raises PostUpdate,
    ''' then takes KeyText as the new OrgKey. In key-as-text mode the text written is '%NV%' instead
    ''' of ValueText. OrgKey is advanced even when no write happened.
    ''' </summary>
    Public Sub PerformRecordChange()
        If mPerformingChange Then Exit Sub
        mPerformingChange = True
        RaiseEvent PriorUpdate(Me, Tag)
        oIndetermined = (KeyText = "%NV%")
        If CommitMode = EnumCommitMode.Automatic Then
            If DDKeyValueMode <> BExBCTwoColumnDropDown.EnumDDKeyValueMode.Key2ReturnModeText Then
                mPSParameter.setValue(KeyText, ValueText)
            Else
                mPSParameter.setValue(KeyText, "%NV%")
            End If
        End If
        RaiseEvent PostUpdate(Me, Tag)
        OrgKey = KeyText
        mPerformingChange = False
    End Sub

    ''' <summary>
    ''' Drops the current list and reloads it from the parameter in Tag. Clearing DataSource under
    ''' mInitializing keeps the resulting selection change from being recorded; nothing happens once
    ''' the control is disposed or disposing.
    ''' </summary>
    Public Sub RefreshDTS()
        If IsDisposed Then Exit Sub
        If Disposing Then Exit Sub
        mDTVInitialized = False
        Dim lInit As Boolean = mInitializing
        mInitializing = True
        DataSource = Nothing
        mInitializing = lInit
        InitializeDTV(CType(Tag, WADcParameterInstance))
    End Sub

    ''' <summary>
    ''' Tag may hold either a parameter instance or an XML element; each has its own overload.
    ''' </summary>
    Public Sub SetValueFromNodeAgain()
        If TypeOf (Tag) Is WADcParameterInstance Then
            SetValueFromNode(CType(Tag, WADcParameterInstance))
        Else
            SetValueFromNode(CType(Tag, XmlElement))
        End If
    End Sub
    ''' <summary>
    ''' Reads the 'value' and 'text' attributes; a value of '%NV%' selects the not-set entry.
    ''' </summary>
    Private Sub SetValueFromNode(ByVal iNode As XmlElement)
        Dim Initializing As Boolean = mInitializing
        mInitializing = True
        If iNode.GetAttribute("value") = "%NV%" Then
            SetDefaultItem()
        Else
            SetInitialValue(iNode.GetAttribute("value"), iNode.GetAttribute("text"))
        End If
        mInitializing = Initializing
    End Sub

    ''' <summary>
    ''' Uses IsNotSet instead of comparing the value, and takes the parameter's value text for
    ''' display.
    ''' </summary>
    Private Sub SetValueFromNode(ByVal iNode As WADcParameterInstance)
        Dim Initializing As Boolean = mInitializing
        mInitializing = True
        If iNode.IsNotSet Then
            SetDefaultItem()
        Else
            SetInitialValue(iNode.Value, iNode.ValueText(True))
        End If
        mInitializing = Initializing
    End Sub

    ''' <summary>
    ''' Shared across all instances and used as the first field of every placeholder row.
    ''' </summary>
    Private Shared smCnt As Long
    ''' <summary>
    ''' Builds a one-row set holding the parameter's current value, used until the real value help
    ''' is loaded. It also rewrites the parameter: '??' becomes '%NV%', and '%NV%' on a mandatory
    ''' parameter, or an existing '%NM%', becomes '%NM%', with text and description also set to
    ''' '%NM%'.
    ''' </summary>
    Private Function GetDefaultTrivialDTV(ByVal iNode As WADcParameterInstance) As WADKeyValueSet
        Dim lText As String
        Dim lDescription As String
        Dim lRetValue As New WADKeyValueSet("dummy")
        smCnt = smCnt + 1
        ' Wraps the counter near the top of its range to just above Long.MinValue instead of
        ' overflowing.
        If smCnt > Long.MaxValue - 10 Then
            smCnt = Long.MinValue + 10
        End If
        Dim lUniqueID As String = BExGUID.GetGuid25()
        lText = iNode.ValueText(True)
        lDescription = iNode.ValueDescription(True)
        If iNode.hasValue AndAlso iNode.Value = "??" Then
            iNode.Value = "%NV%"
            lText = GlobalConst.cNOVALUEFixText
            lDescription = GlobalConst.cNOVALUEFixText
        End If
        ' AndAlso binds tighter than OrElse, so a '%NM%' value enters this branch whether or not
        ' hasValue is True.
        If iNode.hasValue AndAlso (iNode.Value = "%NV%" AndAlso iNode.MDParam.MANDATORY) OrElse iNode.Value = "%NM%" Then
            iNode.Value = "%NM%"
            lText = "%NM%"
            lDescription = "%NM%"
        End If
        ' A list-type parameter with a real value but no text fetches its single row from the
        ' value help, keeping that row's F4 type and artificial flag.
        If lText = "" AndAlso iNode.hasValue AndAlso iNode.Value <> "%NV%" AndAlso iNode.MDParam.F4TYPE = "LI" Then
            Dim lKeyValue = WADF4HelpProvider.GetValueRow(iNode)
            If Not lKeyValue Is Nothing Then
                lKeyValue = lRetValue.Add(smCnt, 1, "dummy", lKeyValue.KeyValue, lKeyValue.Text, "", True, Date.Now(), lKeyValue.mF4Type, lKeyValue.mArtificial)
                lRetValue.EndInit()
                Return lRetValue
            End If
        End If
        ' Otherwise, the row carries a new unique ID, the current value and the texts computed
        ' above.
        lRetValue.Add(smCnt, 1, lUniqueID, iNode.Value, lText, lDescription, True, Date.Now(), "", True)
        lRetValue.EndInit()
        Return lRetValue
    End Function

    ''' <summary>
    ''' The display toggle key switches the key/text mode for the whole application and repaints.
    ''' The expert mode key recomputes the dropdown style as the Node setter does in expert mode,
    ''' without reading the ExpertMode setting.
    ''' </summary>
    Private Sub ctlTSDDComboBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If cToggleDisplayMode.isKey(e) Then ' Toggle Key Text
            PubSettings.AppSettings.ToggleTechNameMode()
            e.Handled = True
            Refresh()
        End If
        If cToggleExpertMode.isKey(e) Then
            e.Handled = True
            If mPSParameter.MDParam.F4TYPE <> "LI" Then
                DropDownStyle = ComboBoxStyle.DropDown
            Else    ' List
                If isUnavailableResultSet() Then  'Free Text / Unavailability of Value Help (display is not possible)
                    DropDownStyle = ComboBoxStyle.DropDown
                Else
                    DropDownStyle = ComboBoxStyle.DropDownList
                End If
            End If
            Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
    End Sub

    ''' <summary>
    ''' Applies the same expert-mode handling to keys from the detached text part, then refreshes
    ''' the accessible name from the selected item's display text or string.
    ''' </summary>
    Protected Sub OnTCKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.TCKeyDown
        If cToggleExpertMode.isKey(e) Then
            e.Handled = True
            If mPSParameter.MDParam.F4TYPE <> "LI" Then
                DropDownStyle = ComboBoxStyle.DropDown
            Else    ' List
                If isUnavailableResultSet() Then  'Free Text / Unavailability of Value Help (display is not possible)
                    DropDownStyle = ComboBoxStyle.DropDown
                Else
                    DropDownStyle = ComboBoxStyle.DropDownList
                End If
            End If
            Invalidate()
        End If
        Dim lSelItem = MySelectedItem
        If TypeOf lSelItem Is WADKeyValue Then
            AccessibleNameLocal = AccessibleNameBeginning + " " + CType(lSelItem, WADKeyValue).DisplayText
        ElseIf TypeOf lSelItem Is String Then
            AccessibleNameLocal = AccessibleNameBeginning + " " + CStr(lSelItem)
        End If
    End Sub

    Friend WithEvents lblLoading As System.Windows.Forms.Label

    ''' <summary>
    ''' Creates the 'Loading...' label docked over the whole control and placed first in child
    ''' order, so it covers the combo while InitializeDTV runs.
    ''' </summary>
    Private Sub InitializeLoadingLabel()
        Me.lblLoading = New System.Windows.Forms.Label
        Me.SuspendLayout()
        Me.lblLoading.Anchor = (System.Windows.Forms.AnchorStyles.Top Or (System.Windows.Forms.AnchorStyles.Bottom Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)))
        Me.lblLoading.BackColor = System.Drawing.SystemColors.Window
        Me.lblLoading.Location = New System.Drawing.Point(0, 0)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = Me.Size
        Me.lblLoading.TabIndex = 1
        Me.lblLoading.Text = "Loading..."
        Me.lblLoading.Visible = False
        Me.lblLoading.Dock = DockStyle.Fill

        Me.Controls.Add(Me.lblLoading)
        Me.Controls.SetChildIndex(Me.lblLoading, 0)
        Me.ResumeLayout(False)
    End Sub

End Class
