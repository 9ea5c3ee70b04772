' Defines two owner-drawn Button subclasses that paint over the base button's rendering in a fixed
' order: background fill, image, optional dotted focus rectangle, then text. Mouse enter and leave
' set a hover flag that the next OnPaint reads to choose a silver highlight. The second class also
' draws a black border and a two-tone bevel from Color1 and Color2, and shifts its text by
' adjustable pixel offsets.
Imports System.ComponentModel
Imports com.sap.bi.et.wad.WADServices

#Region "EventArgs"

#End Region

#Region "Controls"
''' <summary>
''' Draws no border, and uses the Image property ahead of ImageList.
''' </summary>
Public Class WADODQuadIconButton
	Inherits Button

	Sub New()
		InitializeComponent()

	End Sub

	'UserControl1 overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' Designer components are released only when disposing is True, while the base Dispose
		' runs on both paths.
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()

			End If
		End If
		MyBase.Dispose(disposing)

	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		components = New System.ComponentModel.Container()

	End Sub

	Public Property Color1() As Color
		Get
			Return mColor1

		End Get
		Set(ByVal Value As Color)
			mColor1 = Value

		End Set
	End Property

	Public Property Color2() As Color
		Get
			Return mColor2

		End Get
		Set(ByVal Value As Color)
			mColor2 = Value

		End Set
	End Property

	Public Property Color3() As Color
		Get
			Return mColor3

		End Get
		Set(ByVal Value As Color)
			mColor3 = Value

		End Set
	End Property

	''' <summary>
	''' Lets a caller force the focus rectangle on; OnPaint ORs it with the real Focused state.
	''' </summary>
	Public Property HasFocus() As Boolean
		Get
			Return mHasFocus

		End Get
		Set(ByVal Value As Boolean)
			mHasFocus = Value

		End Set
	End Property

	Private mColor1, mColor2, mColor3 As Color
	Private mHasFocus As Boolean

	Private mMouseOver As Boolean

	Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
		MyBase.OnPaint(e)

		' The hover highlight appears only when BackColor is exactly SystemColors.Control, so a
		' custom back color never changes on hover. The fill is inset one pixel: a 24x24 button is
		' filled from (1,1) with a 22x22 rectangle.
		If BackColor.Equals(SystemColors.Control) And mMouseOver = True Then
			e.Graphics.FillRectangle(Brushes.Silver, 1, 1, Width - 2, Height - 2)
		Else
			Dim b As New SolidBrush(BackColor)
			e.Graphics.FillRectangle(b, 1, 1, Width - 2, Height - 2)
			b.Dispose()
		End If

		' Image takes precedence over ImageList; the list is drawn only when ImageIndex is set.
		If Image Is Nothing Then
			If Not ImageList Is Nothing AndAlso ImageIndex >= 0 Then
				' List images are drawn one pixel up and to the left, while Image is drawn at
				' (0,0) at its own size with no scaling to the button.
				e.Graphics.DrawImage(ImageList.Images(ImageIndex), -1, -1)

			End If
		Else
			e.Graphics.DrawImage(Image, 0, 0, Image.Width, Image.Height)

		End If

		Dim myPen As Pen

		If mHasFocus Or Me.Focused Then
			myPen = New Pen(Color.Black, 1)
			myPen.DashStyle = Drawing2D.DashStyle.Dot
			' DrawRectangle spans width+1 pixels, so on a 24-pixel-wide button Width-5 = 19 gives
			' a dotted outline from x=2 to x=21.
			e.Graphics.DrawRectangle(myPen, 2, 2, Width - 5, Height - 5)
			myPen.Dispose()

		End If

		Dim myBrush As SolidBrush

		' Text is placed at a fixed point (2,-1) rather than by TextAlign, and is skipped when
		' empty.
		If Me.Text <> String.Empty Then
			myBrush = New SolidBrush(Me.ForeColor)
			e.Graphics.DrawString(Me.Text, Me.Font, myBrush, 2, -1)
			myBrush.Dispose()
		End If

	End Sub

	Protected Overrides Sub OnMouseEnter(ByVal eventargs As EventArgs)
		MyBase.OnMouseEnter(eventargs)
		mMouseOver = True

	End Sub

	Protected Overrides Sub OnMouseLeave(ByVal eventargs As EventArgs)
		MyBase.OnMouseLeave(eventargs)
		mMouseOver = False

	End Sub
End Class

''' <summary>
''' Paints like the first class, but adds a border and bevel, offsets its text, and draws only
''' ImageList images.
''' </summary>
Public Class WADODQuadButtonIcon2
	Inherits Button

	Sub New()
		InitializeComponent()

	End Sub

	'UserControl overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()

			End If
		End If
		MyBase.Dispose(disposing)

	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		components = New System.ComponentModel.Container()

	End Sub

	''' <summary>
	''' Pixels added to the text's base y of -1; for example, a value of 3 draws the text at y=2.
	''' </summary>
	Public Property TextKickY() As Integer
		Get
			Return mTextKickY

		End Get
		Set(ByVal Value As Integer)
			mTextKickY = Value

		End Set
	End Property

	Public Property TextKickX() As Integer
		Get
			Return mTextKickX

		End Get
		Set(ByVal Value As Integer)
			mTextKickX = Value

		End Set
	End Property

	Public Property Color1() As Color
		Get
			Return mColor1

		End Get
		Set(ByVal Value As Color)
			mColor1 = Value

		End Set
	End Property

	Public Property Color2() As Color
		Get
			Return mColor2

		End Get
		Set(ByVal Value As Color)
			mColor2 = Value

		End Set
	End Property

	Public Property Color3() As Color
		Get
			Return mColor3

		End Get
		Set(ByVal Value As Color)
			mColor3 = Value

		End Set
	End Property

	Public Property HasFocus() As Boolean
		Get
			Return mHasFocus

		End Get
		Set(ByVal Value As Boolean)
			mHasFocus = Value

		End Set
	End Property

	Private mTextKickY As Integer = 0
	Private mTextKickX As Integer = 0
	''' <summary>
	''' The defaults draw light top and left edges and dark bottom and right edges, giving a raised
	''' look.
	''' </summary>
	Private mColor1 As Color = SystemColors.ControlLightLight
	Private mColor2 As Color = SystemColors.ControlDarkDark
	Private mColor3 As Color = Color.Silver
	Private mHasFocus As Boolean

	Private mMouseOver As Boolean

	Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
		MyBase.OnPaint(e)

		If BackColor.Equals(SystemColors.Control) And mMouseOver = True Then
			e.Graphics.FillRectangle(Brushes.Silver, 1, 1, Width - 2, Height - 2)
		Else
			Dim b As New SolidBrush(BackColor)
			e.Graphics.FillRectangle(b, 1, 1, Width - 2, Height - 2)
			b.Dispose()
		End If

		If Not ImageList Is Nothing AndAlso ImageIndex >= 0 Then
			e.Graphics.DrawImage(ImageList.Images(ImageIndex), -1, -1)

		End If
		' Width-1 keeps the 1-pixel pen inside the control: at 24 wide, the border covers x=0 to
		' x=23.
		e.Graphics.DrawRectangle(Pens.Black, 0, 0, Width - 1, Height - 1)

		Dim myPen As Pen = New Pen(Color1)
		' Highlight on row 1 and column 1, just inside the black border.
		e.Graphics.DrawLine(myPen, 1, 1, Width - 2, 1)
		e.Graphics.DrawLine(myPen, 1, 1, 1, Height - 2)
		myPen.Dispose()

		myPen = New Pen(Color2)
		' Shadow on row Height-2 and column Width-2; for a 24x24 button that is row 22 from x=0 to
		' x=22, and column 22.
		e.Graphics.DrawLine(myPen, 0, Height - 2, Width - 2, Height - 2)
		e.Graphics.DrawLine(myPen, Width - 2, 1, Width - 2, Height - 2)
		myPen.Dispose()

		If mHasFocus Or Me.Focused Then
			myPen = New Pen(Color.Black, 1)
			myPen.DashStyle = Drawing2D.DashStyle.Dot
			e.Graphics.DrawRectangle(myPen, 2, 2, Width - 5, Height - 5)
			myPen.Dispose()

		End If

		Dim myBrush As SolidBrush

		' Only Nothing is checked, so empty text still reaches DrawString, which then draws
		' nothing.
		If Not Me.Text Is Nothing Then
			myBrush = New SolidBrush(Me.ForeColor)
			e.Graphics.DrawString(Me.Text, Me.Font, myBrush, 2 + mTextKickX, -1 + mTextKickY)
			myBrush.Dispose()
		End If

	End Sub

	Protected Overrides Sub OnMouseEnter(ByVal eventargs As EventArgs)
		MyBase.OnMouseEnter(eventargs)
		mMouseOver = True

	End Sub

	Protected Overrides Sub OnMouseLeave(ByVal eventargs As EventArgs)
		MyBase.OnMouseLeave(eventargs)
		mMouseOver = False

	End Sub
End Class
#End Region
