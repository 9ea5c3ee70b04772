' Paints a button with no black frame, so the two-color bevel sits on the outermost pixels, then
' an optional image and the text on top. Background hover shading needs BackColor to be the
' SystemColors.Control known color and the mouse flag set by enter and leave. Setters and mouse
' handlers only store state, so changes appear at the next paint.
Option Strict On

Public Class WADODQuadButtonBorderlessImage

    Private mTextKickY As Integer = 0
    Private mTextKickX As Integer = 0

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

        ' Color.Equals compares known-color identity too, so only BackColor set as
        ' SystemColors.Control gets the Silver hover fill.
        If Me.BackColor.Equals(SystemColors.Control) And mMouseOver Then
            e.Graphics.FillRectangle(System.Drawing.Brushes.Silver, 0, 0, Me.Width - 1, Me.Height - 1)
        Else
            Dim b As New SolidBrush(Me.BackColor)
            e.Graphics.FillRectangle(b, 0, 0, Me.Width - 1, Me.Height - 1)
            b.Dispose()
        End If

        ' For 80×24, Color1 covers row 0 and column 0, and Color2 covers row 23 and column 79,
        ' overwriting the two shared corner pixels.
        Dim p As New Pen(Me.mColor1)
        e.Graphics.DrawLine(p, 0, 0, Me.Width - 1, 0)
        e.Graphics.DrawLine(p, 0, 0, 0, Me.Height - 1)
        p.Dispose()

        p = New Pen(Me.mColor2)
        e.Graphics.DrawLine(p, 0, Me.Height - 1, Me.Width - 1, Me.Height - 1)
        e.Graphics.DrawLine(p, Me.Width - 1, 0, Me.Width - 1, Me.Height - 1)
        p.Dispose()

        If Me.mHasFocus Or Me.Focused Then
            p = New Pen(Color.Black, 1.0F)
            p.DashStyle = Drawing.Drawing2D.DashStyle.Dot
            ' Spans x 1 to 78 and y 1 to 22 for 80×24, one pixel inside the bevel.
            e.Graphics.DrawRectangle(p, 1, 1, Me.Width - 3, Me.Height - 3)
            p.Dispose()
        End If

        ' The image is drawn at the top-left corner at its own size, not stretched to the control.
        ' It comes after the bevel and focus rectangle, so it covers them where it overlaps, and
        ' before the text, so the text stays on top.
        If Not Me.Image Is Nothing Then
            e.Graphics.DrawImage(Me.Image, New System.Drawing.PointF(0.0F, 0.0F))
        End If
        ' Not applies to the whole Is test, so text is drawn whenever Text is not Nothing,
        ' starting at (1 + TextKickX, -1 + TextKickY).
        If Not Me.Text Is Nothing Then
            Dim b As New SolidBrush(Me.ForeColor)
            e.Graphics.DrawString(Me.Text, Me.Font, b, 1 + mTextKickX, -1 + mTextKickY)
            b.Dispose()
        End If

    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseEnter(eventargs)
        mMouseOver = True
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseLeave(eventargs)
        mMouseOver = False
    End Sub

End Class
