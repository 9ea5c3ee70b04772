' Paints a corner shape chosen by DrawingType, with every coordinate recomputed from Width and
' Height at each paint. The Ellipse and DiagCirc cases fill with Color2, DiagCircLine outlines
' with Color1, and DiagCirc2 does both. The Image case instead paints two bitmaps that the shared
' constructor loads once for all instances. Setting a property only stores its value, so the
' change appears at the next paint.
Option Strict On
Imports BExCommon

Public Class WADODKlammer

    Public Enum EnumDrawingType
        Ellipse = 0
        DiagCirc = 1
        DiagCircLine = 2
        DiagCirc2 = 3
        Image = 4
    End Enum

    Private mColor1 As Color
    Private mColor2 As Color
    Private mHasFocus As Boolean
    Private mDrawingType As EnumDrawingType

    Private mMouseOver As Boolean

    ''' <summary>
    ''' ResizeRedraw repaints the whole control after a resize, which the shapes need because all
    ''' their coordinates scale with Width and Height.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        '??? optimize drawing of control
        Me.ResizeRedraw = True
    End Sub

    ''' <summary>
    ''' Runs once before the class is first used, so both bitmaps are loaded and passed through
    ''' PropColors.ExchangeColor a single time and then shared by every instance. The Image case
    ''' reads them without a null check, so both resource names must resolve.
    ''' </summary>
    Shared Sub New()

        Dim rm As System.Resources.ResourceManager = New System.Resources.ResourceManager("com.sap.bi.et.wad.prop3.WADQUAD", System.Reflection.Assembly.GetExecutingAssembly)
        smImgTop = CType(rm.GetObject("IMGTOP"), Bitmap)
        smImgBottom = CType(rm.GetObject("IMGBOTTOM"), Bitmap)

        PropColors.ExchangeColor(smImgTop, ColorTranslator.FromHtml("#D4D0C8"), Color.White)
        PropColors.ExchangeColor(smImgBottom, ColorTranslator.FromHtml("#D4D0C8"), Color.White)

        PropColors.ExchangeColor(smImgTop, ColorTranslator.FromHtml("#C0C0C0"), Color.White)
        PropColors.ExchangeColor(smImgBottom, ColorTranslator.FromHtml("#C0C0C0"), Color.White)

        PropColors.ExchangeColor(smImgTop, ColorTranslator.FromHtml("#404040"), Color.White)
        PropColors.ExchangeColor(smImgBottom, ColorTranslator.FromHtml("#404040"), Color.White)

        PropColors.ExchangeColor(smImgTop, ColorTranslator.FromHtml("#225A8D"), SystemColors.Highlight)
        PropColors.ExchangeColor(smImgBottom, ColorTranslator.FromHtml("#225A8D"), SystemColors.Highlight)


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

    Protected Sub OnPaintXXX(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub


    ' Image loader
    Public Shared smImgTop As Bitmap
    ''' <summary>
    ''' Public and shared, so replacing either image changes what every instance paints in the Image
    ''' case.
    ''' </summary>
    Public Shared smImgBottom As Bitmap
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        Select Case mDrawingType

            Case EnumDrawingType.Ellipse
                Dim b As New SolidBrush(Me.Color2)
                ' The bounding box is twice the control's size and centered on the top-right
                ' corner, so the sweep from 90° (bottom) to 180° (left) fills the quarter ellipse
                ' from (Width, Height) to (0, 0); for 30×60 the box is (0, -60, 60, 120).
                e.Graphics.FillPie(b, 0, 0 - Me.Height, 2 * Me.Width, 2 * Me.Height, 90.0F, 90.0F)
                b.Dispose()
            Case EnumDrawingType.DiagCirc
                Dim b As New SolidBrush(Me.Color2)
                Dim rad As Integer = Me.Width \ 3
                ' For 30×60, rad is 10 and the pie box is (20, 40, 20, 20), a quarter circle
                ' centered at (30, 50); the polygon (0,0), (30,0), (30,50), (20,50) fills above
                ' it, giving a diagonal edge from the top-left corner that curves into the
                ' bottom-right.
                e.Graphics.FillPie(b, Me.Width * 2 \ 3, CInt(Me.Height - 2 * Me.Width / 3), _
                                            CInt(2 * Me.Width / 3), CInt(2 * Me.Width / 3), 90.0F, 90.0F)
                e.Graphics.FillPolygon(b, New PointF() {New PointF(0, 0), New PointF(Me.Width, 0), _
                        New PointF(Me.Width, Me.Height - rad), New PointF(Me.Width - rad, Me.Height - rad)})
                b.Dispose()
            Case EnumDrawingType.Image

                ' Only the first pixel row of smImgTop is stretched over the full height, at the
                ' image's own width.
                e.Graphics.DrawImage(smImgTop, _
                                     New Rectangle(0, 0, smImgTop.Width, Me.Height), _
                                     New Rectangle(0, 0, smImgTop.Width, 1), _
                                     GraphicsUnit.Pixel)

                ' Drawn second at natural size, so the bottom image sits over the stretched strip
                ' along the bottom edge.
                e.Graphics.DrawImage(smImgBottom, _
                                     New Rectangle(0, Me.Height - smImgBottom.Height, _
                                               smImgBottom.Width, smImgBottom.Height))


            Case EnumDrawingType.DiagCirc2
                Dim b As New SolidBrush(Me.Color2)
                Dim rad As Integer = Me.Width \ 3
                e.Graphics.FillPie(b, Me.Width * 2 \ 3, CInt(Me.Height - 2 * Me.Width / 3), _
                                            CInt(2 * Me.Width / 3), CInt(2 * Me.Width / 3), 90.0F, 90.0F)
                e.Graphics.FillPolygon(b, New PointF() {New PointF(0, 0), New PointF(Me.Width, 0), _
                        New PointF(Me.Width, Me.Height - rad), New PointF(Me.Width - rad, Me.Height - rad)})
                b.Dispose()

                Dim p As New Pen(Me.Color1)
                e.Graphics.DrawArc(p, Me.Width * 2 \ 3, CInt(Me.Height - 2 * Me.Width / 3), _
                                            CInt(2 * Me.Width / 3), CInt(2 * Me.Width / 3), 90.0F, 90.0F)
                ' Ends at (Width*2\3, Height - Width\3), which is (20, 50) for 30×60 and also the
                ' arc's left end, so line and arc trace one continuous edge in Color1 over the
                ' fill.
                e.Graphics.DrawLine(p, 0, 0, Me.Width * 2 \ 3, Me.Height - Me.Width \ 3)
                p.Dispose()

            Case EnumDrawingType.DiagCircLine
                Dim p As New Pen(Me.Color1)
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


End Class
