' Paints a rectangular button by hand: background with Silver hover shading, black outer frame,
' two-color bevel, dotted focus rectangle and text. The bevel colors default to the system's light
' and dark control colors, and TextKickX and TextKickY shift the text. Mouse enter and leave only
' set the hover flag, and setters only store values, so each change shows at the next paint.
Option Strict On

Public Class WADODQuadButton2

    ''' <summary>
    ''' Pixel offsets added to the text origin (2, -1) in OnPaint; TextKickX 3 and TextKickY 2 put
    ''' the text at (5, 1), and negative values move it left or up.
    ''' </summary>
    Private mTextKickY As Integer = 0
    Private mTextKickX As Integer = 0

    ''' <summary>
    ''' Defaults give a light top-left and dark bottom-right bevel from the system palette.
    ''' </summary>
    Private mColor1 As Color = System.Drawing.SystemColors.ControlLightLight
    Private mColor2 As Color = System.Drawing.SystemColors.ControlDarkDark
    Private mColor3 As Color = System.Drawing.Color.Silver

    Private mHasFocus As Boolean
    Private mMouseOver As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Property TextKickY() As Integer
        Get
            TextKickY = mTextKickY
        End Get
        Set(ByVal Value As Integer)
            mTextKickY = Value
        End Set
    End Property

    Public Property TextKickX() As Integer
        Get
            TextKickX = mTextKickX
        End Get
        Set(ByVal Value As Integer)
            mTextKickX = Value
        End Set
    End Property

    Public Property Color1() As Color
        Get
            Color1 = mColor1
        End Get
        Set(ByVal Value As Color)
            mColor1 = Value
        End Set
    End Property

    Public Property Color2() As Color
        Get
            Color2 = mColor2
        End Get
        Set(ByVal Value As Color)
            mColor2 = Value
        End Set
    End Property

    Public Property Color3() As Color
        Get
            Color3 = mColor3
        End Get
        Set(ByVal Value As Color)
            mColor3 = Value
        End Set
    End Property

    ' Not used right now, since OnEnter and OnLeave seems to cause problems with "Next Control"
    ' on the Mouse Side
    Public Property HasFocus() As Boolean
        Get
            HasFocus = mHasFocus
        End Get
        Set(ByVal Value As Boolean)
            mHasFocus = Value
        End Set
    End Property


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' Hover shading applies only when BackColor is the SystemColors.Control known color, since
        ' Color.Equals compares identity as well as ARGB value.
        If Me.BackColor.Equals(SystemColors.Control) And mMouseOver Then
            e.Graphics.FillRectangle(System.Drawing.Brushes.Silver, 1, 1, Me.Width - 2, Me.Height - 2)
        Else
            Dim b As New SolidBrush(Me.BackColor)
            e.Graphics.FillRectangle(b, 1, 1, Me.Width - 2, Me.Height - 2)
            b.Dispose()
        End If
        e.Graphics.DrawRectangle(Pens.Black, 0, 0, Me.Width - 1, Me.Height - 1)

        ' For 80×24, Color1 covers row 1 and column 1 and Color2 covers row 22 and column 78,
        ' inside the black frame at the outer edge.
        Dim p As New Pen(Me.mColor1)
        e.Graphics.DrawLine(p, 1, 1, Me.Width - 2, 1)
        e.Graphics.DrawLine(p, 1, 1, 1, Me.Height - 2)
        p.Dispose()

        p = New Pen(Me.mColor2)
        e.Graphics.DrawLine(p, 0, Me.Height - 2, Me.Width - 2, Me.Height - 2)
        e.Graphics.DrawLine(p, Me.Width - 2, 1, Me.Width - 2, Me.Height - 2)
        p.Dispose()

        ' Drawn when HasFocus is set or the control has input focus, spanning x 2 to 77 and y 2 to
        ' 21 for 80×24.
        If Me.mHasFocus Or Me.Focused Then
            p = New Pen(Color.Black, 1.0F)
            p.DashStyle = Drawing.Drawing2D.DashStyle.Dot
            e.Graphics.DrawRectangle(p, 2, 2, Me.Width - 5, Me.Height - 5)
            p.Dispose()
        End If

        If Me.Text Is Nothing = False Then
            Dim b As New SolidBrush(Me.ForeColor)
            e.Graphics.DrawString(Me.Text, Me.Font, b, 2 + mTextKickX, -1 + mTextKickY)
            b.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' The flag is read by the next OnPaint; nothing here requests that paint.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseEnter(eventargs)
        mMouseOver = True
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseLeave(eventargs)
        mMouseOver = False
    End Sub
End Class
