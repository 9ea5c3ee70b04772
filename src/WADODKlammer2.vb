' Paints a corner shape chosen by DrawingType, filling with ColorFill and outlining with
' ColorLine, with all geometry recomputed from Width and Height on every paint. Ellipse2 fills the
' quarter ellipse and then outlines its curve, and DiagCirc2 does the same for the diagonal shape.
' A Resize handler invalidates the control so the shape is redrawn at the new size, while property
' setters only store values that show at the next paint.
Option Strict On

Public Class WADODKlammer2

    ''' <summary>
    ''' Ellipse2 is 5 and no member is 4; a value outside these, set through a cast, matches no Case
    ''' and leaves only the base painting.
    ''' </summary>
    Public Enum EnumDrawingType
        Ellipse = 0
        DiagCirc = 1
        DiagCircLine = 2
        DiagCirc2 = 3
        Ellipse2 = 5
    End Enum

    Private mColor1 As Color
    Private mColor2 As Color
    Private mHasFocus As Boolean
    Private mDrawingType As EnumDrawingType

    Private mMouseOver As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Backs mColor1, the pen color for every arc and line.
    ''' </summary>
    Public Property ColorLine() As Color
        Get
            ColorLine = mColor1
        End Get
        Set(ByVal Value As Color)
            mColor1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Backs mColor2, the brush color for every filled pie and polygon.
    ''' </summary>
    Public Property ColorFill() As Color
        Get
            ColorFill = mColor2
        End Get
        Set(ByVal Value As Color)
            mColor2 = Value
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

    Public Property DrawingType() As EnumDrawingType
        Get
            DrawingType = mDrawingType
        End Get
        Set(ByVal Value As EnumDrawingType)
            mDrawingType = Value
        End Set
    End Property


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)


        Select Case mDrawingType

            Case EnumDrawingType.Ellipse
                Dim b As New SolidBrush(Me.mColor2)
                e.Graphics.FillPie(b, 0, 0 - Me.Height, 2 * Me.Width, 2 * Me.Height, 90.0F, 90.0F)
                b.Dispose()
            ' Fills as in Ellipse, then draws the arc of the same bounding box, (0, -Height,
            ' 2×Width, 2×Height) centered on the top-right corner, so the curved edge gets a
            ' ColorLine outline.
            Case EnumDrawingType.Ellipse2
                Dim b As New SolidBrush(Me.mColor2)
                e.Graphics.FillPie(b, 0, 0 - Me.Height, 2 * Me.Width, 2 * Me.Height, 90.0F, 90.0F)
                b.Dispose()

                Dim p As New Pen(Me.mColor1)
                e.Graphics.DrawArc(p, 0, 0 - Me.Height, 2 * Me.Width, 2 * Me.Height, 90.0F, 90.0F)
                p.Dispose()

            Case EnumDrawingType.DiagCirc
                Dim b As New SolidBrush(Me.mColor2)
                Dim rad As Integer = Me.Width \ 3
                ' For 30×60 the quarter circle sits in box (20, 40, 20, 20) centered at (30, 50),
                ' and the polygon (0,0), (30,0), (30,50), (20,50) joins it to the top-left corner
                ' with a diagonal edge.
                e.Graphics.FillPie(b, Me.Width * 2 \ 3, CInt(Me.Height - 2 * Me.Width / 3), _
                                            CInt(2 * Me.Width / 3), CInt(2 * Me.Width / 3), 90.0F, 90.0F)
                e.Graphics.FillPolygon(b, New PointF() {New PointF(0, 0), New PointF(Me.Width, 0), _
                        New PointF(Me.Width, Me.Height - rad), New PointF(Me.Width - rad, Me.Height - rad)})
                b.Dispose()

            Case EnumDrawingType.DiagCirc2
                Dim b As New SolidBrush(Me.mColor2)
                Dim rad As Integer = Me.Width \ 3
                e.Graphics.FillPie(b, Me.Width * 2 \ 3, CInt(Me.Height - 2 * Me.Width / 3), _
                                            CInt(2 * Me.Width / 3), CInt(2 * Me.Width / 3), 90.0F, 90.0F)
                e.Graphics.FillPolygon(b, New PointF() {New PointF(0, 0), New PointF(Me.Width, 0), _
                        New PointF(Me.Width, Me.Height - rad), New PointF(Me.Width - rad, Me.Height - rad)})
                b.Dispose()

                Dim p As New Pen(Me.mColor1)
                e.Graphics.DrawArc(p, Me.Width * 2 \ 3, CInt(Me.Height - 2 * Me.Width / 3), _
                                            CInt(2 * Me.Width / 3), CInt(2 * Me.Width / 3), 90.0F, 90.0F)
                ' The line ends at (Width*2\3, Height - Width\3), the arc's left end, so line and
                ' arc form one continuous edge.
                e.Graphics.DrawLine(p, 0, 0, Me.Width * 2 \ 3, Me.Height - Me.Width \ 3)
                p.Dispose()

            Case EnumDrawingType.DiagCircLine
                Dim p As New Pen(Me.mColor1)
                e.Graphics.DrawArc(p, Me.Width * 2 \ 3, CInt(Me.Height - 2 * Me.Width / 3), _
                                            CInt(2 * Me.Width / 3), CInt(2 * Me.Width / 3), 90.0F, 90.0F)
                e.Graphics.DrawLine(p, 0, 0, Me.Width * 2 \ 3, Me.Height - Me.Width \ 3)
                p.Dispose()

        End Select

    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseEnter(eventargs)
        mMouseOver = True
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseLeave(eventargs)
        mMouseOver = False
    End Sub


    ''' <summary>
    ''' Invalidate marks the whole control for repainting, so the size-dependent shape is redrawn
    ''' after every resize.
    ''' </summary>
    Private Sub WADODKlammer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Invalidate()
    End Sub
End Class
