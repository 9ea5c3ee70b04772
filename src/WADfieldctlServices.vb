' Binds a parameter instance to one editor row and keeps that row's child controls in step with
' it. All the shared methods reach the row through the IWADFieldCtl interface. SetNodeCommon
' stores the parameter, chooses which of the text box, check box and "more" button are shown for
' its display type, and wires the controls' PriorUpdate/PostUpdate events to the row's Echo
' callbacks. It then runs SetValue, which fills the controls, builds accessible names and
' tooltips, and creates the drop-down or color field when needed, and then SetEnabled. FormatInner
' sizes the controls from the row width and the button's visibility, btnMoreFH_Click opens the
' popup dialog or the F4 value help and refreshes afterwards, and DispatchKey and ctlLabel_Click
' handle help keys and label focus.
Imports com.sap.bi.et.common.BExControls
Imports com.sap.bi.et.common.Components
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common.F4Service
Imports com.sap.bi.et.common.F4Service.IF_F4StandardInterfaces
Imports com.sap.bi.et.wad.wadconst
Imports com.sap.bi.et.wad.wadconst.WADR3Text
Imports com.sap.bi.et.wad.wadconst.GlobalConst.KeyShortCuts
Imports com.sap.bi.et.wad.WADBackend.WADBackendServices
Imports com.sap.bi.et.wad.WADServices
''' <summary>
''' Parameter control changes: new UC for F4 needs:
''' <list>
'''    <item>call PriorUpdate and PostUpdate events and reload dialog 
'''    after F4 UC changed value
''' </item>
'''</list>
''' </summary>
Friend Class WADfieldctlServices

    Partial Friend Interface IWADFieldCtl
        ''' <summary>
        ''' The row exposes its child controls, bound parameter and layout widths here so one set of
        ''' shared methods can drive any implementing row; EctlTSDD and EctlColField stay Nothing
        ''' until SetValue creates them for drop-down or color parameters, which is why several
        ''' methods test them for Nothing.
        ''' </summary>
        Property EctlColField() As CtlColorField
        Property EctlText() As WADctlQSTextBox
        Property EctlTSDD() As WADctlTSDDComboBox
        Property EctlPanel() As Panel
        Overloads Property EctlCheck() As WADctlQSCheckBox
        Property EbtnMoreFH() As Button
        ''' <summary>
        ''' Assigned first thing in SetNodeCommon; every other shared method dereferences it, so
        ''' SetNodeCommon must have run before FormatInner's callers, SetEnabled, SetValue, the
        ''' button click or DispatchKey.
        ''' </summary>
        Property mPSParameter() As WADcParameterInstance
        ReadOnly Property EWidth() As Integer
        ReadOnly Property EmFirstColWidth() As Integer
        ReadOnly Property EParentForm() As Form
        ''' <summary>
        ''' When True, every display-type branch is bypassed: the text box shows the raw value
        ''' disabled and the button opens WADdlgParameterPopup instead of the F4 value help.
        ''' </summary>
        Property mVHSubDialog() As Boolean

        ''' <summary>
        ''' The first pair takes IPUCUpdateChangeEventArgs and is attached to the color field and
        ''' the popup dialog; the "2" pair takes a tag object and is attached to the text box, check
        ''' box and drop-down, and is also called directly around the F4 value help with the
        ''' parameter as tag.
        ''' </summary>
        Sub EchoPriorUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs)
        Sub EchoPostUpdate(ByVal e As Object, ByVal args As IPUCUpdateChangeEventArgs)
        Sub EchoPriorUpdate2(ByVal e As Object, ByVal eTag As Object)
        Sub EchoPostUpdate2(ByVal e As Object, ByVal eTag As Object)
    End Interface

    ''' <summary>
    ''' Places a freshly created drop-down at (-2, -3) inside its panel with tab index 9, then
    ''' selects the first character of the text box.
    ''' </summary>
    Private Shared Sub AddCtlTSDD(ByVal E As IWADFieldCtl)
        E.EctlTSDD.Location = New Point(-2, -3)
        E.EctlTSDD.TabIndex = 9
        E.EctlText.Select(0, 1)
    End Sub


    ''' <summary>
    ''' AddHandler runs on every call and nothing in this class removes these handlers, so binding
    ''' the same row twice makes each control event reach the Echo callbacks once per binding.
    ''' </summary>
    Friend Shared Sub SetNodeCommon(ByVal E As IWADFieldCtl, ByVal iel As WADcParameterInstance)
        E.mPSParameter = iel
        If E.mVHSubDialog Then
            E.EctlText.Visible = True
            E.EctlText.Tag = iel
            E.EctlText.Enabled = False
            ' MaxLength is copied only when positive; a parameter with MaxLength 0 leaves whatever
            ' limit the text box already had.
            If E.mPSParameter.MaxLength > 0 Then
                E.EctlText.MaxLength = E.mPSParameter.MaxLength
            End If
            E.EctlCheck.Visible = False
            E.EbtnMoreFH.Visible = True
        Else
            ' Only visibility, tags, restrictions and handlers are set here; values, accessible
            ' names and the drop-down or color controls are left to SetValue, which switches on
            ' the same display type.
            Select Case E.mPSParameter.MDParam.DisplayType

                ' Check parameters use only the check box, so the text box and button are hidden
                ' and the check box carries the parameter in its Tag.
                Case WADcMDParam.ENUMTypeName.Check

                    E.EctlText.Visible = False
                    E.EbtnMoreFH.Visible = False
                    E.EctlCheck.Visible = True

                    E.EctlCheck.Tag = iel
                    AddHandler E.EctlCheck.PriorUpdate, AddressOf E.EchoPriorUpdate2
                    AddHandler E.EctlCheck.PostUpdate, AddressOf E.EchoPostUpdate2

                ' The digit-only restriction is set here and set again by SetValue after Init, so
                ' it holds even if Init resets it.
                Case WADcMDParam.ENUMTypeName.NumberChar

                    E.EctlText.Visible = True
                    E.EctlText.Tag = iel
                    AddHandler E.EctlText.PriorUpdate, AddressOf E.EchoPriorUpdate2
                    AddHandler E.EctlText.PostUpdate, AddressOf E.EchoPostUpdate2
                    E.EctlText.RestrictionMode = IBExBCRestriction.BExBCRestrictionMode.DigitOnly
                    If E.mPSParameter.MaxLength > 0 Then
                        E.EctlText.MaxLength = E.mPSParameter.MaxLength
                    End If
                    E.EctlCheck.Visible = False
                    E.EbtnMoreFH.Visible = False

                Case WADcMDParam.ENUMTypeName.DECIMALCHAR

                    E.EctlText.Visible = True
                    E.EctlText.Tag = iel
                    AddHandler E.EctlText.PriorUpdate, AddressOf E.EchoPriorUpdate2
                    AddHandler E.EctlText.PostUpdate, AddressOf E.EchoPostUpdate2
                    E.EctlText.RestrictionMode = IBExBCRestriction.BExBCRestrictionMode.DecimalOnly
                    If E.mPSParameter.MaxLength > 0 Then
                        E.EctlText.MaxLength = E.mPSParameter.MaxLength
                    End If
                    E.EctlCheck.Visible = False
                    E.EbtnMoreFH.Visible = False

                ' Free text with a value-help button; SetValue later removes any restriction for
                ' this type.
                Case WADcMDParam.ENUMTypeName.VHSub

                    E.EctlText.Visible = True
                    E.EctlText.Tag = iel
                    AddHandler E.EctlText.PriorUpdate, AddressOf E.EchoPriorUpdate2
                    AddHandler E.EctlText.PostUpdate, AddressOf E.EchoPostUpdate2
                    If E.mPSParameter.MaxLength > 0 Then
                        E.EctlText.MaxLength = E.mPSParameter.MaxLength
                    End If
                    E.EctlCheck.Visible = False
                    E.EbtnMoreFH.Visible = True

                Case WADcMDParam.ENUMTypeName.varname

                    E.EctlText.Visible = True
                    E.EctlText.Tag = iel
                    AddHandler E.EctlText.PriorUpdate, AddressOf E.EchoPriorUpdate2
                    AddHandler E.EctlText.PostUpdate, AddressOf E.EchoPostUpdate2
                    If E.mPSParameter.MaxLength > 0 Then
                        E.EctlText.MaxLength = E.mPSParameter.MaxLength
                    End If
                    E.EctlCheck.Visible = False
                    E.EbtnMoreFH.Visible = False

                Case WADcMDParam.ENUMTypeName.INT4

                    E.EctlText.Visible = True
                    E.EctlText.Tag = iel
                    AddHandler E.EctlText.PriorUpdate, AddressOf E.EchoPriorUpdate2
                    AddHandler E.EctlText.PostUpdate, AddressOf E.EchoPostUpdate2
                    If E.mPSParameter.MaxLength > 0 Then
                        E.EctlText.MaxLength = E.mPSParameter.MaxLength
                    End If
                    E.EctlCheck.Visible = False
                    E.EbtnMoreFH.Visible = False

                Case WADcMDParam.ENUMTypeName.VectorAxes

                    E.EctlText.Visible = True
                    E.EctlText.Tag = iel
                    AddHandler E.EctlText.PriorUpdate, AddressOf E.EchoPriorUpdate2
                    AddHandler E.EctlText.PostUpdate, AddressOf E.EchoPostUpdate2
                    If E.mPSParameter.MaxLength > 0 Then
                        E.EctlText.MaxLength = E.mPSParameter.MaxLength
                    End If
                    E.EctlCheck.Visible = False
                    E.EbtnMoreFH.Visible = False

                ' DATE8 and VECTOR explicitly re-enable the text box, undoing the disabled state
                ' left by a previous sub-dialog or COMPLEX binding; the other text branches leave
                ' Enabled as it was.
                Case WADcMDParam.ENUMTypeName.DATE8 ' Calendar Type

                    E.EctlText.Visible = True
                    E.EctlText.Tag = iel
                    E.EctlText.Enabled = True
                    AddHandler E.EctlText.PriorUpdate, AddressOf E.EchoPriorUpdate2
                    AddHandler E.EctlText.PostUpdate, AddressOf E.EchoPostUpdate2
                    If E.mPSParameter.MaxLength > 0 Then
                        E.EctlText.MaxLength = E.mPSParameter.MaxLength
                    End If
                    E.EctlCheck.Visible = False
                    E.EbtnMoreFH.Visible = True

                Case WADcMDParam.ENUMTypeName.VECTOR

                    E.EctlText.Tag = iel
                    E.EctlText.Visible = True
                    E.EctlText.Enabled = True
                    AddHandler E.EctlText.PriorUpdate, AddressOf E.EchoPriorUpdate2
                    AddHandler E.EctlText.PostUpdate, AddressOf E.EchoPostUpdate2
                    If E.mPSParameter.MaxLength > 0 Then
                        E.EctlText.MaxLength = E.mPSParameter.MaxLength
                    End If
                    E.EctlCheck.Visible = False
                    E.EbtnMoreFH.Visible = True

                ' The text box is disabled, so the value can change only through the button's
                ' dialog; MaxLength is not copied for this type, and IndeterminedText is taken
                ' from the parameter.
                Case WADcMDParam.ENUMTypeName.COMPLEX

                    E.EctlText.Visible = True
                    E.EctlText.Tag = iel
                    AddHandler E.EctlText.PriorUpdate, AddressOf E.EchoPriorUpdate2
                    AddHandler E.EctlText.PostUpdate, AddressOf E.EchoPostUpdate2
                    E.EctlText.Enabled = False
                    E.EctlCheck.Visible = False
                    E.EbtnMoreFH.Visible = True
                    E.EctlText.IndeterminedText = E.mPSParameter.IndeterminedText
                    E.EbtnMoreFH.Visible = True

                Case WADcMDParam.ENUMTypeName.varnames ' multi-variable

                    E.EctlText.Visible = True
                    E.EctlText.Tag = iel
                    AddHandler E.EctlText.PriorUpdate, AddressOf E.EchoPriorUpdate2
                    AddHandler E.EctlText.PostUpdate, AddressOf E.EchoPostUpdate2
                    If E.mPSParameter.MaxLength > 0 Then
                        E.EctlText.MaxLength = E.mPSParameter.MaxLength
                    End If
                    E.EctlCheck.Visible = False
                    ' The button appears only when an F4 type is configured; Nothing and "" both
                    ' count as none, so e.g. F4TYPE "" hides it.
                    If Not E.mPSParameter.MDParam.F4TYPE Is Nothing AndAlso Not E.mPSParameter.MDParam.F4TYPE.Equals("") Then
                        E.EbtnMoreFH.Visible = True
                    Else
                        E.EbtnMoreFH.Visible = False
                    End If

                ' The tab-strip drop-down that SetValue creates replaces all three standard
                ' controls.
                Case WADcMDParam.ENUMTypeName.VHTabStrip
                    E.EctlText.Visible = False
                    E.EbtnMoreFH.Visible = False
                    E.EctlCheck.Visible = False


                ' The text box is hidden but the button stays, so the value can still be changed
                ' through the value help.
                Case WADcMDParam.ENUMTypeName.VHDropDown
                    E.EctlText.Visible = False
                    E.EbtnMoreFH.Visible = True
                    E.EctlCheck.Visible = False

                ' Hidden here because SetValue adds a CtlColorField to the panel for color
                ' parameters.
                Case WADcMDParam.ENUMTypeName.color
                    E.EctlText.Visible = False
                    E.EbtnMoreFH.Visible = False
                    E.EctlCheck.Visible = False


                ' Unrecognised types, including VHAuto and UNKNOWN, which SetValue accepts
                ' silently, are only logged; the controls keep the visibility of any earlier
                ' binding.
                Case Else
                    Log.Debug.Fail("Unknown Displaytype! ", "")
                    Log.Push("Unknown Displaytype for Parameter " & iel.DEBUGSTRING & " : " & E.mPSParameter.MDParam.DisplayType.ToString)
            End Select
        End If
        ' SetValue must come before SetEnabled because it creates the drop-down and color field
        ' that SetEnabled may then grey out for read-only parameters.
        SetValue(E)
        SetEnabled(E)
    End Sub

    ' sets the widths of the fields depending on the width of the control
    Friend Shared Sub FormatInner(ByVal E As IWADFieldCtl)
        ' With the button shown, the text box gets the space left after the label column, a
        ' 5-pixel gap and the button, clamped at 0: EWidth 300, first column 100, button 20 gives
        ' 175; without the button it is 300 - 100 + 2 = 202, unclamped.
        If E.EbtnMoreFH.Visible Then
            E.EctlText.Width = Math.Max(0, E.EWidth - E.EmFirstColWidth - 5 - E.EbtnMoreFH.Width)
        Else
            E.EctlText.Width = E.EWidth - E.EmFirstColWidth + 2
        End If
        ' The check box width follows the panel rather than the row width.
        E.EctlCheck.Width = E.EctlPanel.Width + 3
        If Not E.EctlTSDD Is Nothing Then
            ' Panel width 200 with a visible 20-pixel button gives 200 + 3 - 20 = 183; without the
            ' button, 203. IIf evaluates both branches, which is harmless here.
            E.EctlTSDD.Width = E.EctlPanel.Width + 3 + CInt(IIf(E.EbtnMoreFH.Visible, -E.EbtnMoreFH.Width, 0))
        End If
        If Not E.EctlColField Is Nothing Then
            ' Panel width minus 2, the same value SetEnabled reapplies for read-only rows.
            E.EctlColField.Width = E.EctlPanel.Width - 3 + 1
        End If
    End Sub

    ''' <summary>
    ''' Acts only for read-only parameters; a writable parameter is never re-enabled here, so its
    ''' enabled state is whatever SetNodeCommon and SetValue left.
    ''' </summary>
    Friend Shared Sub SetEnabled(ByVal E As IWADFieldCtl)
        Dim lReadOnly As Boolean = E.mPSParameter.IsReadOnly
        ' true if parameter is fixed (not an overwrite option) for "read only parameters" at dialog calls or MACROS
        If lReadOnly Then

            ' A hidden button keeps its enabled state; only a visible one is disabled.
            If E.EbtnMoreFH.Visible Then
                E.EbtnMoreFH.Enabled = Not lReadOnly
            End If

            If Not E.EctlText Is Nothing Then
                E.EctlText.Enabled = Not lReadOnly
                If lReadOnly Then
                    E.EctlText.BackColor = WADPropertyGridColors.cBGColorReadonly
                End If
            End If
            If Not E.EctlCheck Is Nothing Then
                E.EctlCheck.Enabled = Not lReadOnly
                If lReadOnly Then
                    E.EctlCheck.BackColor = WADPropertyGridColors.cBGColorReadonly
                End If
            End If

            If Not E.EctlTSDD Is Nothing Then
                E.EctlTSDD.Enabled = Not lReadOnly
                If lReadOnly Then
                    E.EctlTSDD.BackColor = WADPropertyGridColors.cBGColorReadonly
                End If
            End If

            If Not E.EctlColField Is Nothing Then
                E.EctlColField.Enabled = Not lReadOnly
                If lReadOnly Then
                    E.EctlColField.BackColor = WADPropertyGridColors.cBGColorReadonly
                End If
                ' Reapplies the FormatInner width for the color field, so it holds even when
                ' SetEnabled runs after layout.
                E.EctlColField.Width = E.EctlPanel.Width - 3 + 1
            End If

        End If
    End Sub

    ''' <summary>
    ''' Not-set wins over different: a parameter that is both gets the not-set font and background;
    ''' only when neither holds does the "same" style apply.
    ''' </summary>
    Friend Shared Sub SetBCFont(ByVal i As Control, ByVal iPSPar As WADcParameterInstance)
        If iPSPar.IsNotSet Then
            i.Font = WADPropertyGridColors.cFontNotSet
            i.BackColor = WADPropertyGridColors.cBGColorNotSet
        ElseIf iPSPar.IsDifferent Then
            i.Font = WADPropertyGridColors.cFontDifferent
            i.BackColor = WADPropertyGridColors.cBGColorDifferent
        Else
            i.Font = WADPropertyGridColors.cFontSame
            i.BackColor = WADPropertyGridColors.cBGColorSame
        End If
    End Sub

    ''' <summary>
    ''' Same precedence as SetBCFont, but only the font changes and the background is left as it
    ''' was.
    ''' </summary>
    Friend Shared Sub SetFont(ByVal i As Control, ByVal iPSPar As WADcParameterInstance)
        If iPSPar.IsNotSet Then
            i.Font = WADPropertyGridColors.cFontNotSet
        ElseIf iPSPar.IsDifferent Then
            i.Font = WADPropertyGridColors.cFontDifferent
        Else
            i.Font = WADPropertyGridColors.cFontSame
        End If
    End Sub

    ' checks for the allowed true strings: "X","true"(String) and True (Boolean) !
    Private Shared Function IsTrue(ByVal u As String) As Boolean
        ' True.ToString yields "True", so "True", "true" and "X" match; under the default binary
        ' comparison "TRUE", "x", "1", "" or Nothing all return False.
        Select Case u
            Case True.ToString, "X", "true"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Localized texts fetched once, when the class is first used, with an English fallback;
    ''' SetValue joins them with the label text to form accessible names and tooltips.
    ''' </summary>
    Private Shared cStringParameter As String = WADText("942", "Parameter")
    Private Shared cStringCheckBox As String = WADText("943", "Multivalued CheckBox. Default - True - False. Press space to toggle.")
    Private Shared cStringTextBoxNone As String = WADText("944", "Text Input Field.")
    Private Shared cStringTextBoxNumber As String = WADText("945", "Number Input Field.")
    Private Shared cStringTextBoxDecimalNumber As String = WADText("946", "Decimal Number Input Field.")
    Private Shared cStringTextBoxDefaultValueTogle As String = WADText("947", "Enter Value or press Contol-Space for default value.")
    Private Shared cStringDropDown As String = WADText("948", "Dropdown.")
    Private Shared cStringDynamicDropDown As String = WADText("949", "Dropdown with dynamic value help.")
    Private Shared cStringDropDownPick As String = WADText("950", "Pick one of the offered values.")
    Private Shared cStringColor As String = WADText("951", "Color. Enter Color Value as hex string or color name.")

    ' fills the content with values and sets Accessibility Item names
    Private Shared Sub SetValue(ByVal E As IWADFieldCtl)
        ' Returns early when the row's text box is already disposed, for example when the row was
        ' torn down while a dialog was open.
        If E.EctlText.IsDisposed Then Return

        ' The text box gets the not-set/different/same styling even in branches where it is
        ' hidden.
        SetBCFont(E.EctlText, E.mPSParameter)
        ' In sub-dialog mode the raw value is shown and the box stays disabled, so editing goes
        ' only through the popup.
        If E.mVHSubDialog Then
            E.EctlText.Text = E.mPSParameter.Value
            E.EctlText.Enabled = False
        Else
            Select Case E.mPSParameter.MDParam.DisplayType

                Case WADcMDParam.ENUMTypeName.NumberChar
                    ' Init loads the control from the parameter; the restriction is set afterwards
                    ' so Init cannot leave a different mode.
                    E.EctlText.Init(E.mPSParameter)
                    E.EctlText.RestrictionMode = IBExBCRestriction.BExBCRestrictionMode.DigitOnly
                    E.EctlText.AccessibleName = cStringParameter & " " & E.mPSParameter.LabelText & ". " & cStringTextBoxNumber & " " & cStringTextBoxDefaultValueTogle
                    PSParameterSet.ctlTooltip.SetToolTip(E.EctlText, E.mPSParameter.ValueDescription(False))

                Case WADcMDParam.ENUMTypeName.Check
                    ' Checked comes from the current value and OrgChecked from the previous value,
                    ' both read through IsTrue; Indetermined marks an unset parameter, and
                    ' SetValue on the check box applies all three together.
                    E.EctlCheck.Checked = IsTrue(E.mPSParameter.Value)
                    E.EctlCheck.OrgChecked = IsTrue(E.mPSParameter.PrevValue)
                    E.EctlCheck.Indetermined = E.mPSParameter.IsNotSet
                    E.EctlCheck.SetValue()
                    E.EctlCheck.AccessibleName = cStringParameter & " " & E.mPSParameter.LabelText & "." & cStringCheckBox
                    PSParameterSet.ctlTooltip.SetToolTip(E.EctlCheck, E.mPSParameter.ValueDescription(False))


                Case WADcMDParam.ENUMTypeName.VHSub
                    E.EctlText.Init(E.mPSParameter)
                    E.EctlText.Indetermined = E.mPSParameter.IsNotSet
                    E.EctlText.RestrictionMode = IBExBCRestriction.BExBCRestrictionMode.None
                    E.EctlText.AccessibleName = cStringParameter & " " & E.mPSParameter.LabelText & ". " & cStringTextBoxNone & " " & cStringTextBoxDefaultValueTogle
                    PSParameterSet.ctlTooltip.SetToolTip(E.EctlText, E.mPSParameter.ValueDescription(False))

                Case WADcMDParam.ENUMTypeName.VHTabStrip
                    ' Unlike VHDropDown, this branch has no Nothing guard, so every SetValue call
                    ' creates a new drop-down and replaces the row's reference to it.
                    E.EctlTSDD = New WADctlTSDDComboBox(E.mPSParameter, E.EctlPanel)
                    AddHandler E.EctlTSDD.PriorUpdate, AddressOf E.EchoPriorUpdate2
                    AddHandler E.EctlTSDD.PostUpdate, AddressOf E.EchoPostUpdate2
                    E.EctlTSDD.AccessibleNameLocal = cStringParameter & " " & E.mPSParameter.LabelText & ". " & cStringDropDown & " " & cStringDropDownPick
                    E.EctlTSDD.AccessibleNameBeginning = cStringParameter & " " & E.mPSParameter.LabelText & ". " & cStringDropDown & " " & cStringDropDownPick
                    AddCtlTSDD(E)

                Case WADcMDParam.ENUMTypeName.color
                    E.EctlCheck.Visible = False
                    E.EctlText.Visible = False
                    ' The color field sits at the indent of 3, top 0, and is 5 pixels narrower
                    ' than the panel and 16 high; it is created and added to the panel on each
                    ' SetValue call for this type.
                    E.EctlColField = New CtlColorField(E.mPSParameter, cColorFieldIndent, 0, E.EctlPanel.Width - 5, 16, -1)
                    E.EctlColField.ctlText.AccessibleName = cStringParameter & " " & E.mPSParameter.LabelText & ". " & cStringColor
                    PSParameterSet.ctlTooltip.SetToolTip(E.EctlColField.btnMore, cStringColor)
                    ' The color field raises the IPUCUpdateChangeEventArgs events, so it uses the
                    ' non-"2" Echo callbacks.
                    AddHandler E.EctlColField.PriorUpdate, AddressOf E.EchoPriorUpdate
                    AddHandler E.EctlColField.PostUpdate, AddressOf E.EchoPostUpdate
                    E.EctlColField.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                    E.EctlColField.TabIndex = 9
                    E.EctlPanel.Controls.Add(E.EctlColField)

                Case WADcMDParam.ENUMTypeName.COMPLEX
                    E.EctlText.Init(E.mPSParameter)
                    E.EctlText.Enabled = False
                    ' WADText replaces the &1 placeholder with the parameter's label text.
                    E.EctlText.AccessibleName = WADText("250", "Complex Parameter &1 with custom maintenance Dialog", E.mPSParameter.LabelText)
                    E.EbtnMoreFH.Visible = True
                    E.EbtnMoreFH.AccessibleName = WADText("938", "Open custom dialog", E.mPSParameter.LabelText)
                    PSParameterSet.ctlTooltip.SetToolTip(E.EctlText, E.mPSParameter.ValueDescription(False))

                ' These types set Text directly instead of calling Init; IndeterminedText is
                ' assigned before Text and Indetermined so the placeholder is ready when the unset
                ' state is shown.
                Case WADcMDParam.ENUMTypeName.varname, WADcMDParam.ENUMTypeName.DATE8, WADcMDParam.ENUMTypeName.VectorAxes
                    E.EctlText.IndeterminedText = E.mPSParameter.IndeterminedText
                    E.EctlText.Text = E.mPSParameter.Value
                    E.EctlText.Indetermined = E.mPSParameter.IsNotSet
                    E.EctlText.RestrictionMode = IBExBCRestriction.BExBCRestrictionMode.NoPromptNorEmpty
                    E.EctlText.AccessibleName = cStringParameter & " " & E.mPSParameter.LabelText & ". " & cStringTextBoxNone & " " & cStringTextBoxDefaultValueTogle
                    E.EbtnMoreFH.AccessibleName = WADText("952", "Open custom dialog for parameter &1", E.mPSParameter.LabelText)
                    PSParameterSet.ctlTooltip.SetToolTip(E.EctlText, E.mPSParameter.ValueDescription(False))


                ' Nothing is filled for this type, and no warning is logged here.
                Case WADcMDParam.ENUMTypeName.VHAuto
                    'not implemented

                Case WADcMDParam.ENUMTypeName.VHDropDown
                    ' Made once: after the value help the drop-down is refreshed, not made again.
                    If E.EctlTSDD IsNot Nothing Then Exit Select
                    ' Reached only on the first SetValue for this row, because the guard above
                    ' skips creation once the drop-down exists; later refreshes go through
                    ' RefreshDTS in btnMoreFH_Click.
                    E.EctlTSDD = New WADctlTSDDComboBox(E.mPSParameter, E.EctlPanel)
                    AddHandler E.EctlTSDD.PriorUpdate, AddressOf E.EchoPriorUpdate2
                    AddHandler E.EctlTSDD.PostUpdate, AddressOf E.EchoPostUpdate2
                    E.EctlTSDD.AccessibleNameLocal = cStringParameter & " " & E.mPSParameter.LabelText & ". " & cStringDropDown & " " & cStringDropDownPick
                    E.EctlTSDD.AccessibleNameBeginning = cStringParameter & " " & E.mPSParameter.LabelText & ". " & cStringDropDown & " " & cStringDropDownPick
                    AddCtlTSDD(E)

                Case WADcMDParam.ENUMTypeName.VECTOR
                    E.EctlText.IndeterminedText = E.mPSParameter.IndeterminedText
                    E.EctlText.Text = E.mPSParameter.Value
                    E.EctlText.Indetermined = E.mPSParameter.IsNotSet
                    E.EctlText.RestrictionMode = IBExBCRestriction.BExBCRestrictionMode.NoPromptNorEmpty
                    E.EctlText.AccessibleName = cStringParameter & " " & E.mPSParameter.LabelText & ". " & cStringTextBoxNone & " " & cStringTextBoxDefaultValueTogle
                    E.EbtnMoreFH.AccessibleName = WADText("952", "Open custom dialog for parameter &1", E.mPSParameter.LabelText)
                    PSParameterSet.ctlTooltip.SetToolTip(E.EctlText, E.mPSParameter.ValueDescription(False))


                ' SetNodeCommon sets no restriction for INT4; IntervalOnly is applied only here.
                Case WADcMDParam.ENUMTypeName.INT4
                    E.EctlText.IndeterminedText = E.mPSParameter.IndeterminedText
                    E.EctlText.Text = E.mPSParameter.Value
                    E.EctlText.Indetermined = E.mPSParameter.IsNotSet
                    E.EctlText.RestrictionMode = IBExBCRestriction.BExBCRestrictionMode.IntervalOnly
                    E.EctlText.AccessibleName = cStringParameter & " " & E.mPSParameter.LabelText & ". " & cStringTextBoxNone & " " & cStringTextBoxDefaultValueTogle
                    E.EbtnMoreFH.AccessibleName = WADText("952", "Open custom dialog for parameter &1", E.mPSParameter.LabelText)
                    PSParameterSet.ctlTooltip.SetToolTip(E.EctlText, E.mPSParameter.ValueDescription(False))

                ' Accepted without logging, while SetNodeCommon's Case Else logs the same type as
                ' unknown.
                Case WADcMDParam.ENUMTypeName.UNKNOWN
                'nothing to do

                Case WADcMDParam.ENUMTypeName.DECIMALCHAR
                    E.EctlText.Init(E.mPSParameter)
                    E.EctlText.RestrictionMode = IBExBCRestriction.BExBCRestrictionMode.DecimalOnly
                    E.EctlText.AccessibleName = cStringParameter & " " & E.mPSParameter.LabelText & ". " & cStringTextBoxDecimalNumber & " " & cStringTextBoxDefaultValueTogle
                    PSParameterSet.ctlTooltip.SetToolTip(E.EctlText, E.mPSParameter.ValueDescription(False))

                Case WADcMDParam.ENUMTypeName.varnames

                    E.EctlText.IndeterminedText = E.mPSParameter.IndeterminedText
                    E.EctlText.Text = E.mPSParameter.Value
                    E.EctlText.Indetermined = E.mPSParameter.IsNotSet
                    ' Multi-variable input allows any text, so the restriction is cleared.
                    E.EctlText.RestrictionMode = IBExBCRestriction.BExBCRestrictionMode.None
                    E.EctlText.AccessibleName = cStringParameter & " " & E.mPSParameter.LabelText & ". " & cStringTextBoxNone & " " & cStringTextBoxDefaultValueTogle
                    E.EbtnMoreFH.AccessibleName = WADText("952", "Open custom dialog for parameter &1", E.mPSParameter.LabelText)
                    PSParameterSet.ctlTooltip.SetToolTip(E.EctlText, E.mPSParameter.ValueDescription(False))

                ' Logs the numeric value of the display type so unnamed enum members can still be
                ' identified.
                Case Else
                    Log.Debug.Fail("Unknown paramtertype", "")
                    Log.Push("$ unknown paramtertype  " & E.mPSParameter.DEBUGSTRING & " " & CInt(E.mPSParameter.MDParam.DisplayType))
            End Select
        End If
    End Sub


    Private xOff As Integer = 0

    ''' <summary>
    ''' Left offset in pixels of the color field inside its panel.
    ''' </summary>
    Private Const cColorFieldIndent As Integer = 3

    ' opens F4-Dialog ....
    Friend Shared Sub btnMoreFH_Click(ByVal e As IWADFieldCtl, ByVal sender As Object, ByVal eX As EventArgs)
        ' Exceptions from either path are logged and swallowed, so a failing dialog never reaches
        ' the button's click handler.
        Try
            ' The popup takes its parameter from the text box Tag set by SetNodeCommon; only
            ' PriorUpdate is forwarded, and the handler is removed and the node detached before
            ' disposing, then SetValue redisplays the value.
            If e.mVHSubDialog Then
                Dim considg As New WADdlgParameterPopup()
                considg.SetNode(CType(e.EctlText.Tag, WADcParameterInstance), True)
                AddHandler CType(considg, IWADParameterUC).PriorUpdate, AddressOf e.EchoPriorUpdate
                WADDialogStarter.ShowDialog(CType(considg, Form), Nothing, Nothing, Nothing)
                RemoveHandler CType(considg, IWADParameterUC).PriorUpdate, AddressOf e.EchoPriorUpdate
                considg.DetachNode()
                considg.Dispose()
                considg = Nothing
                SetValue(e)
            Else
                ' The value help is looked up by key; if none is registered, the failure is logged
                ' and no Prior/Post echo is raised.
                Dim ivh As F4DialogReturnValuesService = CType( _
                   F4DefaultServiceProvider.DefInstance.ObtainF4Service("F4:PARAM", Nothing), F4DialogReturnValuesService)
                If ivh Is Nothing Then
                    Log.Push("Value Help 'PARAM' not found !")
                    Return
                Else
                    ' Prior and post updates bracket the value help call even when it returns
                    ' Nothing, so listeners always see a matched pair.
                    e.EchoPriorUpdate2(e, e.mPSParameter)
                    Dim aResult As Object() = ivh.Invoke(New Object() {"F4:PARAMINSTANCE", e.mPSParameter, e.mPSParameter, Nothing}, e.EParentForm)
                    ' A Nothing result, for example a cancelled dialog, skips all refreshing;
                    ' otherwise the drop-down reloads its entries first, then the row refreshes
                    ' through IWADParameterUC, which the row must also implement or the cast
                    ' throws and PostUpdate is skipped.
                    If Not aResult Is Nothing Then
                        If Not e.EctlTSDD Is Nothing Then
                            e.EctlTSDD.RefreshDTS()
                        End If
                        CType(e, IWADParameterUC).RefreshControl()
                        ' For VHDropDown this does not rebuild the drop-down, because SetValue's
                        ' guard sees it already exists.
                        SetValue(e)
                    End If

                    e.EchoPostUpdate2(e, e.mPSParameter)
                End If
            End If
        Catch exc As System.Exception
            Log.Trace.Exception(exc, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each shortcut is tested only while Handled is False, so the first match wins, and a key
    ''' already handled by the caller triggers none of the four actions.
    ''' </summary>
    Friend Shared Sub DispatchKey(ByVal e As IWADFieldCtl, ByVal ev As KeyEventArgs)
        If cHelpBIParameters.isKey(ev) AndAlso Not ev.Handled Then
            LaunchBIDocu(e.mPSParameter.ParamName, EnumHelpServiceType.paramter)
            ev.Handled = True
        End If
        If cHelpBIItems.isKey(ev) AndAlso Not ev.Handled Then
            ' Item help is keyed by the "type" attribute of the parameter's context node rather
            ' than by the parameter name.
            LaunchBIDocu(e.mPSParameter.ContextNode.GetAttribute("type"), EnumHelpServiceType.object_bi)
            ev.Handled = True
        End If
        If cToggleExpertMode.isKey(ev) AndAlso Not ev.Handled Then
            PubSettings.AppSettings.ToggleExpertMode()
            ev.Handled = True
        End If
        If cToggleDisplayMode.isKey(ev) AndAlso Not ev.Handled Then
            PubSettings.AppSettings.ToggleTechNameMode()
            ev.Handled = True
        End If
    End Sub

    ' mouse click in Textelement pos on label is sufficient 
    Friend Shared Sub ctlLabel_Click(ByVal e As IWADFieldCtl, ByVal sender As Object, ByVal eargs As EventArgs)
        ' Focus priority: a drop-down whenever one exists, then an enabled visible color field, an
        ' enabled visible check box, a visible text box even if disabled, an enabled visible
        ' button, and finally the text box regardless.
        If Not e.EctlTSDD Is Nothing Then
            e.EctlTSDD.Focus()
        ElseIf Not e.EctlColField Is Nothing AndAlso e.EctlColField.Enabled _
              AndAlso e.EctlColField.Visible Then
            e.EctlColField.Focus()
        ElseIf e.EctlCheck.Visible AndAlso e.EctlCheck.Enabled Then
            e.EctlCheck.Focus()
        ElseIf e.EctlText.Visible Then
            e.EctlText.Focus()
        ElseIf e.EbtnMoreFH.Visible AndAlso e.EbtnMoreFH.Enabled Then
            e.EbtnMoreFH.Focus()
        Else
            e.EctlText.Focus()
        End If

    End Sub


End Class
