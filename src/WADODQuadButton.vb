' Paints a rectangular button by hand: background, black outer frame, two-color bevel, dotted
' focus rectangle and text. Mouse enter and leave set a flag that OnPaint uses to shade the
' background Silver. Neither the flag handlers nor the property setters request a repaint, so
' changes show at the next paint.
Option Strict On

Public Class WADODQuadButton

    Private mColor1 As Color
    Private mColor2 As Color
    Private mColor3 As Color

    Private mHasFocus As Boolean
    Private mMouseOver As Boolean

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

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

        ' Color.Equals also compares known-color identity, so only a BackColor set as
        ' SystemColors.Control itself, not just the same RGB, gets the hover shading.
        If Me.BackColor.Equals(SystemColors.Control) And mMouseOver Then
            e.Graphics.FillRectangle(System.Drawing.Brushes.Silver, 1, 1, Me.Width - 2, Me.Height - 2)
        Else
            Dim b As New SolidBrush(Me.BackColor)
            e.Graphics.FillRectangle(b, 1, 1, Me.Width - 2, Me.Height - 2)
            b.Dispose()
        End If
        e.Graphics.DrawRectangle(Pens.Black, 0, 0, Me.Width - 1, Me.Height - 1)

        ' Color1 draws the inner top and left edges and Color2 the inner bottom and right; for
        ' 80×24 these are row and column 1, then row 22 and column 78, just inside the black
        ' frame.
        Dim p As New Pen(Me.mColor1)
        e.Graphics.DrawLine(p, 1, 1, Me.Width - 2, 1)
        e.Graphics.DrawLine(p, 1, 1, 1, Me.Height - 2)
        p.Dispose()

        p = New Pen(Me.mColor2)
        e.Graphics.DrawLine(p, 0, Me.Height - 2, Me.Width - 2, Me.Height - 2)
        e.Graphics.DrawLine(p, Me.Width - 2, 1, Me.Width - 2, Me.Height - 2)
        p.Dispose()

        ' Drawn when HasFocus is set or the control has input focus; for 80×24 it spans x 2 to 77
        ' and y 2 to 21, inside the bevel.
        If Me.mHasFocus Or Me.Focused Then
            p = New Pen(Color.Black, 1.0F)
            p.DashStyle = Drawing.Drawing2D.DashStyle.Dot
            e.Graphics.DrawRectangle(p, 2, 2, Me.Width - 5, Me.Height - 5)
            p.Dispose()
        End If

        If Me.Text Is Nothing = False Then
            Dim b As New SolidBrush(Me.ForeColor)
            e.Graphics.DrawString(Me.Text, Me.Font, b, 2, -1)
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
