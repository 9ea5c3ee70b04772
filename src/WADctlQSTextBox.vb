' A text box that edits one parameter value and can show that value as unset. The unset state is
' stored as the marker "%NV%" and displayed as IndeterminedText with the not-set colors. Any other
' value is colored by comparing it with IndeterminedText. Programmatic writes raise mInitializing,
' so the TextChanged handler ignores them. User edits clear the unset state, recolor the box and
' push the text into the WADcParameterInstance held in Tag, between PriorUpdate and PostUpdate.
' Double-click or Ctrl+Space resets the value to unset and writes that through
' PSParameterSet.SetTagNode.
Option Explicit On
Option Strict On

Imports com.sap.bi.et.wad.WADServices
Imports System.Runtime.InteropServices
Imports com.sap.bi.et.common
Imports com.sap.bi.et.wad.wadconst
Public Class WADctlQSTextBox : Inherits com.sap.bi.et.common.BExControls.BExBCTextBox
    Public ChangeBCFont As Boolean = True
    Private oOrgChecked As Boolean
    Public IntOnly As Boolean = False
    Friend Event PriorUpdate(ByVal e As Object, ByVal eTag As Object)
    Friend Event PostUpdate(ByVal e As Object, ByVal eTag As Object)
    Private pOrgValue As String
    '###########################################################################################################
    Protected oIndeterminedText As String
    ''' <summary>
    ''' Starts True, so TextChanged is ignored until the first ordinary Text assignment clears it;
    ''' it is raised again around every programmatic write.
    ''' </summary>
    Friend mInitializing As Boolean = True
    Private oIndetermined As Boolean = False
    ''' <summary>
    ''' Reads "%NV%" while unset, whatever is displayed, so comparisons and SetTagNode see the
    ''' marker rather than IndeterminedText.
    ''' </summary>
    Overloads Property Text() As String
        Get
            If oIndetermined Then
                Return "%NV%"
            End If
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            ' OrElse binds looser than AndAlso. "%NV%" always means unset. A value equal to
            ' IndeterminedText counts as unset only when that text is non-empty, so an empty value
            ' with an empty IndeterminedText is stored as an ordinary value.
            If value = "%NV%" OrElse oIndeterminedText <> String.Empty AndAlso value = IndeterminedText Then
                Indetermined = True
            Else
                ' Guards against TextChanged writing this programmatic value back to the
                ' parameter.
                mInitializing = True
                oIndetermined = False
                MyBase.Text = value
                mInitializing = False
            End If
        End Set
    End Property
    Friend Property IndeterminedText() As String
        Get
            Return oIndeterminedText
        End Get
        Set(ByVal value As String)
            oIndeterminedText = value
        End Set
    End Property
    ''' <summary>
    ''' IndeterminedText is assigned first so the Text setter can recognize it; IsNotSet then
    ''' decides the final state, overriding whatever the Text setter inferred.
    ''' </summary>
    Friend Sub Init(ByVal iWPI As WADcParameterInstance)
        Me.IndeterminedText = iWPI.IndeterminedText
        Me.pOrgValue = iWPI.PrevValue
        Me.Text = iWPI.Value
        Me.Indetermined = iWPI.IsNotSet
    End Sub
    Public Sub New()
        MyBase.New()
        Me.UseNativeCasing = False
    End Sub

    ''' <summary>
    ''' Every assignment recolors through SetValue, even when the value does not change.
    ''' </summary>
    Property Indetermined() As Boolean
        Get
            Return oIndetermined
        End Get
        Set(ByVal value As Boolean)
            oIndetermined = value
            SetValue()
        End Set
    End Property
    ''' <summary>
    ''' iSettingDefaultValue is only passed on to SetTextForced. When unset, the box gets the
    ''' not-set colors and shows IndeterminedText with TextChanged suppressed. When set, it gets the
    ''' "different" colors if the text differs from IndeterminedText and the "same" colors
    ''' otherwise. Nothing changes when ChangeBCFont is False.
    ''' </summary>
    Private Sub SetValue(Optional ByVal iSettingDefaultValue As Boolean = False)
        If oIndetermined Then
            If ChangeBCFont Then
                Me.BackColor = WADPropertyGridColors.cBGColorNotSet
                Me.Font = WADPropertyGridColors.cFontNotSet
                Me.ForeColor = WADPropertyGridColors.cFGColorNotSet
                mInitializing = True
                Me.SetTextForced(oIndeterminedText, iSettingDefaultValue)
                mInitializing = False
            End If
        Else
            If ChangeBCFont Then
                If oIndeterminedText <> Me.Text Then
                    Me.BackColor = WADPropertyGridColors.cBGColorDifferent
                    Me.ForeColor = WADPropertyGridColors.cFGColorDifferent
                    Me.Font = WADPropertyGridColors.cFontDifferent
                Else
                    Me.BackColor = WADPropertyGridColors.cBGColorSame
                    Me.ForeColor = WADPropertyGridColors.cFGColorSame
                    Me.Font = WADPropertyGridColors.cFontSame
                End If
            End If
        End If
    End Sub
    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        SetTheDefaultValue()
    End Sub
    ''' <summary>
    ''' The value ends unset. Listeners are notified around the write to the tag node.
    ''' </summary>
    Private Sub SetTheDefaultValue()
        oIndetermined = True
        ' The Text setter already marks the box unset and recolors it; the second SetValue passes
        ' the default-value flag on to SetTextForced.
        Me.Text = "%NV%"
        SetValue(True)
        RaiseEvent PriorUpdate(Me, Me.Tag)
        ' Me.Text reads "%NV%" here, so the tag node receives the marker together with the unset
        ' flag.
        PSParameterSet.SetTagNode(Me, Me.Text, oIndetermined)
        RaiseEvent PostUpdate(Me, Me.Tag)
    End Sub
    ''' <summary>
    ''' Reacts to user edits only, because mInitializing filters out programmatic writes. Tag must
    ''' hold a WADcParameterInstance for the write-back.
    ''' </summary>
    Protected Sub On_TextChanged(ByVal es As Object, ByVal e As EventArgs) Handles Me.TextChanged
        If mInitializing Then Return
        oIndetermined = False
        SetValue()
        RaiseEvent PriorUpdate(Me, Me.Tag)
        CType(Me.Tag, WADcParameterInstance).setValue(Me.Text, oIndetermined)
        RaiseEvent PostUpdate(Me, Me.Tag)
    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
    End Sub
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' While Ctrl is held, base key-press handling is skipped for every character. Only
        ' Ctrl+Space acts: it resets the value to unset and marks the key handled so no space is
        ' inserted.
        If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
            If e.KeyChar = Chr(32) Then
                SetTheDefaultValue()
                e.Handled = True
            End If
        Else
            MyBase.OnKeyPress(e)
        End If
    End Sub
End Class
