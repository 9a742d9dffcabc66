' Prints a one-page culvert report on the compatibility Printer: a title block, two columns of
' input and computed values, and then one graphic chosen by option buttons. The tables are laid
' out on a fixed 80 by 105 grid. The inline profile branch rescales the page to the drawing
' extents SX1, SX2, SY1 and SY2. It then draws the grid, embankment, barrel, hydraulic grade line
' and, when EGLBUT is checked, the energy grade line. All values come from arrays indexed by Sc
' and from form-level fields, so they must already hold results for the current culvert before
' PrintCulv runs.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports C1.Win.C1FlexGrid.Util
Imports System.IO
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports VBIDE
Imports ADODB
Imports System.Runtime.InteropServices.Marshal
Imports System.Math

Partial Public Class MainMenu
	Inherits System.Windows.Forms.UserControl

	''' <summary>
	''' Leaves the font, scale, colours and draw style as it last set them, so anything printed
	''' afterwards must set its own.
	''' </summary>
	Public Sub PrintCulv()
		' Holds the x position of the jump's start and then its end while the HGL and EGL are
		' traced.
		Dim TwX As Object
		Dim Slope As Single
		' Multiplier of SCX for how far the sloped channel line reaches past each pipe end: 1.5
		' for a mitered inlet, otherwise 1.
		Dim AA As Single

		'********************************************************************************
		'* Procedure to add culvert calculations to the plot.
		'********************************************************************************

		Dim i As Short
		Dim J As Short
		' Elevation of each major horizontal grid line, truncated to two decimals for the axis
		' labels.
		Dim ZDrop As Single
		Dim SText As String = String.Empty
		' An error here jumps to the handler at the end, as does an error in a called print
		' routine that does not trap its own; the handler reports it and restores the cursor.
		On Error GoTo PrintCulvPrinterError

		Printer.Orientation = 1 ' portrait
		Printer.FontName = "Arial"
		Printer.FontSize = 8

		' Maps the page to 80 units wide and 105 tall from the top-left, so every title and table
		' position below is in these units whatever the paper size.
		Printer.Scale(0, 0, 80, 105)

		Printer.DrawStyle = 0
		Printer.DrawWidth = 6
		Printer.FillStyle = 1


		Printer.FontBold = True
		Printer.FontSize = 18
		' Rule under the title, spanning x 4 to 75, the margins used by the text below.
		Printer.Line(4, 7, 75, 7)
		Printer.DrawWidth = 6
		Printer.CurrentX = 4
		Printer.CurrentY = 3
		Printer.Write(My.Resources.MainMenu_Culvert_Report)
		Printer.FontSize = 8
		Printer.FontBold = False
		SText = My.Resources.MainMenu_Hydraflow_Express_Extension_for_AutoCAD__Civil_3D___by_Autodesk__Inc_
		Printer.CurrentX = 4
		Printer.CurrentY = 7.5
		Printer.Write(SText)
		SText = VB6.Format(Today, My.Resources.MainMenu_dddd__mmm_d_yyyy)
		' Right-aligns the date so it ends at x 75, level with the end of the rule.
		Printer.CurrentX = 75 - Printer.TextWidth(SText)
		Printer.CurrentY = 7.5
		Printer.Write(SText)
		Printer.FontBold = True
		Printer.FontSize = 14
		Printer.CurrentY = 11
		Printer.CurrentX = 4
		' When the culvert still has the default name text, the title is built from the shape name
		' plus a culvert suffix instead.
		If CulvName = My.Resources.MainMenu__Name_ Then
			Printer.Write(EnumFuncs.EnumToString(GetType(ExpressEnums.EnumLType), LType(Sc), True) & My.Resources.MainMenu__Culvert)
		Else
			Printer.Write(CulvName)
		End If

		Printer.FontSize = 12
		Printer.CurrentY = 15
		Printer.CurrentX = 4
		Printer.FontBold = False
		' Each row writes its label with Write, which keeps the print position on the same line.
		' It then moves to XLeftValue and uses Print, which ends the line so the next row starts
		' lower.
		Printer.Write(String.Format(My.Resources.MainMenu_Invert_Elev_Dn__0_, UnitFeet))
		Printer.CurrentX = XLeftValue
		Printer.Print(String.Format("= {0}", VB6.Format(INVD(Sc).Value, UnitFormat)))
		Printer.CurrentX = 4
		Printer.Write(String.Format(My.Resources.MainMenu_Pipe_Length__0_, UnitFeet))
		Printer.CurrentX = XLeftValue
		Printer.Print(String.Format("= {0}", VB6.Format(RLC(Sc).Value, UnitFormat)))
		Printer.CurrentX = 4
		Printer.Write(My.Resources.MainMenu_Slope_____)
		Printer.CurrentX = XLeftValue
		' The slope is held as a fraction and shown as a percent, so 0.015 prints as 1.5.
		Printer.Print("=  " & VB6.Format(SLINV(Sc) * 100, UnitFormat))
		Printer.CurrentX = 4
		Printer.Write(String.Format(My.Resources.MainMenu_Invert_Elev_Up__0_, UnitFeet))
		Printer.CurrentX = XLeftValue
		Printer.Print(String.Format("= {0}", VB6.Format(INVU(Sc).Value, UnitFormat)))
		Printer.CurrentX = 4
		Printer.Write(String.Format(My.Resources.MainMenu_Rise__0_, UnitIn))
		Printer.CurrentX = XLeftValue
		' Rise and span are held in feet as EngValue and shown in inches; with InchPerFt at 12, a
		' 2.5 rise gives 30 before LengthIn2MM.Factor applies the unit conversion.
		Printer.Print("=  " & VB6.Format(PRISE(Sc).EngValue * InchPerFt * LengthIn2MM.Factor, "0.0"))
		Printer.CurrentX = 4
		Printer.Write(My.Resources.MainMenu_Shape)
		Printer.CurrentX = XLeftValue
		Printer.Print(String.Format("=  {0}", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumLType), LType(Sc), True)))
		Printer.CurrentX = 4
		Printer.Write(String.Format(My.Resources.MainMenu_Span__0_, UnitIn))
		Printer.CurrentX = XLeftValue
		Printer.Print("=  " & VB6.Format(PSPAN(Sc).EngValue * InchPerFt * LengthIn2MM.Factor, "0.0"))
		Printer.CurrentX = 4
		Printer.Write(My.Resources.MainMenu_No__Barrels)
		Printer.CurrentX = XLeftValue
		Printer.Print(String.Format("= {0}", VB6.Format(NB(Sc), "0")))
		Printer.CurrentX = 4
		Printer.Write(My.Resources.MainMenu_n_Value)
		Printer.CurrentX = XLeftValue
		Printer.Print(String.Format("= {0}", VB6.Format(NVC(Sc), "0.000")))
		Printer.CurrentX = 4
		Printer.Write(My.Resources.MainMenu_Inlet_Edge)
		Printer.CurrentX = XLeftValue
		Printer.Print(String.Format("=  {0}", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumINLEDGE), INLEDGE(Sc), True)))
		Printer.CurrentX = 4
		Printer.Write(My.Resources.MainMenu_Coeff__K_M_c_Y_k)
		Printer.CurrentX = XLeftValue
		' The five loss coefficients are printed as stored, without a format string.
		Printer.Print(String.Format("=  {0}, {1}, {2}, {3}, {4}", HDS5K, HDS5M, HDS5c, HDS5y, JLC))
		Printer.FontBold = True
		' Leaves a two-unit gap before the embankment heading.
		Printer.CurrentY = Printer.CurrentY + 2
		Printer.CurrentX = 4
		Printer.Print(My.Resources.MainMenu_Embankment)
		Printer.FontBold = False
		Printer.CurrentX = 4
		Printer.Write(String.Format(My.Resources.MainMenu_Top_Elevation__0_, UnitFeet))
		Printer.CurrentX = XLeftValue
		Printer.Print(String.Format("= {0}", VB6.Format(TOPELEV(Sc).Value, UnitFormat)))
		Printer.CurrentX = 4
		Printer.Write(String.Format(My.Resources.MainMenu_Top_Width__0_, UnitFeet))
		Printer.CurrentX = XLeftValue
		Printer.Print(String.Format("= {0}", VB6.Format(TOPWIDTH(Sc).Value, UnitFormat)))
		Printer.CurrentX = 4
		Printer.Write(String.Format(My.Resources.MainMenu_Crest_Width__0_, UnitFeet))
		Printer.CurrentX = XLeftValue
		Printer.Print(String.Format("= {0}", VB6.Format(CRESTWIDTH(Sc).Value, UnitFormat)))
		' Returns to y 15 so the calculations column starts level with the first input row, using
		' the right-hand label and value columns.
		Printer.CurrentY = 15
		Printer.CurrentX = XRightLabel
		Printer.FontBold = True
		Printer.Print(My.Resources.MainMenu_Calculations)
		Printer.FontBold = False
		Printer.CurrentX = XRightLabel
		Printer.Write(String.Format(My.Resources.MainMenu_Qmin__0_, UnitQ))
		Printer.CurrentX = XRightValue
		Printer.Print(String.Format("= {0}", VB6.Format(QMIN(Sc).Value, UnitFormat)))
		Printer.CurrentX = XRightLabel
		Printer.Write(String.Format(My.Resources.MainMenu_Qmax__0_, UnitQ))
		Printer.CurrentX = XRightValue
		Printer.Print(String.Format("= {0}", VB6.Format(QMax(Sc).Value, UnitFormat)))
		Printer.CurrentX = XRightLabel
		Printer.Write(String.Format(My.Resources.MainMenu_Tailwater_Elev__0_, UnitFeet))
		Printer.CurrentX = XRightValue
		Printer.Print(String.Format("=  {0}", StartHG(Sc)))
		Printer.CurrentY = Printer.CurrentY + 2
		Printer.CurrentX = XRightLabel
		Printer.FontBold = True
		Printer.Print(My.Resources.MainMenu_Highlighted)
		Printer.FontBold = False
		Printer.CurrentX = XRightLabel
		Printer.Write(String.Format(My.Resources.MainMenu_Qtotal__0_, UnitQ))
		Printer.CurrentX = XRightValue
		Printer.Print(String.Format("= {0}", VB6.Format(QCH(Sc).Value, UnitFormat)))
		Printer.CurrentX = XRightLabel
		Printer.Write(String.Format(My.Resources.MainMenu_Qpipe__0_, UnitQ))
		Printer.CurrentX = XRightValue
		' Pipe flow is the total less the overtopping flow: a Qtotal of 50 with a Qovertop of 8
		' prints 42.
		Printer.Print(String.Format("= {0}", VB6.Format(QCH(Sc).Value - QTop(Sc).Value, UnitFormat)))
		Printer.CurrentX = XRightLabel
		Printer.Write(String.Format(My.Resources.MainMenu_Qovertop__0_, UnitQ))
		Printer.CurrentX = XRightValue
		Printer.Print(String.Format("= {0}", VB6.Format(QTop(Sc).Value, UnitFormat)))
		Printer.CurrentX = XRightLabel
		Printer.Write(String.Format(My.Resources.MainMenu_Veloc_Dn__0_, UnitVel))
		Printer.CurrentX = XRightValue
		Printer.Print(String.Format("= {0}", VB6.Format(VDN(Sc).Value, UnitFormat)))
		Printer.CurrentX = XRightLabel
		Printer.Write(String.Format(My.Resources.MainMenu_Veloc_Up__0_, UnitVel))
		Printer.CurrentX = XRightValue
		Printer.Print(String.Format("= {0}", VB6.Format(VUP(Sc).Value, UnitFormat)))
		Printer.CurrentX = XRightLabel
		Printer.Write(String.Format(My.Resources.MainMenu_HGL_Dn__0_, UnitFeet))
		Printer.CurrentX = XRightValue
		Printer.Print(String.Format("= {0}", VB6.Format(HGDN(Sc).Value, UnitFormat)))
		Printer.CurrentX = XRightLabel
		Printer.Write(String.Format(My.Resources.MainMenu_HGL_Up__0_, UnitFeet))
		Printer.CurrentX = XRightValue
		Printer.Print(String.Format("= {0}", VB6.Format(HGUP(Sc).Value, UnitFormat)))
		Printer.CurrentX = XRightLabel
		Printer.Write(String.Format(My.Resources.MainMenu_Hw_Elev__0_, UnitFeet))
		Printer.CurrentX = XRightValue
		Printer.Print(String.Format("= {0}", VB6.Format(HGJ(Sc).Value, UnitFormat)))
		Printer.CurrentX = XRightLabel
		Printer.Write(String.Format(My.Resources.MainMenu_Hw_D__0_, UnitFeet))
		Printer.CurrentX = XRightValue
		' Headwater depth over rise: with a headwater of 120.0, an upstream invert of 115.0 and a
		' rise of 2.5, this prints 2.0.
		Printer.Print(String.Format("= {0}", VB6.Format((HGJ(Sc).Value - INVU(Sc).Value) / PRISE(Sc).Value, UnitFormat)))
		Printer.CurrentX = XRightLabel
		Printer.Write(My.Resources.MainMenu_Flow_Regime_)
		Printer.CurrentX = XRightValue
		' The regime text follows the InlControl flag for this culvert.
		If Not InlControl(Sc) Then
			Printer.Print("=  " & My.Resources.MainMenu_Outlet_Control)
		Else
			Printer.Print("=  " & My.Resources.MainMenu_Inlet_Control)
		End If

		'******************************************************************************
		'******************************************************************************
		If PCBut.Checked Then
			' One graphic follows the tables: PrintPCurve when PCBut is checked, otherwise
			' PrintPictureToFitPage when OutlineBut is checked, otherwise the profile drawn inline
			' below.
			PrintPCurve()
		ElseIf OutlineBut.Checked Then
			PrintPictureToFitPage()
		Else

			' The terms multiplied by 0 drop out, leaving x from SX1 to SX2 and y from SY2 to a
			' top raised by 70 percent of the span. With SY1 at 110 and SY2 at 100 the top is 117,
			' so the profile fills the lower 10/17 of the page and leaves room above for the
			' tables.
			Printer.Scale(SX1 - (SX2 - SX1) * 0, CSng(SY1 + (SY1 - SY2) * 0.7), SX2, SY2 - (SY1 - SY2) * 0)
			Printer.FontSize = 10
			Printer.ForeColor = QBColor(0)
			Printer.DrawWidth = IntGridLineWidth
			Printer.FillStyle = vbFSTransparent

			' --- Draw interval Horizontal grid lines
			For i = 0 To YScaleTicks - 1
				' Minor lines fall at fractions between major ticks: with InterYScale 4 and i 0,
				' IncV steps through 0.25, 0.5, 0.75 and 1.
				IncV = i
				For J = 1 To InterYScale
					IncV = IncV + 1 / InterYScale
					' Minor lines run from XMINV to the last vertical grid line at LIMIT*SCX, in
					' light grey.
					Printer.Line(XMINV, StartY + IncV * YSCALE, LIMIT * SCX, StartY + IncV * YSCALE, RGB(200, 200, 200))
				Next J
			Next i

			Printer.ForeColor = QBColor(0)
			Printer.DrawWidth = GridLineWidth
			' One vertical line per SCX station from 0 to LIMIT, each labelled and centred on its
			' line.
			For i = 0 To LIMIT
				Printer.Line(i * SCX, StartY, i * SCX, StartY + YSCALE * YScaleTicks, RGB(0, 0, 0))
				Printer.CurrentX = i * SCX
				' Station labels are converted with LengthFt2M.Factor, while the positions stay in
				' the drawing's feet.
				GridText = VB6.Format(i * SCX * LengthFt2M.Factor, "0.0")
				' Abs keeps text offsets pointing the same way on screen whichever direction the
				' scaled y axis runs.
				Printer.CurrentY = StartY - 0.5 * Abs(Printer.TextHeight(GridText))
				Printer.CurrentX = Printer.CurrentX - 0.5 * Printer.TextWidth(GridText)
				Printer.Write(GridText)
			Next i


			Printer.FontSize = 12
			' Elevation label...
			GridText = String.Format(My.Resources.ExpressApp_Elev_format_0, UnitFeet)
			' Axis titles sit 2.5 text heights beyond the last major horizontal line, one ending
			' at the left edge of the grid and one centred on its right edge.
			Printer.CurrentY = CSng(StartY + YSCALE * YScaleTicks + 2.5 * Abs(Printer.TextHeight(GridText)))
			Printer.CurrentX = CSng(XMINV - 1.0 * Abs(Printer.TextWidth(GridText)))
			Printer.Write(GridText)
			' Headwater depth label...
			GridText = String.Format(My.Resources.ExpressApp_Hw_Depth_format_0, UnitFeet)
			Printer.CurrentY = CSng(StartY + YSCALE * YScaleTicks + 2.5 * Abs(Printer.TextHeight(GridText)))
			Printer.CurrentX = CSng(LIMIT * SCX - 0.5 * Abs(Printer.TextWidth(GridText)))
			Printer.Write(GridText)

			' Profile label...
			GridText = My.Resources.MainMenu_Profile
			Printer.FontBold = True
			Printer.CurrentY = CSng(StartY + YSCALE * YScaleTicks + 2 * Abs(Printer.TextHeight(GridText)))
			' The profile title is centred between XMINV and XMAXV.
			Printer.CurrentX = CSng(XMINV + (XMAXV - XMINV) * 0.5 - 0.5 * Abs(Printer.TextWidth(GridText)))
			Printer.Write(GridText)

			' --- Placing vertical grid numbers in left and right margins.
			Printer.FontSize = 10
			Printer.FontBold = False
			For i = 0 To YScaleTicks
				' Major lines overhang the grid by 2 percent of the scale width on each side, so
				' the labels sit outside the plotted area.
				Printer.Line(CSng(XMINV - 0.02 * Printer.ScaleWidth), StartY + i * YSCALE, CSng(LIMIT * SCX + 0.02 * Printer.ScaleWidth), StartY + i * YSCALE, RGB(0, 0, 0))
				ZDrop = StartY + i * YSCALE
				' Truncates rather than rounds: 123.456 becomes 12345.6, then 12345, then 123.45.
				ZDrop = Fix(ZDrop * LengthFt2M.Factor * 100) / 100
				GridText = CStr(VB6.Format(ZDrop, UnitFormat))
				Printer.CurrentY = CSng(StartY + i * YSCALE + 0.5 * Abs(Printer.TextHeight(GridText)))
				' Left labels are right-aligned a quarter text width short of the overhang.
				Printer.CurrentX = CSng(XMINV - 0.02 * Printer.ScaleWidth - 1.25 * Printer.TextWidth(GridText))
				Printer.Write(GridText)

				' The right axis shows height above the upstream invert, so a line at 118.0 with
				' the invert at 115.0 reads 3.0.
				GridText = CStr(VB6.Format(ZDrop - INVU(Sc).Value, UnitFormat))
				Printer.CurrentY = CSng(StartY + i * YSCALE + 0.5 * Abs(Printer.TextHeight(GridText)))
				Printer.CurrentX = CSng(LIMIT * SCX + 0.02 * Printer.ScaleWidth + Printer.TextWidth("A"))
				Printer.Write(GridText)
			Next i


			Printer.FontSize = 12
			GridText = String.Format(My.Resources.MainMenu_Reach__0_, UnitFeet)
			' The reach title sits 2.5 text heights from the first horizontal grid line, centred
			' on the grid.
			Printer.CurrentY = CSng(StartY + 2.5 * Printer.TextHeight(GridText))
			Printer.CurrentX = CSng(XMINV + (XMAXV - XMINV) * 0.5 - 0.5 * Abs(Printer.TextWidth(GridText)))
			Printer.Write(GridText)

			Printer.FontSize = 10
			Printer.DrawStyle = 0
			H = MHCenter
			' Start point for the embankment outline: the downstream crown at MHCenter.
			K = CSng(INVD(Sc).EngValue + PRISE(Sc).EngValue)

			' Bottom MH
			Printer.DrawWidth = 1
			' A one-pixel PSet sets the pen position; each later Line(True, 0, 0, False, ...) call
			' draws from there to the new point, so the outline is a connected chain.
			Printer.PSet(H, K)
			Printer.DrawWidth = LineWidth

			' Embankment
			H = MHCenter + (PipeLen - TOPWIDTH(Sc).EngValue) * 0.5
			K = TOPELEV(Sc).EngValue
			Printer.Line(True, 0, 0, False, H, K, EmbankColor)
			H = H + TOPWIDTH(Sc).EngValue
			Printer.Line(True, 0, 0, False, H, K, EmbankColor)
			H = H + (PipeLen - TOPWIDTH(Sc).EngValue) * 0.5
			K = CSng(INVU(Sc).EngValue + PRISE(Sc).EngValue)
			Printer.Line(True, 0, 0, False, H, K, EmbankColor)

			GridText = My.Resources.MainMenu_Embankment
			' The label's height is the average of both crowns and the crest counted twice: crowns
			' of 102 and 104 with a crest of 110 give 106.5.
			K = CSng((INVD(Sc).EngValue + PRISE(Sc).EngValue + TOPELEV(Sc).EngValue + TOPELEV(Sc).EngValue + (INVU(Sc).EngValue + PRISE(Sc).EngValue)) * 0.25)
			Printer.CurrentY = K
			H = CSng(MHCenter + PipeLen * 0.5 - 0.5 * Abs(Printer.TextWidth(GridText)))
			Printer.CurrentX = H
			Printer.Write(GridText)


			' A mitered inlet is drawn as a sloped stub continuing the invert; any other edge gets
			' a vertical headwall from invert to crown.
			If INLEDGE(Sc) = ExpressEnums.EnumINLEDGE.ExpressApp_Mitered Then
				' Bottom MH
				H = MHCenter
				K = CSng(INVD(Sc).EngValue + PRISE(Sc).EngValue)
				Printer.DrawWidth = 1
				Printer.PSet(H, K, PipeOutline)
				Printer.DrawWidth = LineWidth

				' Down Stream invert line
				H = MHCenter - SCX
				' The stub reaches one SCX downstream, dropping by SCX times the slope so it stays
				' in line with the invert.
				K = CSng(INVD(Sc).EngValue - SCX * SLINV(Sc))
				Printer.Line(True, 0, 0, False, H, K, PipeOutline)
				H = MHCenter
				K = INVD(Sc).EngValue
				Printer.Line(True, 0, 0, False, H, K, PipeOutline)

			Else

				' Bottom MH
				H = MHCenter
				' Non-mitered end: the pen starts at the invert, and the next line rises by the
				' rise to the crown.
				K = INVD(Sc).EngValue
				Printer.DrawWidth = 1
				Printer.PSet(H, K, PipeOutline)
				Printer.DrawWidth = LineWidth

				' Inlet
				Printer.Line(True, 0, 0, False, H, K + PRISE(Sc).EngValue, PipeOutline)

			End If

			Printer.DrawWidth = LineWidth
			Printer.FillStyle = vbFSSolid

			' Down Stream invert line
			Printer.Line(MHCenter, INVD(Sc).EngValue, MHCenter + PipeLen, INVU(Sc).EngValue, PipeOutline)

			' Invert and crown lines use absolute end points, so the pen position left by the end
			' details does not affect them.
			Printer.Line(MHCenter, INVD(Sc).EngValue + PRISE(Sc).EngValue, MHCenter + PipeLen, INVU(Sc).EngValue + PRISE(Sc).EngValue, PipeOutline)


			If INLEDGE(Sc) = ExpressEnums.EnumINLEDGE.ExpressApp_Mitered Then

				' Top MH
				H = MHCenter + PipeLen
				K = CSng(INVU(Sc).EngValue + PRISE(Sc).EngValue)
				Printer.DrawWidth = 1
				Printer.PSet(H, K, PipeOutline)
				Printer.DrawWidth = LineWidth

				' Up Stream invert line
				H = H + SCX
				' Mirrors the downstream stub: one SCX upstream, rising by SCX times the slope.
				K = CSng(INVU(Sc).EngValue + SLINV(Sc) * SCX)
				Printer.Line(True, 0, 0, False, H, K, PipeOutline)
				H = H - SCX
				K = INVU(Sc).EngValue
				Printer.Line(True, 0, 0, False, H, K, PipeOutline)

				' Top MH
			Else
				' Non-mitered upstream end: a vertical headwall from the upstream invert to the
				' crown.
				H = MHCenter + PipeLen
				K = INVU(Sc).EngValue
				Printer.DrawWidth = 1
				Printer.PSet(H, K, PipeOutline)
				Printer.DrawWidth = LineWidth

				' Inlet
				Printer.Line(True, 0, 0, False, H, K + PRISE(Sc).EngValue, PipeOutline)
			End If

			' Pipe label
			GridText = String.Format(My.Resources.MainMenu__0__Lf_of_, VB6.Format(PipeLen, UnitFormat))
			' The label gets a size only for circular, elliptical and box shapes; any other shape
			' shows just length and slope.
			Select Case LType(Sc)
				Case ExpressEnums.EnumLType.ExpressApp_Cir
					GridText &= VB6.Format(PRISE(Sc).EngValue * InchPerFt * LengthIn2MM.Factor, "0,0") & UnitIn
				Case ExpressEnums.EnumLType.ExpressApp_Ell, ExpressEnums.EnumLType.ExpressApp_Box
					GridText &= String.Format(My.Resources.MainMenu__0__x__1__2___3_, VB6.Format(PRISE(Sc).EngValue * InchPerFt * LengthIn2MM.Factor, "0,0"), VB6.Format(PSPAN(Sc).EngValue * InchPerFt * LengthIn2MM.Factor, "0,0"), UnitIn, EnumFuncs.EnumToString(GetType(ExpressEnums.EnumLType), LType(Sc), True))
			End Select
			GridText &= String.Format(" @ {0} %", VB6.Format(SLINV(Sc) * 100, UnitFormat))
			Printer.CurrentX = CSng(MHCenter + PipeLen * 0.5 - 0.5 * Abs(Printer.TextWidth(GridText)))
			' Centred halfway between the inverts and lifted half a rise: inverts of 100 and 104
			' with a rise of 3 give 103.5 before the text offset.
			Printer.CurrentY = CSng(INVD(Sc).EngValue + (INVU(Sc).EngValue - INVD(Sc).EngValue) * 0.5 + 0.5 * PRISE(Sc).EngValue + 0.5 * Abs(Printer.TextHeight(GridText)))
			Printer.Write(GridText)

			If INLEDGE(Sc) = ExpressEnums.EnumINLEDGE.ExpressApp_Mitered Then AA = 1.5 Else AA = 1
			' Draws one straight channel line along the invert slope, from AA*SCX below the outlet
			' to AA*SCX above the inlet.
			H = CSng(MHCenter - AA * SCX)
			K = CSng(INVD(Sc).EngValue - SLINV(Sc) * AA * SCX)
			Printer.DrawWidth = 1
			Printer.PSet(H, K, PipeOutline)
			Printer.DrawWidth = LineWidth

			H = CSng(MHCenter + PipeLen + AA * SCX)
			K = CSng(INVU(Sc).EngValue + SLINV(Sc) * AA * SCX)
			Printer.Line(True, 0, 0, False, H, K, PipeOutline)

			' HW
			If Not ErrorHGL Then
				' Tailwater
				Printer.DrawWidth = LineWidth
				Printer.DrawStyle = 0
				' The tailwater is drawn level at HGDN from one SCX downstream up to the outlet.
				H = MHCenter - SCX
				K = HGDN(Sc).EngValue
				Printer.DrawWidth = 1
				Printer.PSet(H, K, WaterColor)
				H = MHCenter
				Printer.DrawWidth = LineWidth
				Printer.Line(True, 0, 0, False, H, K, WaterColor)

				' --- Draw the jump
				H = MHCenter + PipeLen
				' With a jump, the line rises from the tailwater to HGJ2 at the jump start and to
				' HGJ1 at its end; H - PipeLen equals MHCenter, so the jump starts JmpLoc from the
				' outlet.
				If Jump(Sc) = True Then
					TwX = H - PipeLen + JmpLoc(Sc)
					K = HGJ2(Sc)
					Printer.DrawWidth = LineWidth
					Printer.Line(True, 0, 0, False, TwX, K, WaterColor)
					K = HGJ1(Sc)
					TwX = TwX + JmpLen(Sc)
					Printer.Line(True, 0, 0, False, TwX, K, WaterColor)
					' If we avoid jump then can we control the HGL?
					If HGUP(Sc).EngValue > CSng(INVU(Sc).EngValue + PRISE(Sc).EngValue) Then
						' When the upstream HGL is above the crown, the line ends at the upstream
						' crown.
						K = CSng(INVU(Sc).EngValue + PRISE(Sc).EngValue)
						Printer.Line(True, 0, 0, False, H, K, WaterColor)
					ElseIf InlControl(Sc) Then
						' Slope over the reach left after the jump: with HGUP 104, HGJ1 102,
						' PipeLen 100, JmpLoc 30 and JmpLen 10, it is 2/60. With SCX 5 the point
						' one SCX short of the inlet is at about 103.83.
						Slope = (HGUP(Sc).EngValue - HGJ1(Sc)) / (PipeLen - JmpLoc(Sc) - JmpLen(Sc))
						K = HGUP(Sc).EngValue - SCX * Slope
						H = H - SCX
						Printer.Line(True, 0, 0, False, H, K, WaterColor)
						H = H + SCX
						' The inlet point is HGJ or the crown, whichever is lower.
						If HGJ(Sc).EngValue < CSng(INVU(Sc).EngValue + PRISE(Sc).EngValue) Then
							K = HGJ(Sc).EngValue
						Else
							K = CSng(INVU(Sc).EngValue + PRISE(Sc).EngValue)
						End If

						Printer.Line(True, 0, 0, False, H, K, WaterColor)
					Else
						K = HGUP(Sc).EngValue
						Printer.Line(True, 0, 0, False, H, K, WaterColor)
					End If
				Else
					' Without a jump, the same three inlet cases are drawn, but the slope spans
					' the whole pipe from HGDN to HGUP.
					If HGUP(Sc).EngValue > CSng(INVU(Sc).EngValue + PRISE(Sc).EngValue) Then
						K = HGUP(Sc).EngValue
						Printer.Line(True, 0, 0, False, H, K, WaterColor)
					ElseIf InlControl(Sc) Or HGJ(Sc).EngValue > CSng(INVU(Sc).EngValue + PRISE(Sc).EngValue) Then
						Slope = (HGUP(Sc).EngValue - HGDN(Sc).EngValue) / (PipeLen)
						K = HGUP(Sc).EngValue - SCX * Slope
						H = H - SCX
						Printer.Line(True, 0, 0, False, H, K, WaterColor)
						H = H + SCX
						If HGJ(Sc).EngValue < CSng(INVU(Sc).EngValue + PRISE(Sc).EngValue) Then
							K = HGJ(Sc).EngValue
						Else
							K = CSng(INVU(Sc).EngValue + PRISE(Sc).EngValue)
						End If

						Printer.Line(True, 0, 0, False, H, K, WaterColor)
					Else
						K = HGUP(Sc).EngValue
						Printer.Line(True, 0, 0, False, H, K, WaterColor)
					End If

					Printer.DrawWidth = LineWidth
				End If
				' Carries the line half an SCX past the inlet up to the headwater level, then half
				' an SCX level, drawing the headwater pool.
				H = CSng(H + SCX * 0.5)
				K = HGJ(Sc).EngValue
				Printer.Line(True, 0, 0, False, H, K, WaterColor)
				H = CSng(H + SCX * 0.5)
				Printer.Line(True, 0, 0, False, H, K, WaterColor)
				Printer.ForeColor = WaterColor

				GridText = My.Resources.MainMenu___Hw
				' The headwater label is written just past the pool's end, offset half a text
				' height from the pen position.
				Printer.CurrentY = CSng(Printer.CurrentY + 0.5 * Abs(Printer.TextHeight(GridText)))
				Printer.Write(GridText)

				If Not ErrorHGL And EGLBUT.Checked Then
					Printer.ForeColor = QBColor(0)
					Printer.DrawWidth = 1
					' Draw style 1 gives dashes, so the EGL traces the same path as the HGL but
					' stays distinguishable.
					Printer.DrawStyle = 1
					H = MHCenter - SCX
					K = EGD(Sc)
					Printer.DrawWidth = 1
					Printer.PSet(H, K)
					H = MHCenter
					' Two-argument Line continues from the pen position, as the relative form does
					' above.
					Printer.Line(H, K)
					H = MHCenter + PipeLen
					If (Jump(Sc)) Then
						TwX = H - PipeLen + JmpLoc(Sc)
						' Energy at each jump point is the grade plus the velocity head stored for
						' that point.
						K = HGJ2(Sc) + HVJ2(Sc)
						Printer.Line(TwX, K)
						K = HGJ1(Sc) + HVJ1(Sc)
						TwX = TwX + JmpLen(Sc)
						Printer.Line(TwX, K)
						' If we avoid jump then can we control the EGL?
						If HGUP(Sc).EngValue > CSng(INVU(Sc).EngValue + PRISE(Sc).EngValue) Then
							K = CSng(INVU(Sc).EngValue + PRISE(Sc).EngValue)
							Printer.Line(H, K)
						ElseIf InlControl(Sc) Then
							' Same remaining-reach slope as the HGL case, using energy values; the
							' inlet point is then EGJ.
							Slope = (EGU(Sc) - (HGJ1(Sc) + HVJ1(Sc))) / (PipeLen - JmpLoc(Sc) - JmpLen(Sc))
							K = EGU(Sc) - (SCX * Slope)
							H = H - SCX
							Printer.Line(H, K)
							H = H + SCX
							K = EGJ(Sc)
							Printer.Line(H, K)
						Else
							K = EGU(Sc)
							Printer.Line(H, K)
						End If
					Else
						' Without a jump, the three inlet cases mirror the HGL branch, ending at
						' EGU or sloping from EGD to EGU before rising to EGJ.
						If HGU(Sc).EngValue > CSng(INVU(Sc).EngValue + PRISE(Sc).EngValue) Then
							K = EGU(Sc)
							Printer.Line(H, K)
						ElseIf (InlControl(Sc)) Or HGJ(Sc).EngValue > CSng(INVU(Sc).EngValue + PRISE(Sc).EngValue) Then
							Slope = (EGU(Sc) - EGD(Sc)) / (PipeLen)
							K = EGU(Sc) - SCX * Slope
							H = H - SCX
							Printer.Line(H, K)
							H = H + SCX
							K = EGJ(Sc)
							Printer.Line(H, K)
						Else
							K = EGU(Sc)
							Printer.Line(H, K)
						End If
					End If

					' Extends the EGL over the headwater pool at EGJ in two half-SCX steps,
					' matching the HGL.
					H = CSng(H + SCX * 0.5)
					K = EGJ(Sc)
					Printer.Line(H, K)
					H = CSng(H + SCX * 0.5)
					Printer.Line(H, K)

					GridText = My.Resources.MainMenu_EGL
					' The EGL label sits left of the line's start, 1.25 text widths before
					' MHCenter - SCX.
					Printer.CurrentX = CSng(MHCenter - SCX - 1.25 * Abs(Printer.TextWidth(GridText)))
					Printer.CurrentY = CSng(EGD(Sc) + 0.5 * Abs(Printer.TextHeight(GridText)))
					Printer.Write(GridText)
				End If

				' Print HGL name
				Printer.ForeColor = WaterColor
				GridText = My.Resources.MainMenu_HGL
				' The HGL label is placed like the EGL label but at the tailwater level, in the
				' water colour.
				Printer.CurrentX = CSng(MHCenter - SCX - 1.25 * Abs(Printer.TextWidth(GridText)))
				Printer.CurrentY = CSng(HGDN(Sc).EngValue + 0.5 * Abs(Printer.TextHeight(GridText)))
				Printer.Write(GridText)

			End If

		End If
		' Keeps the normal path out of the error handler.
		Exit Sub
PrintCulvPrinterError:  'Handler for Print
		' A single message covers any error raised while printing.
		Msg = My.Resources.MainMenu_An_error_occurred_while_trying_to_print__Please_check_data_
		VB.MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.MainMenu_Printing_Error)
		' Restores the default cursor, since an error can arrive while a busy cursor is shown.
		Cursor = System.Windows.Forms.Cursors.Default
	End Sub
End Class
