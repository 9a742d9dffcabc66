' Keeps VB6-style drawing state (pen style and width, fill colour and style, font, right-to-left)
' and builds GDI+ pens, brushes and string formats from it on request. Colours are OLE integers
' turned into GDI+ colours with ColorTranslator.FromOle. Out-of-range property values raise error
' 380 through Err.Raise. Each font change builds a new Font and disposes the one it replaces, so a
' Font read earlier from the Font property stops being usable once any font setter runs.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Drawing2D

Friend Class GraphicsFactory
	Private m_drawStyle As Short = 0
	Private m_drawWidth As Short = 1
	Private m_fillColor As Integer = 0
	Private m_fillStyle As Integer = 1
	Private m_font As Font = New Font("Arial", 8.25!, FontStyle.Bold, GraphicsUnit.Point, 0)
	Private m_fontTransparent As Boolean = True
	Private m_foreColor As Integer = 0
	Private m_rightToLeft As Boolean = False
	
	Public Function CreateDrawBrush(ByVal color As Integer) As Brush
		' Uses only the colour passed in; FillStyle and FillColor play no part here.
		Return New SolidBrush(ColorTranslator.FromOle(color))
	End Function
	
	Public Function CreateDrawPen(ByVal color As Integer) As Pen
		Dim drawPen As Pen
		
		' Build a solid pen for the OLE color object
		drawPen = New Pen(ColorTranslator.FromOle(color), DrawWidth)
		
		With drawPen
			' Dash styles only apply at width 1; for example DrawStyle vbPSDash with DrawWidth 3
			' still gives a solid line.
			If DrawWidth <> 1 Then
				.DashStyle = DashStyle.Solid
			Else
				Select Case DrawStyle
					Case VBRUN.PenStyleConstants.vbPSSolid
						.DashStyle = DashStyle.Solid
					Case VBRUN.PenStyleConstants.vbPSDash
						.DashStyle = DashStyle.Dash
					Case VBRUN.PenStyleConstants.vbPSDot
						.DashStyle = DashStyle.Dot
					Case VBRUN.PenStyleConstants.vbPSDashDot
						.DashStyle = DashStyle.DashDot
					Case VBRUN.PenStyleConstants.vbPSDashDotDot
						.DashStyle = DashStyle.DashDotDot
				End Select
			End If
			' Round caps give line ends a rounded finish instead of a square cut-off.
			.StartCap = LineCap.Round
			.EndCap = LineCap.Round
		End With
		
		Return drawPen
	End Function
	
	
	Public Function CreateFillBrush() As Brush
		' Handle Transparent fill style
		Dim brushColor As Color
		' A transparent fill keeps the Transparent colour, so the brush paints nothing visible.
		If FillStyle = VBRUN.FillStyleConstants.vbFSTransparent Then
			brushColor = Color.Transparent
		Else
			brushColor = ColorTranslator.FromOle(m_fillColor)
		End If
		
		' Solid and transparent styles both give a plain SolidBrush; the default m_fillStyle of 1
		' is vbFSTransparent, so fills are invisible until FillStyle is set.
		If FillStyle = VBRUN.FillStyleConstants.vbFSSolid OrElse FillStyle = VBRUN.FillStyleConstants.vbFSTransparent Then
			Return New SolidBrush(brushColor)
		Else
			Dim hatch As HatchStyle
			Select Case FillStyle
				Case VBRUN.FillStyleConstants.vbHorizontalLine
					hatch = HatchStyle.Horizontal
				Case VBRUN.FillStyleConstants.vbVerticalLine
					hatch = HatchStyle.Vertical
				Case VBRUN.FillStyleConstants.vbUpwardDiagonal
					hatch = HatchStyle.ForwardDiagonal
				Case VBRUN.FillStyleConstants.vbDownwardDiagonal
					hatch = HatchStyle.BackwardDiagonal
				Case VBRUN.FillStyleConstants.vbCross
					hatch = HatchStyle.Cross
				Case VBRUN.FillStyleConstants.vbDiagonalCross
					hatch = HatchStyle.DiagonalCross
			End Select
			
			' Create and return a HatchBrush
			Return New HatchBrush(hatch, brushColor, Color.Transparent)
		End If
	End Function
	
	Public Function CreateStringFormat() As StringFormat
		' Cloned so that setting the direction flag leaves the shared GenericTypographic instance
		' unchanged.
		Dim format As StringFormat = CType(StringFormat.GenericTypographic.Clone(), StringFormat)
		If m_rightToLeft Then
			format.FormatFlags = format.FormatFlags Or StringFormatFlags.DirectionRightToLeft
		Else
			format.FormatFlags = format.FormatFlags And Not StringFormatFlags.DirectionRightToLeft
		End If
		Return format
	End Function
	
	''' <summary>
	''' Sets or clears one style bit; for example, Bold Or Italic with Italic and False gives Bold.
	''' </summary>
	Private Function MakeFontStyle(ByVal style As FontStyle, ByVal fontStyleBit As FontStyle, ByVal value As Boolean) As FontStyle
		If value Then
			style = style Or fontStyleBit
		Else
			style = style And Not fontStyleBit
		End If
		Return style
	End Function
	
	Private Sub SetFontStyle(ByVal fontStyleBit As FontStyle, ByVal value As Boolean)
		Dim style As FontStyle = MakeFontStyle(m_font.Style, fontStyleBit, value)
		' If the family lacks the combined style the request is silently dropped, and the matching
		' getter keeps reporting the old value.
		If m_font.FontFamily.IsStyleAvailable(style) Then
			Dim newFont As Font = New Font(FontName, FontSize, style)
			m_font.Dispose()
			m_font = newFont
		End If
	End Sub
	
	Public Property DrawStyle() As Short
		Get
			Return m_drawStyle
		End Get
		Set(ByVal Value As Short)
			' The range 0 to 4 covers the five pen styles handled in CreateDrawPen.
			If Value < 0 OrElse Value > 4 Then
				Err.Raise(380)
			End If
			m_drawStyle = Value
		End Set
	End Property
	
	Public Property DrawWidth() As Short
		Get
			Return m_drawWidth
		End Get
		Set(ByVal Value As Short)
			' Zero and negative widths are rejected; there is no upper limit.
			If Value <= 0 Then
				Err.Raise(380)
			End If
			m_drawWidth = Value
		End Set
	End Property
	
	Public Property FillColor() As Integer
		Get
			Return m_fillColor
		End Get
		Set(ByVal Value As Integer)
			m_fillColor = Value
		End Set
	End Property
	
	
	Public Property FillStyle() As Integer
		Get
			Return m_fillStyle
		End Get
		Set(ByVal Value As Integer)
			' The range 0 to 7 covers solid, transparent and the six hatch styles in
			' CreateFillBrush.
			If Value < 0 OrElse Value > 7 Then
				Err.Raise(380)
			End If
			m_fillStyle = Value
		End Set
	End Property
	
	
	Public Property Font() As Font
		Get
			Return m_font
		End Get
		Set(ByVal Value As Font)
			If Value Is Nothing Then
				Err.Raise(380)
			End If
			' The assigned Font becomes owned by the factory and will be disposed by the next font
			' change.
			If Not m_font.Equals(Value) Then
				m_font.Dispose()
			End If
			m_font = Value
		End Set
	End Property
	
	Public Property FontBold() As Boolean
		Get
			Return m_font.Bold
		End Get
		Set(ByVal Value As Boolean)
			SetFontStyle(FontStyle.Bold, Value)
		End Set
	End Property
	
	
	Public ReadOnly Property FontCount() As Short
		Get
			' Counts the installed font families, narrowed to Short.
			Return FontFamily.Families.Length
		End Get
	End Property
	
	Public Property FontItalic() As Boolean
		Get
			Return m_font.Italic
		End Get
		Set(ByVal Value As Boolean)
			SetFontStyle(FontStyle.Italic, Value)
		End Set
	End Property
	
	Public Property FontName() As String
		Get
			Return m_font.Name
		End Get
		Set(ByVal Value As String)
			' Carries the current bold, italic, underline and strikeout settings onto the new
			' family one bit at a time, flipping a bit back whenever the family cannot provide it;
			' the getters still read the old font because it is not disposed until the new one
			' exists.
			Try
				Dim family As FontFamily = New FontFamily(Value)
				Dim style As FontStyle = FontStyle.Regular
				style = MakeFontStyle(style, FontStyle.Bold, FontBold)
				If Not family.IsStyleAvailable(style) Then
					style = MakeFontStyle(style, FontStyle.Bold, Not FontBold)
				End If
				style = MakeFontStyle(style, FontStyle.Italic, FontItalic)
				If Not family.IsStyleAvailable(style) Then
					style = MakeFontStyle(style, FontStyle.Italic, Not FontItalic)
				End If
				style = MakeFontStyle(style, FontStyle.Underline, FontUnderline)
				If Not family.IsStyleAvailable(style) Then
					style = MakeFontStyle(style, FontStyle.Underline, Not FontUnderline)
				End If
				style = MakeFontStyle(style, FontStyle.Strikeout, FontStrikethru)
				If Not family.IsStyleAvailable(style) Then
					style = MakeFontStyle(style, FontStyle.Strikeout, Not FontStrikethru)
				End If
				Dim newFont As Font = New Font(family, FontSize, style)
				m_font.Dispose()
				m_font = newFont
			Catch ex As ArgumentException
				m_font.Dispose()
				m_font = CType(System.Drawing.SystemFonts.DefaultFont.Clone(), Font)
			End Try
		End Set
	End Property
	
	Default Public ReadOnly Property Fonts(ByVal index As Integer) As String
		Get
			' Indexes the installed families in the order FontFamily.Families returns them; an
			' out-of-range index throws.
			Return FontFamily.Families(index).Name
		End Get
	End Property
	
	Public Property FontSize() As Single
		Get
			Return m_font.SizeInPoints
		End Get
		Set(ByVal Value As Single)
			' Rejects zero, negative and very small sizes.
			If Value <= 0.0001 Then
				Err.Raise(380)
			End If
			' Keeps the name and style and applies the new size in points, matching the
			' SizeInPoints getter.
			Dim newFont As Font = New Font(m_font.Name, Value, m_font.Style)
			m_font.Dispose()
			m_font = newFont
		End Set
	End Property
	
	Public Property FontStrikethru() As Boolean
		Get
			Return m_font.Strikeout
		End Get
		Set(ByVal Value As Boolean)
			SetFontStyle(FontStyle.Strikeout, Value)
		End Set
	End Property
	
	
	Public Property FontTransparent() As Boolean
		Get
			' Stored only; no method in this class reads it.
			Return m_fontTransparent
		End Get
		Set(ByVal Value As Boolean)
			m_fontTransparent = Value
		End Set
	End Property
	
	Public Property FontUnderline() As Boolean
		Get
			Return m_font.Underline
		End Get
		Set(ByVal Value As Boolean)
			SetFontStyle(FontStyle.Underline, Value)
		End Set
	End Property
	
	
	Public Property ForeColor() As Integer
		Get
			Return m_foreColor
		End Get
		Set(ByVal Value As Integer)
			' Stored only; CreateDrawPen and CreateDrawBrush take their colour as a parameter
			' instead.
			m_foreColor = Value
		End Set
	End Property
	
	Public Property RightToLeft() As Boolean
		Get
			Return m_rightToLeft
		End Get
		Set(ByVal Value As Boolean)
			' Read by CreateStringFormat to set or clear the right-to-left flag.
			m_rightToLeft = Value
		End Set
	End Property
End Class
