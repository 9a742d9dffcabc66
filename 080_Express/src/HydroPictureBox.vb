''' <summary>
''' A PictureBox that offers a drawing API with Print, Line, Circle, PSet and Scale calls in user
''' coordinates, in two modes. CreateHydroGraphics draws into an offscreen bitmap that is also the
''' control's Image. CreateHydroScreenGraphics draws straight onto the control, and EndDraw later
''' copies that surface into a new bitmap. Scale and the text cursor (CurrentX/CurrentY) live in
''' m_coordinateSpace, while colors, styles, pens, brushes and fonts live in m_graphicsFactory. A
''' device context taken through hdc is cached in m_hdc and locks G against GDI+ use, so the drawing
''' methods call ReleaseHDC before touching G. G starts as Nothing, so one of the create methods
''' must run before any drawing or measuring call.
''' </summary>
Public Class HydroPictureBox
      Inherits PictureBox

      ''' <summary>
      ''' Current drawing surface. It draws on m_bmp in bitmap mode and on the control itself in
      ''' screen mode, and it is replaced by each create method.
      ''' </summary>
      Protected G As Graphics = Nothing

      ''' <summary>
      ''' Source of truth for the scale, margin bounds and CurrentX/CurrentY. Every Scale* and
      ''' Current* property of this class reads and writes through it, and all conversions between
      ''' user units and pixels go through it.
      ''' </summary>
      Protected m_coordinateSpace As CoordinateSpace

      ''' <summary>
      ''' Holds ForeColor, FillColor, FillStyle, DrawStyle, DrawWidth and the font settings, and
      ''' builds the pens, brushes and string formats used for drawing.
      ''' </summary>
      Private m_graphicsFactory As GraphicsFactory

      ''' <summary>
      ''' Bitmap shown as the control's Image. CreateHydroGraphics and EndDraw create a new one each
      ''' time they run, and EndDraw disposes the previous one.
      ''' </summary>
      Private m_bmp As Bitmap = Nothing

      ''' <summary>
      ''' Set once G exists, which tells the create methods there is an old G to dispose.
      ''' </summary>
      Protected m_isInitialized As Boolean = False

      ''' <summary>
      ''' Last control size seen with both dimensions nonzero. It sizes the new bitmap when the
      ''' control currently has a zero width or height, because a Bitmap cannot be created with a
      ''' zero dimension.
      ''' </summary>
      Private m_preWidth, m_preHeight As Int32

      ''' <summary>
      ''' Raster mode value. The DrawMode setter sends it to the device context only in screen mode;
      ''' in bitmap mode it is just stored here.
      ''' </summary>
      Private m_DrawMode As Int32 = 0

      ''' <summary>
      ''' Device context obtained from G.GetHdc, with Zero meaning none is held. While it is
      ''' nonzero, GDI+ calls on G are blocked until ReleaseHDC returns it.
      ''' </summary>
      Private m_hdc As IntPtr = System.IntPtr.Zero

      ''' <summary>
      ''' True after CreateHydroScreenGraphics. It enables GDI brush selection, SetROP2 in DrawMode
      ''' and the bitmap copy in EndDraw.
      ''' </summary>
      Protected m_IsScreenMode As Boolean = False

      ''' <summary>
      ''' GDI brush handle that SelectBrush puts into the device context in screen mode; EndDraw
      ''' deletes it.
      ''' </summary>
      Protected m_hgdiBrush As IntPtr = System.IntPtr.Zero


      ''' <summary>
      ''' Returns the raw pixel size of text as measured by G, with no conversion to scale units and
      ''' no blank-line handling, unlike TextWidth and TextHeight.
      ''' </summary>
      Public Sub MeasureString(ByVal text As String, ByVal font As Font, ByRef textSize As SizeF)
            If m_hdc <> System.IntPtr.Zero Then
                  ReleaseHDC()
            End If
            textSize = G.MeasureString(text, font)
      End Sub


      ''' <summary>
      ''' Clears both the control's Image and G to BackColor. In bitmap mode both refer to m_bmp, so
      ''' it is cleared twice; in screen mode the first step clears the retained bitmap and the
      ''' second clears the live surface.
      ''' </summary>
      Public Overridable Sub Cls()
            If Me.Image IsNot Nothing Then
                  If Me.Image.PixelFormat <> Drawing.Imaging.PixelFormat.Undefined Then
                        Dim bmp As Image = Me.Image
                        Using gImg As Graphics = Drawing.Graphics.FromImage(bmp)
                              gImg.Clear(Me.BackColor)
                        End Using
                        Me.Image = bmp
                  End If
            End If
            ' The held device context must be released first, otherwise G.Clear cannot run while
            ' GetHdc is outstanding.
            If G IsNot Nothing Then
                  If m_hdc <> System.IntPtr.Zero Then
                        ReleaseHDC()
                  End If
                  G.Clear(Me.BackColor)
            End If
      End Sub

      ''' <summary>
      ''' Height of the text in the current scale units. It measures pixels through
      ''' MeasureStringInternal and converts them with FromPixelsHeight. A Nothing or empty string
      ''' still returns the height of one line, because the blank-line branch measures the text
      ''' followed by "W".
      ''' </summary>
      Public Function TextHeight(ByVal text As String) As Single
            If text Is Nothing Then
                  text = String.Empty
            End If
            If text.Length = 0 Then
                  text = String.Empty
            End If
            Dim format As StringFormat = m_graphicsFactory.CreateStringFormat()
            If m_hdc <> System.IntPtr.Zero Then
                  ReleaseHDC()
            End If
            Dim h As Single = MeasureStringInternal(G, text, format).Height
            Return m_coordinateSpace.FromPixelsHeight(h)
      End Function

      ''' <summary>
      ''' Measures a line in pixels using this class's Font, with an unlimited layout width so
      ''' nothing wraps. A blank or all-whitespace line is measured as the difference between
      ''' line+"W" and "W" alone. For example, "  " yields the width of "  W" minus the width of
      ''' "W", which is the width of the two spaces. The height in that case comes from the line+"W"
      ''' measurement.
      ''' </summary>
      Private Function MeasureStringInternal(ByVal g As Graphics, ByVal line As String, ByVal format As StringFormat) As SizeF
            If Trim(line).Length = 0 Then
                  Const charW As String = "W"
                  Dim oneCharSize As SizeF = g.MeasureString(charW, Font, Int32.MaxValue, format)
                  Dim lineCharW As String = line + charW
                  Dim spaceSize As SizeF = g.MeasureString(lineCharW, Font, Int32.MaxValue, format)
                  spaceSize.Width = spaceSize.Width - oneCharSize.Width
                  Return spaceSize
            Else
                  Return g.MeasureString(line, Font, Int32.MaxValue, format)
            End If
      End Function

      ''' <summary>
      ''' Width of the text in the current scale units, converted from pixels with FromPixelsWidth.
      ''' Nothing is treated as empty, and the empty or whitespace case goes through the "W"
      ''' subtraction in MeasureStringInternal, so empty text yields about zero.
      ''' </summary>
      Public Function TextWidth(ByVal text As String) As Single
            If text Is Nothing Then
                  text = String.Empty
            End If
            Dim format As StringFormat = m_graphicsFactory.CreateStringFormat()
            If m_hdc <> System.IntPtr.Zero Then
                  ReleaseHDC()
            End If
            Dim w As Single = MeasureStringInternal(G, text, format).Width
            Return m_coordinateSpace.FromPixelsWidth(w)
      End Function

      ''' <summary>
      ''' The Scale* properties pass values straight through to m_coordinateSpace, so changing any
      ''' of them changes how every later drawing call maps coordinates to pixels.
      ''' </summary>
      Public Property ScaleHeight() As Single
            Get
                  Return m_coordinateSpace.ScaleHeight
            End Get
            Set(ByVal Value As Single)
                  m_coordinateSpace.ScaleHeight = Value
            End Set
      End Property

      Public Property ScaleLeft() As Single
            Get
                  Return m_coordinateSpace.ScaleLeft
            End Get
            Set(ByVal Value As Single)
                  m_coordinateSpace.ScaleLeft = Value
            End Set
      End Property

      Public Property ScaleMode() As Short
            Get
                  Return m_coordinateSpace.ScaleMode
            End Get
            Set(ByVal Value As Short)
                  m_coordinateSpace.ScaleMode = Value
            End Set
      End Property

      Public Property ScaleTop() As Single
            Get
                  Return m_coordinateSpace.ScaleTop
            End Get
            Set(ByVal Value As Single)
                  m_coordinateSpace.ScaleTop = Value
            End Set
      End Property


      ''' <summary>
      ''' Builds the factory and a coordinate space that assumes 96 DPI on both axes. No Graphics
      ''' exists yet, so G stays Nothing until a create method runs.
      ''' </summary>
      Public Sub New()
            MyBase.New()
            m_graphicsFactory = New GraphicsFactory
            Const ScreenDPI As Single = 96
            ' At construction Width and Height are the PictureBox defaults, not the final layout
            ' size. Both create methods therefore reset the bounds with SetMarginBounds.
            Dim bounds As New Rectangle(0, 0, Me.Width, Me.Height)
            m_coordinateSpace = New CoordinateSpace(bounds, ScreenDPI, ScreenDPI)
      End Sub


      ''' <summary>
      ''' Switches to bitmap mode: disposes the previous bitmap and G, makes a bitmap the size of
      ''' the control, points G at it, shows it as Image and sets the margin bounds to its size.
      ''' Whatever was drawn before is not carried over.
      ''' </summary>
      Public Overridable Sub CreateHydroGraphics()
            If m_isInitialized Then
                  If m_bmp IsNot Nothing Then m_bmp.Dispose()
                  G.Dispose()
            End If
            ' If the control is 0×0, for example while its form is minimized, the size saved from
            ' the last nonzero layout is reused. Both conditions are evaluated because And does
            ' not short-circuit.
            If (Not Me.Width = 0) And (Not Me.Height = 0) Then
                  m_preWidth = Me.Width
                  m_preHeight = Me.Height
                  m_bmp = New Bitmap(Me.Width, Me.Height)
            Else
                  m_bmp = New Bitmap(m_preWidth, m_preHeight)
            End If
            G = Graphics.FromImage(m_bmp)
            ' Handles from the previous G do not apply to the new one, so they are cleared rather
            ' than released.
            m_hdc = System.IntPtr.Zero
            m_hgdiBrush = System.IntPtr.Zero
            m_IsScreenMode = False
            m_isInitialized = True
            ' In this mode every later draw on G lands directly in the image the PictureBox
            ' displays.
            MyBase.Image = m_bmp
            Dim bounds As New Rectangle(0, 0, m_bmp.Width, m_bmp.Height)
            ' The margin bounds match the bitmap's pixel size, so scale units map onto the
            ' bitmap's pixels.
            Me.m_coordinateSpace.SetMarginBounds(bounds)
      End Sub

      ''' <summary>
      ''' Switches to screen mode, where G comes from CreateGraphics and draws directly on the
      ''' control. That output is not kept by the control, so EndDraw must be called to copy it into
      ''' a bitmap. m_bmp is deliberately left alive here, so EndDraw can dispose it after the
      ''' replacement is shown.
      ''' </summary>
      Public Overridable Sub CreateHydroScreenGraphics()
            If m_isInitialized Then
                  G.Dispose()
                  m_isInitialized = False
            End If
            G = Me.CreateGraphics()
            ' Clears to white, not to BackColor, unlike Cls.
            G.Clear(Color.White)
            m_hdc = System.IntPtr.Zero
            m_hgdiBrush = System.IntPtr.Zero
            m_IsScreenMode = True
            Dim bounds As New Rectangle(0, 0, Me.Width, Me.Height)
            ' The bounds come from the control's current size. A 0×0 control gives empty bounds
            ' here, unlike the saved-size fallback in bitmap mode.
            Me.m_coordinateSpace.SetMarginBounds(bounds)
            m_isInitialized = True
      End Sub

      ''' <summary>
      ''' Draws text at the cursor and then advances CurrentX by the text width converted to scale
      ''' units, leaving CurrentY unchanged. Successive Write calls therefore continue on the same
      ''' line.
      ''' </summary>
      Public Sub Write(ByRef text As String)
            Dim brush As Brush = m_graphicsFactory.CreateDrawBrush(ForeColor)
            Dim x As Single = m_coordinateSpace.ToPixelsX(CurrentX)
            Dim y As Single = m_coordinateSpace.ToPixelsY(CurrentY)
            If m_hdc <> System.IntPtr.Zero Then
                  ReleaseHDC()
            End If
            G.DrawString(text, Font, brush, x, y)
            CurrentX += m_coordinateSpace.FromPixelsWidth(G.MeasureString(text, Font).Width)
      End Sub

      ''' <summary>
      ''' Draws text at the cursor and then advances CurrentY by one text height, leaving CurrentX
      ''' unchanged. The next Print therefore starts below, at the same X.
      ''' </summary>
      Public Sub Print(ByRef text As String)
            Dim brush As Brush = m_graphicsFactory.CreateDrawBrush(ForeColor)
            Dim x As Single = m_coordinateSpace.ToPixelsX(CurrentX)
            Dim y As Single = m_coordinateSpace.ToPixelsY(CurrentY)
            If m_hdc <> System.IntPtr.Zero Then
                  ReleaseHDC()
            End If
            G.DrawString(text, Font, brush, x, y)
            CurrentY += m_coordinateSpace.FromPixelsHeight(G.MeasureString(text, Font).Height)
      End Sub
      ''' <summary>
      ''' Acts as a newline: CurrentX returns to 0 and CurrentY moves down by the pixel height of
      ''' "W", converted to scale units.
      ''' </summary>
      Public Sub Print()
            CurrentX = 0
            If m_hdc <> System.IntPtr.Zero Then
                  ReleaseHDC()
            End If
            CurrentY += m_coordinateSpace.FromPixelsHeight(G.MeasureString("W", Font).Height)
      End Sub

      'Prints horizontal text at the given angle.  The angle
      'is counterclockwise from the text baseline (in degrees, representing 0 degree horizontal, and 90 degree verticle)
      Public Sub PrintTextAtAnAngle(ByVal Angle As Integer, ByVal xPos As Integer, ByVal yPos As Integer, ByVal Text As String)
            ' xPos and yPos are pixels, not scale units, because the text is drawn through the
            ' pixel overload of Print. The cursor is not moved.
            If m_hdc <> System.IntPtr.Zero Then
                  ReleaseHDC()
            End If
            ' Moving the origin to the text position first makes the rotation pivot there. The
            ' angle is negated because GDI+ rotates clockwise on the downward Y axis, so -Angle
            ' turns the text counterclockwise on screen.
            G.TranslateTransform(xPos, yPos)
            G.RotateTransform(-Angle)
            Print(Text, 0, 0)
            ' The two transforms are undone in reverse order, so G's transform is back to where it
            ' was before the call.
            G.RotateTransform(Angle)
            G.TranslateTransform(-xPos, -yPos)
      End Sub

      ''' <summary>
      ''' Draws at pixel coordinates x and y with ForeColor, without conversion through
      ''' m_coordinateSpace and without moving CurrentX/CurrentY.
      ''' </summary>
      Public Sub Print(ByRef text As String, ByVal x As Single, ByVal y As Single)
            Dim brush As Brush = m_graphicsFactory.CreateDrawBrush(ForeColor)
            If m_hdc <> System.IntPtr.Zero Then
                  ReleaseHDC()
            End If
            G.DrawString(text, Font, brush, x, y)
      End Sub

      ''' <summary>
      ''' Both Scale overloads only delegate; drawing calls made afterwards use the new mapping.
      ''' </summary>
      Public Sub Scale()
            m_coordinateSpace.Scale()
      End Sub

      Public Sub Scale(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            m_coordinateSpace.Scale(x1, y1, x2, y2)
      End Sub

      ''' <summary>
      ''' The default fromScale and toScale values are passed on unchanged, and m_coordinateSpace
      ''' decides what they mean.
      ''' </summary>
      Public Function ScaleX(ByVal value As Single, Optional ByVal fromScale As Short = 8, Optional ByVal toScale As Short = -1) As Single
            Return m_coordinateSpace.ScaleX(value, fromScale, toScale)
      End Function

      Public Function ScaleY(ByVal value As Single, Optional ByVal fromScale As Short = 8, Optional ByVal toScale As Short = -1) As Single
            Return m_coordinateSpace.ScaleY(value, fromScale, toScale)
      End Function

      ''' <summary>
      ''' Draws from the current point to (x2, y2): relativeStart=True with a zero offset makes the
      ''' start CurrentX/CurrentY. For example, with the cursor at (10, 5), Line(20, 30) draws (10,
      ''' 5)→(20, 30) and moves the cursor to (20, 30).
      ''' </summary>
      Public Sub Line(ByVal x2 As Single, ByVal y2 As Single, Optional ByVal color As Int32 = -1)
            If color = -1 Then
                  Line(True, 0, 0, False, x2, y2, ForeColor, False, False)
            Else
                  Line(True, 0, 0, False, x2, y2, color, False, False)
            End If
      End Sub

      ''' <summary>
      ''' Absolute-coordinate overload. The Double arguments are narrowed to Single before the main
      ''' Line overload runs.
      ''' </summary>
      Public Sub Line(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, Optional ByVal color As Int32 = -1, Optional ByVal box As Boolean = False, Optional ByVal fill As Boolean = False)
            Line(False, CSng(x1), CSng(y1), False, CSng(x2), CSng(y2), color, box, fill)
      End Sub

      ''' <summary>
      ''' Converts each vertex from scale units to pixels into a new array, leaving the caller's
      ''' array as it was, and fills it with an OLE color converted by ColorTranslator.FromOle. The
      ''' brush is disposed by the Using block.
      ''' </summary>
      Public Sub FillPolygon(ByRef points() As PointF, ByVal color As Int32)
            Dim pointsUsingPixels(points.Length - 1) As PointF
            For i As Integer = 0 To points.Length - 1
                  pointsUsingPixels(i).X = m_coordinateSpace.ToPixelsX(points(i).X)
                  pointsUsingPixels(i).Y = m_coordinateSpace.ToPixelsY(points(i).Y)
            Next
            If m_hdc <> System.IntPtr.Zero Then
                  ReleaseHDC()
            End If
            Using fillBrush As New System.Drawing.SolidBrush(ColorTranslator.FromOle(color))
                  G.FillPolygon(fillBrush, pointsUsingPixels)
            End Using
      End Sub

      ''' <summary>
      ''' x1 and y1 go to DrawImage without conversion through m_coordinateSpace, so they are pixel
      ''' positions. The image is drawn at its own size.
      ''' </summary>
      Public Sub PaintPicture(ByVal picture As Image, ByVal x1 As Single, ByVal y1 As Single)
            If m_hdc <> System.IntPtr.Zero Then
                  ReleaseHDC()
            End If
            G.DrawImage(picture, x1, y1)
      End Sub

      ''' <summary>
      ''' Colors in this class are OLE-style integers, as read by ColorTranslator.FromOle elsewhere.
      ''' </summary>
      Public Property ForeColor() As Int32
            Get
                  Return m_graphicsFactory.ForeColor
            End Get
            Set(ByVal Value As Int32)
                  m_graphicsFactory.ForeColor = Value
            End Set
      End Property

      ''' <summary>
      ''' The same setting as ForeColor, exposed as a System.Drawing.Color and converted through
      ''' ColorTranslator in both directions.
      ''' </summary>
      Public Property NetForeColor() As Color
            Get
                  Return ColorTranslator.FromOle(m_graphicsFactory.ForeColor)
            End Get
            Set(ByVal Value As Color)
                  m_graphicsFactory.ForeColor = ColorTranslator.ToOle(Value)
            End Set
      End Property

      ''' <summary>
      ''' Both short PSet overloads plot at absolute coordinates. A color of -1 means ForeColor.
      ''' </summary>
      Public Sub PSet(ByVal x As Single, ByVal y As Single)
            PSet(False, x, y, -1)
      End Sub

      Public Sub PSet(ByVal x As Single, ByVal y As Single, ByVal color As Int32)
            PSet(False, x, y, color)
      End Sub

      ''' <summary>
      ''' Plots a point and moves the cursor there. With relativeStart, x and y are offsets from the
      ''' cursor; for example, a cursor at (4, 4) with x=1, y=-2 plots (5, 2). The pixel position is
      ''' rounded by CInt.
      ''' </summary>
      Public Sub PSet(ByVal relativeStart As Boolean, ByVal x As Single, ByVal y As Single, ByVal color As Int32)
            If color = -1 Then
                  color = ForeColor
            End If
            If relativeStart Then
                  x += CurrentX
                  y += CurrentY
            End If
            'end line at this point
            CurrentX = x
            CurrentY = y
            Dim lineStartX As Integer = CInt(m_coordinateSpace.ToPixelsX(x))
            Dim lineStartY As Integer = CInt(m_coordinateSpace.ToPixelsY(y))
            If m_hdc <> System.IntPtr.Zero Then
                  ReleaseHDC()
            End If
            ' With width 1, a one-pixel bitmap is drawn so exactly one pixel takes the color.
            ' Wider widths draw a line one pixel long with the factory's pen, so the dot size
            ' comes from the pen.
            If DrawWidth = 1 Then
                  Using bmp As New Bitmap(1, 1)
                        bmp.SetPixel(0, 0, ColorTranslator.FromOle(color))
                        G.DrawImage(bmp, lineStartX, lineStartY)
                  End Using
            Else
                  Dim pen As Pen = m_graphicsFactory.CreateDrawPen(color)
                  G.DrawLine(pen, lineStartX, lineStartY, lineStartX + 1, lineStartY)
            End If

      End Sub

      ''' <summary>
      ''' Main line and box routine. The start is made absolute first; with relativeEnd, the end is
      ''' then offset from that absolute start. For example, with CurrentX=5, Line(True, 2, 0, True,
      ''' 10, 0) starts at x=7 and ends at x=17. The cursor then moves to the end point in every
      ''' case, including boxes.
      ''' </summary>
      Public Sub Line(ByVal relativeStart As Boolean, ByVal x1 As Single, ByVal y1 As Single, ByVal relativeEnd As Boolean, ByVal x2 As Single, ByVal y2 As Single, Optional ByVal color As Int32 = -1, Optional ByVal box As Boolean = False, Optional ByVal fill As Boolean = False)
            If color = -1 Then
                  color = ForeColor
            End If
            If relativeStart Then
                  x1 += CurrentX
                  y1 += CurrentY
            End If
            If relativeEnd Then
                  x2 += x1
                  y2 += y1
            End If
            'end line at this point
            CurrentX = x2
            CurrentY = y2
            If m_hdc <> System.IntPtr.Zero Then
                  ReleaseHDC()
            End If
            Dim brush As Brush
            Dim pen As Pen
            ' For a box, the two points are opposite corners. With fill, the rectangle is filled
            ' with the line color. Without fill, the interior is painted with the factory's fill
            ' brush and then outlined with the draw pen.
            If box Then
                  Dim bounds As RectangleF = CalculateBoxBounds(x1, y1, x2, y2)
                  If fill Then
                        brush = m_graphicsFactory.CreateDrawBrush(color)
                        G.FillRectangle(brush, bounds)
                  Else
                        brush = m_graphicsFactory.CreateFillBrush()
                        G.FillRectangle(brush, bounds)
                        pen = m_graphicsFactory.CreateDrawPen(color)
                        G.DrawRectangle(pen, bounds.X, bounds.Y, bounds.Width, bounds.Height)
                  End If
            Else
                  Dim lineStart As PointF
                  lineStart.X = m_coordinateSpace.ToPixelsX(x1)
                  lineStart.Y = m_coordinateSpace.ToPixelsY(y1)
                  Dim lineEnd As PointF
                  lineEnd.X = m_coordinateSpace.ToPixelsX(x2)
                  lineEnd.Y = m_coordinateSpace.ToPixelsY(y2)
                  ' When both ends fall within one pixel of each other, the end is moved one pixel
                  ' right so a visible mark is drawn. For example, (10.2, 10.4)→(10.6, 10.9)
                  ' becomes (10.2, 10.4)→(11.6, 10.9).
                  If Math.Abs(lineStart.X - lineEnd.X) < 1 AndAlso Math.Abs(lineStart.Y - lineEnd.Y) < 1 Then
                        'necessary to overcome GDI+ deficiency in drawing diagonal lines (diagenal line ends are shorter than horiz and vert lines)
                        lineEnd.X = lineEnd.X + 1
                  End If
                  pen = m_graphicsFactory.CreateDrawPen(color)
                  G.DrawLine(pen, lineStart, lineEnd)
            End If
      End Sub

      ''' <summary>
      ''' DrawStyle and DrawWidth are kept in the factory, which applies them when it builds pens.
      ''' </summary>
      Public Property DrawStyle() As Short
            Get
                  Return m_graphicsFactory.DrawStyle
            End Get
            Set(ByVal Value As Short)
                  m_graphicsFactory.DrawStyle = Value
            End Set
      End Property

      Public Property DrawWidth() As Short
            Get
                  Return m_graphicsFactory.DrawWidth
            End Get
            Set(ByVal Value As Short)
                  m_graphicsFactory.DrawWidth = Value
            End Set
      End Property

      ''' <summary>
      ''' Converts both corners to pixels and orders them, so corners given in any order produce a
      ''' positive size. For example, pixel corners (50, 40) and (10, 20) give X=10, Y=20, Width=40,
      ''' Height=20.
      ''' </summary>
      Private Function CalculateBoxBounds(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) As RectangleF
            x1 = m_coordinateSpace.ToPixelsX(x1)
            y1 = m_coordinateSpace.ToPixelsY(y1)
            x2 = m_coordinateSpace.ToPixelsX(x2)
            y2 = m_coordinateSpace.ToPixelsY(y2)
            Dim rect As RectangleF
            rect.X = Math.Min(x1, x2)
            rect.Y = Math.Min(y1, y2)
            rect.Width = Math.Abs(x2 - x1)
            rect.Height = Math.Abs(y2 - y1)
            Return rect
      End Function

      ''' <summary>
      ''' CurrentX/CurrentY are in scale units. Print, Write, PSet, Line and Circle update them, so
      ''' each drawing call continues from where the previous one ended.
      ''' </summary>
      Public Property CurrentX() As Single
            Get
                  Return m_coordinateSpace.CurrentX
            End Get
            Set(ByVal Value As Single)
                  m_coordinateSpace.CurrentX = Value
            End Set
      End Property

      Public Property CurrentY() As Single
            Get
                  Return m_coordinateSpace.CurrentY
            End Get
            Set(ByVal Value As Single)
                  m_coordinateSpace.CurrentY = Value
            End Set
      End Property

      ''' <summary>
      ''' Bounding rectangle of a circle or ellipse in pixels. A negative radius raises error 380.
      ''' The radius is converted with the horizontal scale only, and aspect stretches one axis. For
      ''' example, radius 100 px with aspect 2 gives half-width 50 and half-height 100, a rectangle
      ''' 100 wide and 200 tall centered on (x, y). With aspect 0.5 it gives half-width 100 and
      ''' half-height 50.
      ''' </summary>
      Private Function CalculateCircleBounds(ByVal x As Single, ByVal y As Single, ByVal radius As Single, ByVal aspect As Single) As RectangleF
            If radius < 0 Then
                  Err.Raise(380)
            End If
            Dim result As RectangleF

            Dim radiusWidth As Single = m_coordinateSpace.ToPixelsWidth(radius)

            Dim scaleX As Single
            Dim scaleY As Single
            If aspect > 0 Then
                  'tall and narrow
                  If aspect >= 1 Then
                        scaleX = radiusWidth / aspect
                        scaleY = radiusWidth
                        'short and fat
                  Else
                        scaleX = radiusWidth
                        scaleY = radiusWidth * aspect
                  End If

            Else
                  'aspect is a negative number; make positive
                  aspect = -aspect
                  ' After negation a negative aspect takes this branch even when its magnitude is
                  ' above 1, so -2 yields half-height 2·r rather than narrowing the width.
                  scaleX = radiusWidth
                  scaleY = radiusWidth * aspect
            End If
            ' Abs keeps both sizes non-negative even when ToPixelsWidth returns a negative value.
            scaleX = Math.Abs(scaleX)
            scaleY = Math.Abs(scaleY)

            Dim xPixels As Single = m_coordinateSpace.ToPixelsX(x)
            Dim yPixels As Single = m_coordinateSpace.ToPixelsY(y)

            result.X = xPixels - scaleX
            result.Y = yPixels - scaleY
            result.Width = scaleX * 2
            result.Height = scaleY * 2
            Return result
      End Function

      ''' <summary>
      ''' Absolute-coordinate overload. The Double arguments are narrowed to Single, and NaN angles
      ''' mean "not given".
      ''' </summary>
      Public Sub Circle(ByVal x As Double, ByVal y As Double, ByVal radius As Double, Optional ByVal color As Int32 = -1, Optional ByVal startAngle As Single = Single.NaN, Optional ByVal endAngle As Single = Single.NaN, Optional ByVal aspect As Single = 1)
            Circle(False, CSng(x), CSng(y), CSng(radius), color, startAngle, endAngle, aspect)
      End Sub

      'Draws a circle, ellipse, or eliptic arc or pie.
      Public Sub Circle(ByVal relativeStart As Boolean, ByVal x As Single, ByVal y As Single, ByVal radius As Single, Optional ByVal color As Int32 = -1, Optional ByVal startAngle As Single = Single.NaN, Optional ByVal endAngle As Single = Single.NaN, Optional ByVal aspect As Single = 1)
            ' Angles are radians and must have a magnitude below 2π, or error 380 is raised. A NaN
            ' angle passes this check because comparisons with NaN are false.
            If Math.Abs(startAngle) >= 2 * Math.PI Or Math.Abs(endAngle) >= 2 * Math.PI Then
                  Err.Raise(380)
            End If
            If relativeStart Then
                  x += CurrentX
                  y += CurrentY
            End If
            'end line at this point
            CurrentX = x
            CurrentY = y
            If color = -1 Then
                  color = ForeColor
            End If
            Dim bounds As RectangleF = CalculateCircleBounds(x, y, radius, aspect)

            If m_hdc <> System.IntPtr.Zero Then
                  ReleaseHDC()
            End If
            'always draw a circle/ellipse and pie/arc
            If Single.IsNaN(startAngle) And Single.IsNaN(endAngle) Then
                  ' With neither angle given, a full ellipse is drawn: the interior is painted
                  ' with the fill brush and then outlined with the draw pen.
                  Dim b As Brush = m_graphicsFactory.CreateFillBrush()
                  G.FillEllipse(b, bounds)
                  Dim pen As Pen = m_graphicsFactory.CreateDrawPen(color)
                  G.DrawEllipse(pen, bounds)
            Else
                  ' If only one angle is given, the other defaults to 0 radians.
                  If Single.IsNaN(startAngle) Then
                        startAngle = 0
                  End If
                  If Single.IsNaN(endAngle) Then
                        endAngle = 0
                  End If
                  ' The sign of an angle is a flag: a negative value means a radius line is drawn
                  ' to that end, and if both are negative the wedge is filled as a pie. For
                  ' example, start -π/2 and end -π become 270° with a sweep of -90°, giving a
                  ' filled quarter pie from the top to the left.
                  Dim startAngleDegree As Single = ToDegree(startAngle)
                  Dim sweep As Single = CalculateSweep(startAngle, endAngle)
                  If startAngle < 0 AndAlso endAngle < 0 Then
                        Dim b As Brush = m_graphicsFactory.CreateFillBrush()
                        G.FillPie(b, bounds.X, bounds.Y, bounds.Width, bounds.Height, startAngleDegree, sweep)
                  End If
                  Dim pen As Pen = m_graphicsFactory.CreateDrawPen(color)
                  G.DrawArc(pen, bounds, startAngleDegree, sweep)
                  ' Center of the bounds, where any radius lines start.
                  Dim x1 As Single = bounds.X + bounds.Width / 2
                  Dim y1 As Single = bounds.Y + bounds.Height / 2
                  If startAngle < 0 Then
                        Dim pt As PointF = PointOnCircle(bounds, startAngle)
                        G.DrawLine(pen, x1, y1, pt.X, pt.Y)
                  End If
                  If endAngle < 0 Then
                        Dim pt As PointF = PointOnCircle(bounds, endAngle)
                        G.DrawLine(pen, x1, y1, pt.X, pt.Y)
                  End If
            End If
      End Sub

      ''' <summary>
      ''' Point on the ellipse inscribed in rect at the given angle, using x = ±ab/√(a²tan²θ + b²)
      ''' and y = x·tanθ, where a is the half-width and b the half-height. The angle is first turned
      ''' into its clockwise equivalent to match downward Y. For example, in a 100×100 rect at the
      ''' origin, -π/4 becomes 7π/4 with tan = -1, giving x ≈ 35.36 and the point (85.36, 14.64), up
      ''' and to the right.
      ''' </summary>
      Private Function PointOnCircle(ByVal rect As RectangleF, ByVal angle As Single) As PointF
            Dim radius As Single
            radius = rect.Width / 2
            Dim height As Single = rect.Height / 2

            'The center of the circle would be.
            Dim centerX As Single = rect.X + radius
            Dim centerY As Single = rect.Y + height
            angle = CSng(2 * Math.PI) - System.Math.Abs(angle)

            'Calculate the slope. ' Slope= Tan(angle)
            Dim slope As Single
            slope = CSng(System.Math.Tan(angle))

            'Calculate the x and y coordinates. First Quadrant
            'Left half
            Dim x As Single
            x = CSng(System.Math.Sqrt(radius * radius * height * height / (radius * radius * slope * slope + height * height)))
            ' tan cannot tell opposite quadrants apart, so in the left half of the circle x is
            ' negated.
            If angle > Math.PI / 2 AndAlso angle < Math.PI * 3 / 2 Then
                  x = -x
            End If

            Dim point As PointF
            point.X = centerX + x
            point.Y = centerY + x * slope
            Return point
      End Function

      ''' <summary>
      ''' Converts a counterclockwise radian angle, with its sign ignored, into the clockwise
      ''' degrees that GDI+ uses. For example, π/2 becomes 270° and 0 becomes 360°, which points the
      ''' same way as 0°.
      ''' </summary>
      Private Function ToDegree(ByVal angle As Single) As Single
            angle = CSng(2 * Math.PI) - System.Math.Abs(angle)
            Return CSng(angle * 180 / Math.PI)
      End Function

      ''' <summary>
      ''' Sweep in GDI+ degrees, always zero or negative, so arcs run counterclockwise on screen
      ''' from start to end. For example, start 0 and end π/2 give 360° and 270°, so the sweep is
      ''' -90. Start π/2 and end 0 give 270° and 360°, so 270 - 360... the sweep is 360 - 270 - 360
      ''' = -270. Equal angles give -360, a full ellipse.
      ''' </summary>
      Private Function CalculateSweep(ByVal startAngle As Single, ByVal endAngle As Single) As Single
            Dim startAngleD As Single = ToDegree(startAngle)
            Dim endAngleD As Single = ToDegree(endAngle)
            If startAngleD > endAngleD Then
                  Return endAngleD - startAngleD
            End If
            Return endAngleD - startAngleD - 360
      End Function

      ''' <summary>
      ''' ScaleWidth passes straight through to m_coordinateSpace, like the other Scale* properties.
      ''' </summary>
      Public Property ScaleWidth() As Single
            Get
                  Return m_coordinateSpace.ScaleWidth
            End Get
            Set(ByVal Value As Single)
                  m_coordinateSpace.ScaleWidth = Value
            End Set
      End Property

      ''' <summary>
      ''' The setter calls SelectBrush so that, in screen mode, the device context picks up the new
      ''' fill color right away.
      ''' </summary>
      Public Property FillColor() As Int32
            Get
                  Return m_graphicsFactory.FillColor
            End Get
            Set(ByVal Value As Int32)
                  m_graphicsFactory.FillColor = Value
                  SelectBrush()
            End Set
      End Property

      ''' <summary>
      ''' Screen mode only: puts a GDI brush matching FillStyle and FillColor into the control's
      ''' device context, deleting the object that SelectObject returns as previously selected.
      ''' Solid and transparent styles use a stock object whose color is set with SetDCBrushColor.
      ''' The hatch styles create a hatch brush indexed by FillStyle - 2. Reading hdc acquires the
      ''' context and keeps it in m_hdc, so G stays locked until a later drawing call runs
      ''' ReleaseHDC.
      ''' </summary>
      Private Sub SelectBrush()
            If Not G Is Nothing Then
                  If m_IsScreenMode Then
                        Dim fillStyle As Int32 = m_graphicsFactory.FillStyle
                        If fillStyle = VB6Constants.VbFSSolid OrElse fillStyle = VB6Constants.VbFSTransparent Then
                              m_hgdiBrush = APIs.GetStockObject(New IntPtr(18))
                              APIs.DeleteObject(APIs.SelectObject(hdc, m_hgdiBrush))
                              APIs.SetDCBrushColor(hdc, m_graphicsFactory.FillColor)
                        ElseIf fillStyle >= VB6Constants.VbHorizontalLine AndAlso fillStyle <= VB6Constants.VbDiagonalCross Then
                              m_hgdiBrush = APIs.CreateHatchBrush(m_graphicsFactory.FillStyle - 2, m_graphicsFactory.FillColor)
                              APIs.DeleteObject(APIs.SelectObject(hdc, m_hgdiBrush))
                        End If
                  End If
            End If
            'don't call G.Flush here.  This causes significant performance loss
      End Sub

      ''' <summary>
      ''' Like FillColor, the setter reapplies the brush through SelectBrush in screen mode.
      ''' </summary>
      Public Property FillStyle() As Int32
            Get
                  Return m_graphicsFactory.FillStyle
            End Get
            Set(ByVal Value As Int32)
                  m_graphicsFactory.FillStyle = Value
                  SelectBrush()
            End Set
      End Property

      ''' <summary>
      ''' Text drawing and measuring in this class read this property, so font changes go through
      ''' m_graphicsFactory rather than through the control's own font state.
      ''' </summary>
      Public Property Font() As Font
            Get
                  Return m_graphicsFactory.Font
            End Get
            Set(ByVal Value As Font)
                  m_graphicsFactory.Font = Value
            End Set
      End Property

      Public Property FontBold() As Boolean
            Get
                  Return m_graphicsFactory.FontBold
            End Get
            Set(ByVal Value As Boolean)
                  m_graphicsFactory.FontBold = Value
            End Set
      End Property

      Public ReadOnly Property FontCount() As Short
            Get
                  Return m_graphicsFactory.FontCount
            End Get
      End Property

      Public Property FontItalic() As Boolean
            Get
                  Return m_graphicsFactory.FontItalic
            End Get
            Set(ByVal Value As Boolean)
                  m_graphicsFactory.FontItalic = Value
            End Set
      End Property

      Public Property FontName() As String
            Get
                  Return m_graphicsFactory.FontName
            End Get
            Set(ByVal Value As String)
                  m_graphicsFactory.FontName = Value
            End Set
      End Property

      ''' <summary>
      ''' Indexes the factory's default property with the given index.
      ''' </summary>
      Public ReadOnly Property Fonts(ByVal index As Int32) As String
            Get
                  Return m_graphicsFactory(index)
            End Get
      End Property

      Public Property FontSize() As Single
            Get
                  Return m_graphicsFactory.FontSize
            End Get
            Set(ByVal Value As Single)
                  m_graphicsFactory.FontSize = Value
            End Set
      End Property

      Public Property FontStrikethru() As Boolean
            Get
                  Return m_graphicsFactory.FontStrikethru
            End Get
            Set(ByVal Value As Boolean)
                  m_graphicsFactory.FontStrikethru = Value
            End Set
      End Property

      Public Property FontTransparent() As Boolean
            Get
                  Return m_graphicsFactory.FontTransparent
            End Get
            Set(ByVal Value As Boolean)
                  m_graphicsFactory.FontTransparent = Value
            End Set
      End Property

      Public Property FontUnderline() As Boolean
            Get
                  Return m_graphicsFactory.FontUnderline
            End Get
            Set(ByVal Value As Boolean)
                  m_graphicsFactory.FontUnderline = Value
            End Set
      End Property

      ''' <summary>
      ''' In screen mode the value is applied to the device context at once through SetROP2, which
      ''' acquires hdc and leaves it held. In bitmap mode it is only stored.
      ''' </summary>
      Public Property DrawMode() As Int32
            Get
                  Return m_DrawMode
            End Get
            Set(ByVal Value As Int32)
                  If Not G Is Nothing Then
                        If m_IsScreenMode Then
                              APIs.SetROP2(hdc, Value)
                        End If
                  End If
                  m_DrawMode = Value
            End Set
      End Property

      ''' <summary>
      ''' Acquires the device context lazily and keeps it until ReleaseHDC. While it is held, GDI+
      ''' calls on G are not allowed, which is why the drawing methods check m_hdc first.
      ''' </summary>
      Public ReadOnly Property hdc() As IntPtr
            Get
                  If m_hdc = System.IntPtr.Zero Then
                        m_hdc = G.GetHdc()
                  End If
                  Return m_hdc
            End Get
      End Property

      ''' <summary>
      ''' Protected so subclasses can free the context before making their own calls on G. Calling
      ''' it with nothing held does nothing.
      ''' </summary>
      Protected Sub ReleaseHDC()
            If m_hdc <> System.IntPtr.Zero Then
                  G.ReleaseHdc()
                  m_hdc = System.IntPtr.Zero
            End If
      End Sub

      ' Another source of performance loss on large quantities or large components of images is the
      ' excess flickering normally associated with when image parts are displayed before being completely
      ' directed into the image.  By directing all drawing to a bitmap image, and then clearing it, 
      ' painting it, flushing the graphics object and then displaying the bitmap, the flickering is
      ' greatly reduced.  For this reason, we need a member variable representing the presence of
      ' this process.
      Public Overridable Sub EndDraw()
            ' In bitmap mode drawing already lands in m_bmp, so nothing happens there.
            If m_IsScreenMode Then
                  ' The old bitmap stays alive until the new one has replaced it as Image, so the
                  ' control never shows a disposed bitmap.
                  Dim oldBmp As Bitmap = m_bmp
                  ' Same sizing rule as CreateHydroGraphics: a 0×0 control reuses the last nonzero
                  ' size.
                  If (Not Me.Width = 0) And (Not Me.Height = 0) Then
                        m_preWidth = Me.Width
                        m_preHeight = Me.Height
                        m_bmp = New Bitmap(Me.Width, Me.Height)
                  Else
                        m_bmp = New Bitmap(m_preWidth, m_preHeight)
                  End If
                  Dim G1 As Graphics = Graphics.FromImage(m_bmp)
                  ' Any held context is released here; the hdc property then acquires a new one as
                  ' the copy source.
                  If m_hdc <> System.IntPtr.Zero Then
                        ReleaseHDC()
                  End If
                  ' Copies m_preWidth × m_preHeight pixels from the control's device context (the
                  ' source) into the new bitmap's device context (the destination), with the
                  ' raster operation constant passed unchanged.
                  APIs.BitBlt(G1.GetHdc, 0, 0, m_preWidth, m_preHeight, hdc, 0, 0, &HCC0020)
                  ' G1's context must be released before G1 is disposed.
                  G1.ReleaseHdc()
                  G1.Dispose()
                  ' Releasing the control's context lets later GDI+ calls on G run again.
                  If m_hdc <> System.IntPtr.Zero Then
                        ReleaseHDC()
                  End If
                  ' Deletes the GDI brush that SelectBrush created or selected. G and screen mode
                  ' stay in place, so drawing can continue and EndDraw can be called again.
                  If Not m_hgdiBrush = System.IntPtr.Zero Then
                        APIs.DeleteObject(m_hgdiBrush)
                  End If
                  ' Unfortunately, getting the last reliable bit of performance from
                  ' the application, while producing lasting images, involves using
                  ' a bitmap to hold the temporary images (written above) created through
                  ' hdc.  The drawing is fastest through hdc on the DeviceContext of the
                  ' Graphics instance of PictureBox, but these changes must be copied to
                  ' a separate bitmap for image preservation.
                  MyBase.Image = m_bmp
                  ' The bitmap that was shown before is disposed only now, after MyBase.Image has
                  ' been given the new one.
                  If oldBmp IsNot Nothing Then oldBmp.Dispose()
            End If

      End Sub

End Class
