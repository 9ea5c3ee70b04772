' Edits a color-valued parameter in a property grid: a text box shows the color as text, a panel
' shows it as a swatch, and a button or a double-click on the swatch opens a shared color dialog.
' The initial value, typed text and dialog choices all become an ExtendedColor. SetColor then
' writes that color to the parameter instance between PriorUpdate and PostUpdate events and
' refreshes the swatch, text, fonts and tooltip. The mInitializing flag blocks the parameter write
' and the TextChanged handler while the control sets its own text, so its own updates do not feed
' back into themselves. Only the parameterized constructor calls SetNode; the parameterless one
' leaves the parameter unset.
Imports System.Runtime.InteropServices.Marshal
Imports System.Text.RegularExpressions
Imports com.sap.bi.et.wad.wadconst
Imports com.sap.bi.et.wad.WADServices
Imports com.sap.bi.et.common.appl
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing

Partial Public Class CtlColorField
    Implements IWADParameterUC

    ''' <summary>
    ''' Starts True so the SetNode work done during construction neither writes to the parameter nor
    ''' raises update events. SetColor also sets it briefly around its own text assignments so that
    ''' myTextChanged returns at once.
    ''' </summary>
    Private mInitializing As Boolean = True
    Private mAttributeVal As IWADParameterUC

    Public Sub New()
        InitializeComponent()
    End Sub 'New

    ''' <summary>
    ''' Keeps the inner text box's accessible description in step with the control's own.
    ''' </summary>
    Private Property AccessibleDescription As String
        Get
            Return MyBase.AccessibleDescription
        End Get
        Set(value As String)
            MyBase.AccessibleDescription = value
            ctlText.AccessibleDescription = value
        End Set
    End Property

    ''' <summary>
    ''' Position and size are applied before SetNode, and SetNode runs while mInitializing is still
    ''' True, so loading the value does not count as an edit.
    ''' </summary>
    Public Sub New(ByVal iParam As WADcParameterInstance, ByVal iX As Integer, ByVal iY As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer, Optional ByVal iFirstColWidth As Integer = -1)
        InitializeComponent()
        Me.Top = iY
        Me.Left = iX
        MyBase.Width = iWidth
        MyBase.Height = iHeight
        SetNode(iParam)
        mInitializing = False
    End Sub

    Friend Event PostUpdate As IWADParameterUC.PostUpdateEventHandler Implements IWADParameterUC.PostUpdate
    Friend Event PriorUpdate As IWADParameterUC.PriorUpdateEventHandler Implements IWADParameterUC.PriorUpdate
    Friend Event DisplayParameterExplanation As IWADParameterUC.DisplayParameterExplanationEventHandler Implements IWADParameterUC.DisplayParameterExplanation
    ''' <summary>
    ''' The echo handlers re-raise child events with this control as sender, so listeners only ever
    ''' see the parameter control.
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
    ''' The sender must be a Control and the tag a WADcParameterInstance, or the CType casts throw
    ''' InvalidCastException.
    ''' </summary>
    Private Sub EchoPriorUpdate2(ByVal e As Object, ByVal eTag As Object)
        RaiseEvent PriorUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, System.Windows.Forms.Control), CType(eTag, WADServices.WADcParameterInstance)))
    End Sub

    Private Sub EchoPostUpdate2(ByVal e As Object, ByVal eTag As Object)
        RaiseEvent PostUpdate(Me, New IPUCUpdateChangeEventArgs(Me, CType(e, System.Windows.Forms.Control), CType(eTag, WADServices.WADcParameterInstance)))
    End Sub

    Friend ReadOnly Property UC() As System.Windows.Forms.Control Implements IWADParameterUC.UC
        Get
            Return Me
        End Get
    End Property

    Friend Event UCSizeChanged As IWADParameterUC.UCSizeChangedEventHandler Implements IWADParameterUC.UCSizeChanged

    ''' <summary>
    ''' The height is fixed at 16 and the setter throws for any other value, which matches
    ''' CanYShrink returning False; layout code may only change the width.
    ''' </summary>
    Public Overloads Property Height() As Integer Implements IWADParameterUC.Height
        Get
            Return 16
        End Get
        Set(ByVal Value As Integer)
            If Value <> 16 Then
                Throw New WADServices.ParameterSetResizeException("Height must be fixed" + Value.ToString)
            End If
        End Set
    End Property

    Public Overloads Property Width() As Integer Implements IWADParameterUC.Width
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
            Return False
        End Get
    End Property

    Public Sub ForceReSize(ByVal iWidth As Integer, ByVal iheight As Integer) Implements IWADParameterUC.ForceReSize
    End Sub

    ''' <summary>
    ''' The parameter instance being edited, read by SetValue, SetColor and the focus handler.
    ''' </summary>
    Dim mPSParameter As WADcParameterInstance

    ''' <summary>
    ''' The raw parameter value goes into the text box while mInitializing is True, so myTextChanged
    ''' ignores it; SetValue then parses it.
    ''' </summary>
    Private Sub SetNode(ByVal iel As WADServices.WADcParameterInstance)
        mPSParameter = iel
        MyBase.Height = 16
        ctlText.Text = mPSParameter.Value
        MyBase.Height = 16
        Me.SetValue()
    End Sub

    ''' <summary>
    ''' oOrgColor holds the parameter's previous value and is shown whenever the current color is
    ''' Empty. oIndetermined starts True, so the dialog opens on oOrgColor until a color has been
    ''' chosen.
    ''' </summary>
    Protected oOrgColor As New ExtendedColor(Drawing.Color.Transparent)
    Protected oColor As New ExtendedColor(Drawing.Color.Transparent)
    Protected oIndetermined As Boolean = True
    ''' <summary>
    ''' Setting this calls SetColor, which writes oColor to the parameter once construction has
    ''' finished.
    ''' </summary>
    Public Property Indetermined() As Boolean
        Get
            Return oIndetermined
        End Get
        Set(ByVal value As Boolean)
            oIndetermined = value
            SetColor()
        End Set
    End Property

    ''' <summary>
    ''' IsNotSet is checked first, so a parameter that is not set gets not-set styling even if it is
    ''' also marked different.
    ''' </summary>
    Friend Shared Sub SetBCFont(ByVal i As System.Windows.Forms.Control, ByVal iPSPar As WADcParameterInstance)
        If iPSPar.IsNotSet Then
            i.Font = WADPropertyGridColors.cFontNotSet
            i.BackColor = WADPropertyGridColors.cBGColorNotSet
        Else
            If iPSPar.IsDifferent Then
                i.Font = WADPropertyGridColors.cFontDifferent
                i.BackColor = WADPropertyGridColors.cBGColorDifferent
            Else
                i.Font = WADPropertyGridColors.cFontSame
                i.BackColor = WADPropertyGridColors.cBGColorSame
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same three-way choice as SetBCFont, but it leaves the back color untouched.
    ''' </summary>
    Friend Shared Sub SetFont(ByVal i As System.Windows.Forms.Control, ByVal iPSPar As WADcParameterInstance)
        If iPSPar.IsNotSet Then
            i.Font = WADPropertyGridColors.cFontNotSet
        Else
            If iPSPar.IsDifferent Then
                i.Font = WADPropertyGridColors.cFontDifferent
            Else
                i.Font = WADPropertyGridColors.cFontSame
            End If
        End If
    End Sub

    Private Sub SetValue()
        SetBCFont(ctlText, mPSParameter)
        SetBCFont(Me, mPSParameter)

        ' Both colors are re-read from the parameter, so the previous value and the current value
        ' can differ.
        oOrgColor = New ExtendedColor(mPSParameter.PrevValue)
        oColor = New ExtendedColor(mPSParameter.Value)
        Me.SetColor()
        PSParameterSet.ctlTooltip.SetToolTip(Me, mPSParameter.ValueDescription(False))
    End Sub

    ''' <summary>
    ''' Pass iTyped as True from the typing path, so the text box is not rewritten under the caret.
    ''' </summary>
    Private Sub SetColor(Optional ByVal iTyped As Boolean = False)
        If mInitializing = False Then
            RaiseEvent PriorUpdate(Me, New IPUCUpdateChangeEventArgs(Me, Me, mPSParameter))

            ' The second argument is True when oColor is Empty. That happens when the text was
            ' "%NV%" or matched no known format.
            mPSParameter.setValue(oColor.ToColorValueString(), oColor.GetColor.Equals(Drawing.Color.Empty))
            RaiseEvent PostUpdate(Me, New IPUCUpdateChangeEventArgs(Me, Me, mPSParameter))
        End If

        ' For an Empty color the swatch falls back to the previous value, and the text shows that
        ' value followed by the default marker.
        If oColor.GetColor.Equals(Drawing.Color.Empty) Then
            ctlPanel.BackColor = oOrgColor.GetColor()
            mInitializing = True
            ctlText.Text = oOrgColor.ToColorTextString & " " & WADR3Text.cDEFAULT
            mInitializing = False
        Else
            ctlPanel.BackColor = oColor.GetColor()
            mInitializing = True
            ' Text the user is typing stays as typed, so the caret and further keys are kept.
            If Not iTyped Then ctlText.Text = oColor.ToColorTextString()
            mInitializing = False
        End If
        SetBCFont(ctlText, mPSParameter)
        SetBCFont(Me, mPSParameter)
        PSParameterSet.ctlTooltip.SetToolTip(Me, mPSParameter.ValueDescription(False))
    End Sub

    Private Function ToColor(ByVal iStr As String) As ExtendedColor
        Return New ExtendedColor(iStr)
    End Function

    ''' <summary>
    ''' While indetermined the dialog starts from the original color, otherwise from the current
    ''' one.
    ''' </summary>
    Public Sub btnMoreClicked(ByVal e As Object, ByVal iargs As System.EventArgs) Handles btnMore.Click
        If Me.Indetermined Then
            PSParameterSet.cColorDialog1.Color = oOrgColor.GetColor()
        Else
            PSParameterSet.cColorDialog1.Color = oColor.GetColor()
        End If

        If WADDialogStarter.ShowDialog(PSParameterSet.cColorDialog1, Nothing, Nothing, True) = DialogResult.OK Then
            ' Clearing Indetermined already calls SetColor with the old oColor. An OK therefore
            ' raises two PriorUpdate/PostUpdate pairs, and only the second carries the chosen
            ' color.
            Me.Indetermined = False
            oColor = New ExtendedColor(PSParameterSet.cColorDialog1.Color)
            ' Clears any red left from invalid typing, since a dialog choice is always parseable.
            ctlText.ForeColor = Drawing.Color.Black
            SetColor()
        End If
    End Sub

    Public Sub btnLabelClicked(ByVal e As Object, ByVal iargs As System.EventArgs) Handles ctlPanel.DoubleClick
        Me.btnMoreClicked(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Text that does not parse turns red and leaves oColor and the parameter unchanged. For
    ''' example, "#12" stays red, while "#123456" becomes RGB 0x12, 0x34, 0x56 and is written at
    ''' once.
    ''' </summary>
    Public Sub myTextChanged(ByVal e As Object, ByVal iArgs As System.EventArgs) Handles ctlText.TextChanged
        If mInitializing Then Return

        Dim tColor As New ExtendedColor(ctlText.Text)
        If tColor.GetColor.Equals(Drawing.Color.Empty) Then
            ctlText.ForeColor = Drawing.Color.Red
        Else
            oColor = tColor
            SetColor(True)
            ctlText.ForeColor = Drawing.Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Forwards the refresh to any child controls that implement the parameter interface.
    ''' </summary>
    Friend Sub RefreshControl()
        Dim e As Control
        For Each e In Controls
            If TypeOf e Is IWADParameterUC Then
                CType(e, IWADParameterUC).RefreshControl()
            End If
        Next
    End Sub
    Private Sub IWADParameterUC_RefreshControl() Implements IWADParameterUC.RefreshControl
        RefreshControl()
    End Sub

    ''' <summary>
    ''' Drops the reference to the parameter; handlers that read mPSParameter need a node before
    ''' they run again.
    ''' </summary>
    Friend Sub DetachNode()
        Try
            mPSParameter = Nothing
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub
    Private Sub IWADParameter_DetachNode() Implements IWADParameterUC.DetachNode
        DetachNode()
    End Sub

    ''' <summary>
    ''' Focus on either the control or its text box shows the parameter's explanation.
    ''' </summary>
    Private Sub CtlColorField_GotFocus(sender As Object, e As EventArgs) Handles MyBase.GotFocus, ctlText.GotFocus
        RaiseEvent DisplayParameterExplanation(Me, New IParameterExplanationEventArgs(mPSParameter))
    End Sub

    ''' <summary>
    ''' Only logs a debug failure message; the edited parameter is not replaced.
    ''' </summary>
    Public Sub setNodeAgain(iNewWadParameterInstance As WADServices.WADcParameterInstance) Implements IWADParameterUC.setNodeAgain
        Log.Debug.Fail("NIY: setNodeAgain" & Me.GetType.Name, "")
    End Sub

    ''' <summary>
    ''' Mirrors the enabled state onto the text box and button and switches the text back color
    ''' between the read-only and entry colors.
    ''' </summary>
    Private Sub CtlColorField_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
        If Me.Enabled = False Then
            Me.ctlText.Enabled = False
            btnMore.Enabled = False
            ctlText.BackColor = WADPropertyGridColors.cBGColorReadonly
        Else
            Me.ctlText.Enabled = True
            btnMore.Enabled = True
            ctlText.BackColor = WADPropertyGridColors.cBGColorEntry
        End If
    End Sub

    ''' <summary>
    ''' Wraps a Color together with flags that record how it was parsed. The value string ("-2",
    ''' "-1") and the display text ("automatic", "transparent") can then keep the form the user
    ''' gave.
    ''' </summary>
    Protected Class ExtendedColor
        Private mColor As Drawing.Color
        Friend mNamedColor As Boolean
        Friend mHexNumber As Boolean
        Friend mAutomatic As Boolean
        Friend mTransparent As Boolean

        Public Sub New(ByVal iColor As Drawing.Color)
            mColor = iColor
        End Sub

        Public Sub New(ByVal iStr As String)
            ' "%NV%" stays Empty because it contains no hex pairs and is not a known color name.
            If iStr = "%NV%" Then
                mNamedColor = False
                mColor = System.Drawing.Color.Empty
            End If

            ' iStr must not be Nothing, or ToLower throws. Input that matches no check keeps the
            ' default Color.Empty. Checks run in order, and a later match overwrites mColor; only
            ' a known name is not read again as hex.
            If iStr.ToLower = "automatic" Or iStr = "-2" Then
                mColor = System.Drawing.Color.Transparent
                mAutomatic = True
            End If

            If iStr.ToLower = "transparent" Or iStr = "-1" Then
                mColor = System.Drawing.Color.Transparent
                mTransparent = True
            End If

            ' Color.FromName returns a zero-alpha color for unknown names, so a nonzero alpha
            ' marks a known name. "Transparent" has zero alpha and is handled by the earlier check
            ' instead.
            Dim tColor1 As System.Drawing.Color = System.Drawing.Color.FromName(iStr)
            If tColor1.A <> 0 Then
                mNamedColor = True
                mColor = tColor1
            End If

            ' Handle 4 formats #FFFFFF  FFFFFF (FFFFLL0) ((FFFFFF))
            Dim M As Match = Regex.Match(iStr, "[^0-9A-Fa-f]*([0-9A-Fa-f]{2})[^0-9A-Fa-f]*([0-9A-Fa-f]{2})[^0-9A-Fa-f]*([0-9A-Fa-f]{2})")
            If M.Success AndAlso Not mNamedColor Then
                Dim R As Integer = Integer.Parse(M.Groups(1).Value, System.Globalization.NumberStyles.HexNumber)
                Dim G As Integer = Integer.Parse(M.Groups(2).Value, System.Globalization.NumberStyles.HexNumber)
                Dim B As Integer = Integer.Parse(M.Groups(3).Value, System.Globalization.NumberStyles.HexNumber)
                ' Two hex digits can be at most 255, so this check passes whenever the match
                ' succeeds.
                If (R <= 255 And G <= 255 And B <= 255) Then
                    mHexNumber = True
                    mColor = System.Drawing.Color.FromArgb(R, G, B)
                End If
            End If
        End Sub

        Friend ReadOnly Property GetColor() As Drawing.Color
            Get
                Return mColor
            End Get
        End Property
        ''' <summary>
        ''' A color built by FromArgb has an eight-digit lowercase ARGB Name. For example,
        ''' RGB(255,128,0) has the Name "ffff8000", from which the opaque "ff" is stripped to give
        ''' "#FF8000". Named colors return their name, such as "Red".
        ''' </summary>
        Friend Function ToColorValueString() As String
            If Me.mAutomatic = True Then Return "-2"
            If Me.mTransparent = True Then Return "-1"
            If mColor.Equals(Drawing.Color.Transparent) Then Return "%NV%"
            Dim W As String = mColor.Name
            If W.StartsWith("ff") Then Return "#" & W.Substring(2).ToUpper
            Return W
        End Function

        ''' <summary>
        ''' Same mapping as ToColorValueString, except that words replace the codes "-2" and "-1"
        ''' for display in the text box.
        ''' </summary>
        Friend Function ToColorTextString() As String
            If Me.mAutomatic = True Then Return "automatic"
            If Me.mTransparent = True Then Return "transparent"
            If mColor.Equals(Drawing.Color.Transparent) Then Return "%NV%"
            Dim W As String = mColor.Name
            If W.StartsWith("ff") Then Return "#" & W.Substring(2).ToUpper
            Return W
        End Function
    End Class

End Class
