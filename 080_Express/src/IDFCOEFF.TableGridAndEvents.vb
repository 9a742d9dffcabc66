Option Strict Off
Option Explicit On
Imports C1.Win.C1TrueDBGrid
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Partial Friend Class IDFCOEFF
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Rebuilds the shared TableArray as 8 return-period rows by 4 columns (label, B, D, E) and
	''' binds it to TDBGrid2. B is shown as stored; D and E pass through GetIntensityValueByPoly
	''' first. Cancel on page 0 relies on this to throw away unsaved grid edits.
	''' </summary>
	Private Sub TABLEGRID()
		Dim dRow As System.Data.DataRow
		Dim MyStyle As C1.Win.C1TrueDBGrid.Style
		Dim ROW As Short
		Dim COLMN As Short
		' TableArray is also filled by PolyGrid and EXISTGRID. Its old columns must be dropped
		' first, or the Add calls below would append to them.
		TableArray.Clear()
		TableArray.Columns.Clear()
		'UPGRADE_WARNING: TDBGrid2.Caption has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0EED7C06-67EF-475D-8473-B5D61600F28A"'
		TDBGrid2.Caption = My.Resources.Resources.idfcoeff_Intensity___B____Tc___D__E_
		TableArray.Columns.Add(My.Resources.Resources.idfcoeff_Return & vbNewLine & My.Resources.Resources.idfcoeff_Period)
		TableArray.Columns.Add(My.Resources.Resources.ExpressApp_B)
		TableArray.Columns.Add(My.Resources.Resources.idfcoeff_D)
		TableArray.Columns.Add(My.Resources.Resources.idfcoeff_E)

		' The rows always come in the order 1, 2, 3, 5, 10, 25, 50, 100 yr. ClearBut_Click and
		' CLEARTABLE_Click address the rows by position 0 to 7.
		For ROW = 1 To 8
			dRow = TableArray.NewRow
			For COLMN = 0 To 3
				Select Case ROW
					Case 1
						Select Case COLMN
							Case 0
								'UPGRADE_WARNING: Couldn't resolve default property of object dRow(COLMN). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
								dRow(COLMN) = My.Resources.Resources.idfcoeff_1_Yr
							Case 1
								'UPGRADE_WARNING: Couldn't resolve default property of object dRow(COLMN). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
								dRow(COLMN) = VB6.Format(B1.Value, "0.000")
							Case 2
								dRow(COLMN) = VB6.Format(GetIntensityValueByPoly(D1), "0.000")
							Case 3
								dRow(COLMN) = VB6.Format(GetIntensityValueByPoly(E1), "0.000")
						End Select
					Case 2
						Select Case COLMN
							Case 0
								'UPGRADE_WARNING: Couldn't resolve default property of object dRow(COLMN). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
								dRow(COLMN) = My.Resources.Resources.idfcoeff_2_Yr
							Case 1
								'UPGRADE_WARNING: Couldn't resolve default property of object dRow(COLMN). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
								dRow(COLMN) = VB6.Format(B2.Value, "0.000")
							Case 2
								dRow(COLMN) = VB6.Format(GetIntensityValueByPoly(D2), "0.000")
							Case 3
								dRow(COLMN) = VB6.Format(GetIntensityValueByPoly(E2), "0.000")
						End Select
					Case 3
						Select Case COLMN
							Case 0
								'UPGRADE_WARNING: Couldn't resolve default property of object dRow(COLMN). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
								dRow(COLMN) = My.Resources.Resources.idfcoeff_3_Yr
							Case 1
								dRow(COLMN) = VB6.Format(B3.Value, "0.000")
							Case 2
								dRow(COLMN) = VB6.Format(GetIntensityValueByPoly(D3), "0.000")
							Case 3
								dRow(COLMN) = VB6.Format(GetIntensityValueByPoly(E3), "0.000")
						End Select
					Case 4
						Select Case COLMN
							Case 0
								dRow(COLMN) = My.Resources.Resources.idfcoeff_5_Yr
							Case 1
								dRow(COLMN) = VB6.Format(B5.Value, "0.000")
							Case 2
								dRow(COLMN) = VB6.Format(GetIntensityValueByPoly(D5), "0.000")
							Case 3
								dRow(COLMN) = VB6.Format(GetIntensityValueByPoly(E5), "0.000")
						End Select
					Case 5
						Select Case COLMN
							Case 0
								dRow(COLMN) = My.Resources.Resources.idfcoeff_10_Yr
							Case 1
								dRow(COLMN) = VB6.Format(B10.Value, "0.000")
							Case 2
								dRow(COLMN) = VB6.Format(GetIntensityValueByPoly(D10), "0.000")
							Case 3
								dRow(COLMN) = VB6.Format(GetIntensityValueByPoly(E10), "0.000")
						End Select
					Case 6
						Select Case COLMN
							Case 0
								dRow(COLMN) = My.Resources.Resources.idfcoeff_25_Yr
							Case 1
								dRow(COLMN) = VB6.Format(B25.Value, "0.000")
							Case 2
								dRow(COLMN) = VB6.Format(GetIntensityValueByPoly(D25), "0.000")
							Case 3
								dRow(COLMN) = VB6.Format(GetIntensityValueByPoly(E25), "0.000")
						End Select
					Case 7
						Select Case COLMN
							Case 0
								dRow(COLMN) = My.Resources.Resources.idfcoeff_50_Yr
							Case 1
								dRow(COLMN) = VB6.Format(B50.Value, "0.000")
							Case 2
								dRow(COLMN) = VB6.Format(GetIntensityValueByPoly(D50), "0.000")
							Case 3
								dRow(COLMN) = VB6.Format(GetIntensityValueByPoly(E50), "0.000")
						End Select
					Case 8
						Select Case COLMN
							Case 0
								'UPGRADE_WARNING: Couldn't resolve default property of object dRow(COLMN). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
								dRow(COLMN) = My.Resources.Resources.idfcoeff_100_Yr
							Case 1
								dRow(COLMN) = VB6.Format(B100.Value, "0.000")
							Case 2
								dRow(COLMN) = VB6.Format(GetIntensityValueByPoly(D100), "0.000")
							Case 3
								dRow(COLMN) = VB6.Format(GetIntensityValueByPoly(E100), "0.000")
						End Select
				End Select

			Next COLMN
			'UPGRADE_WARNING: Couldn't resolve default property of object dRow. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			TableArray.Rows.Add(dRow)
		Next ROW
		TDBGrid2.RowDivider.Color = System.Drawing.Color.DarkGray
		'UPGRADE_WARNING: TDBGrid2.DataSource has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="4CCA47DC-2955-44C1-9289-D0A82933A51A"'
		TDBGrid2.SetDataBinding(TableArray, "")
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid2.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		TDBGrid2.Visible = True
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid1.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		TDBGrid1.Visible = False
		' DisplayColumns only hold the four new columns after this rebind, so the per-column
		' styling comes after it.
		TDBGrid2.Rebind(True)
		TDBGrid2.Splits(0).ColumnCaptionHeight = 30
		' Return-period labels are read-only; only B, D and E can be edited.
		TDBGrid2.Splits(0).DisplayColumns(0).Locked = True

		For COLMN = 0 To 3
			'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid2.Splits(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			TDBGrid2.Splits(0).DisplayColumns(COLMN).HeadingStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
			'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid2.Splits(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			TDBGrid2.Splits(0).DisplayColumns(COLMN).HeadingStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
			'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid2.Splits(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			TDBGrid2.Splits(0).DisplayColumns(COLMN).HeadingStyle.BackColor = System.Drawing.Color.DodgerBlue
		Next COLMN

		MyStyle = New C1.Win.C1TrueDBGrid.Style
		MyStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
		MyStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
		TDBGrid2.AddCellStyle(C1.Win.C1TrueDBGrid.CellStyleFlag.AllCells, MyStyle)
		TDBGrid2.Bookmark = 1
		'UPGRADE_WARNING: Couldn't resolve default property of object UPDATEBUT.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		UPDATEBUT.Visible = True
		'UPGRADE_WARNING: Couldn't resolve default property of object UPDATEBUT.Enabled. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		UPDATEBUT.Enabled = False
		'UPGRADE_WARNING: Couldn't resolve default property of object CANCEL.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		CANCEL.Visible = True
		'UPGRADE_WARNING: Couldn't resolve default property of object CANCEL.Enabled. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		CANCEL.Enabled = False
		'UPGRADE_WARNING: Couldn't resolve default property of object CLEARBUT.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		CLEARBUT.Visible = True
	End Sub

	''' <summary>
	''' TabCoeff page 0 is the B, D, E table; any other page is the polynomial grid. Rebuilding
	''' either one reloads the stored values and drops the user's edits.
	''' </summary>
	Private Sub Cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CANCEL.Click
		Dim pos As Integer
		pos = TabCoeff.SelectedIndex
		Select Case pos
			Case 0
				TABLEGRID()
			Case Else
				PolyGrid()
		End Select
	End Sub

	Private Sub CANCELTABLE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CANCELTABLE.Click
		EXISTGRID()
	End Sub

	''' <summary>
	''' Blanks only the values in TableArray, never the coefficients TABLEGRID reads, so Cancel can
	''' still bring them back. Column 0 holds the return-period labels and is left alone.
	''' </summary>
	Private Sub ClearBut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CLEARBUT.Click
		Dim pos As Integer
		Dim Columns As Short
		Dim Rows As Short
		Dim COL As Short
		pos = TabCoeff.SelectedIndex
		Select Case pos
		Case 0

			' Columns 1 to 3 are B, D and E. The outer loop variable named Columns actually walks
			' the 8 rows.
			Rows = 3
			For Columns = 1 To 8
				For COL = 1 To Rows
					'UPGRADE_WARNING: Couldn't resolve default property of object TableArray.Rows(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					'UPGRADE_WARNING: Couldn't resolve default property of object TableArray..Item(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					TableArray.Rows(Columns - 1)(COL) = ""
				Next COL
			Next Columns
			'UPGRADE_WARNING: Couldn't resolve default property of object UPDATEBUT.Enabled. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
			UPDATEBUT.Enabled = True
			'UPGRADE_WARNING: Couldn't resolve default property of object CANCEL.Enabled. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
			CANCEL.Enabled = True
			'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid2.DataSource. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="4CCA47DC-2955-44C1-9289-D0A82933A51A"'
			TDBGrid2.SetDataBinding(TableArray, "")
			TDBGrid2.Rebind(True)
			TDBGrid2.Splits(0).ColumnCaptionHeight = 30
			TDBGrid2.Bookmark = 1
			'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid2.Col. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			TDBGrid2.Col = 1
			'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid2.SetFocus. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
			TDBGrid2.Focus()
		Case Else

			' The polynomial page is cleared in columns 1 to 4. PolyGrid must therefore leave at
			' least 8 rows and 5 columns in TableArray, or this indexing throws.
			Rows = 4
			For Columns = 1 To 8
				For COL = 1 To Rows
					'UPGRADE_WARNING: Couldn't resolve default property of object TableArray.Rows(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					'UPGRADE_WARNING: Couldn't resolve default property of object TableArray..Item(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					TableArray.Rows(Columns - 1)(COL) = ""
				Next COL
			Next Columns
			'UPGRADE_WARNING: Couldn't resolve default property of object UPDATEBUT.Enabled. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
			UPDATEBUT.Enabled = True
			'UPGRADE_WARNING: Couldn't resolve default property of object CANCEL.Enabled. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
			CANCEL.Enabled = True
			'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid1.DataSource. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="4CCA47DC-2955-44C1-9289-D0A82933A51A"'
			TDBGrid1.SetDataBinding(TableArray, "")
			TDBGrid1.Rebind(True)
			TDBGrid1.Splits(0).ColumnCaptionHeight = 30
			TDBGrid1.Bookmark = 1
			'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid1.Col. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			TDBGrid1.Col = 1
			'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid1.SetFocus. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
			TDBGrid1.Focus()

		End Select
	End Sub

	''' <summary>
	''' Blanks columns 1 to 4 of the first 8 rows of TableArray and keeps column 0. Whatever
	''' EXISTGRID bound must have at least that shape.
	''' </summary>
	Private Sub CLEARTABLE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CLEARTABLE.Click
		Dim Columns As Short
		Dim Rows As Short
		For Rows = 1 To 8
			For Columns = 1 To 4
				'UPGRADE_WARNING: Couldn't resolve default property of object TableArray.Rows(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				'UPGRADE_WARNING: Couldn't resolve default property of object TableArray..Item(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				TableArray.Rows(Rows - 1)(Columns) = ""
			Next Columns
		Next Rows
		'UPGRADE_WARNING: Couldn't resolve default property of object UPDATETABLE.Enabled. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		UPDATETABLE.Enabled = True
		'UPGRADE_WARNING: Couldn't resolve default property of object CANCELTABLE.Enabled. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		CANCELTABLE.Enabled = True
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid3.DataSource. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="4CCA47DC-2955-44C1-9289-D0A82933A51A"'
		TDBGrid3.SetDataBinding(TableArray, "")
		TDBGrid3.Rebind(True)
		TDBGrid3.Splits(0).ColumnCaptionHeight = 30
		TDBGrid3.Bookmark = 1
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid3.Col. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGrid3.Col = 1
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid3.SetFocus. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		TDBGrid3.Focus()
		' Clearing counts as an edit, exactly as typing into TDBGrid3 does.
		Edited = True
	End Sub

	''' <summary>
	''' Not wired to the Activated event. Load calls it, and so does the print handler to return to
	''' the graph afterwards. JustStarting stays True throughout, so selecting tab 2 below does not
	''' run the SSTab1 handler; PlotIDF is called directly instead.
	''' </summary>
	Private Sub IDFCOEFF_Activated()
		''UPGRADE_WARNING: Application property System.Windows.Forms.Application.DoEvents has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		System.Windows.Forms.Application.DoEvents()
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid1.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		TDBGrid1.Visible = False
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid2.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		TDBGrid2.Visible = False
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid3.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		TDBGrid3.Visible = False
		GraphOn = True
		JustStarting = True
		SSTab1.SelectedIndex = 2
		' The tab height is given as 350 twips. At 96 DPI, with 15 twips per pixel, that is about
		' 23 pixels.
		SSTab1.ItemSize = New System.Drawing.Size(42, VB6.TwipsToPixelsY(350))
		Dim FormHeight As Short
		FormHeight = 1095
		CANCEL.Enabled = False
		UPDATETABLE.Enabled = False
		CANCELTABLE.Enabled = False
		' A flag value of 1 labels the curves as a new IDF instead of showing IDFTITLE.
		' OKIDF_ClickEvent resets both flags to 0.
		If H35 = 1 Or NOAA = 1 Then
			FILNAM.Text = My.Resources.Resources.idfcoeff_New_IDF
		Else
			FILNAM.Text = IDFTITLE
		End If

		' A plotting failure is reported in a message box so the form still opens.
		Try
			PlotIDF()
		Catch ex As Exception
			System.Windows.Forms.MessageBox.Show(ex.Message & ex.StackTrace)
		End Try
		' Reached even after a plotting error, since the Catch block above handles the exception.
		JustStarting = False
	End Sub


	Private Sub IDFCOEFF_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		JustStarting = True
		' Centres the form on the primary screen. The width and height of 0 are ignored because
		' only X and Y are specified. A 1920-pixel screen and an 800-pixel form give X = 560.
		SetBounds((System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2, (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2, 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)
		' Graphics must exist before the activation step plots the curves.
		Pic.CreateHydroGraphics()
		IDFCOEFF_Activated()
	End Sub


	''' <summary>
	''' Closing the form any way at all goes through the OK handler, so H35 and NOAA are always
	''' reset to 0.
	''' </summary>
	Private Sub IDFCOEFF_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		OKIDF_ClickEvent(OKIDF, New System.EventArgs())
	End Sub

	''' <summary>
	''' GRAPHPRINT sets CancelPrint, PrintGraph and PrintNumerical, which are read below.
	''' </summary>
	Private Sub IDFPRINT_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IDFPRINT.Click
		GRAPHPRINT.ShowDialog()
		If CancelPrint Then Exit Sub

		' Only printer selection is covered. An error there ends the handler without a message.
		On Error GoTo PtrCancel

		' The chosen printer becomes the default used by Printer below.
		PrinterSelect.SetDefaultPrinter(PrinterSelect.ShowPrinter(Me, 0))
		If PrinterSelect.PrintCancel Then
			' Reset so the next print request is not treated as cancelled.
			PrinterSelect.PrintCancel = False
			Exit Sub
		End If

		' From here on, print errors are no longer caught by PtrCancel.
		On Error GoTo 0
		Me.Refresh()

		With MainMenu.Printer
			If PrintGraph = 1 Then
				Me.Cursor = Cursors.WaitCursor
				PrintPlot()
				' The graph and the numeric report each end their own document, so choosing both
				' sends two print jobs.
				.EndDoc()
				Me.Cursor = Cursors.Default
			End If
			'UPGRADE_WARNING: Couldn't resolve default property of object PrintNumerical. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If PrintNumerical = 1 Then
				Me.Cursor = Cursors.WaitCursor
				IDFReport()
				.EndDoc()
				Me.Cursor = Cursors.Default
			End If
		End With

		Me.Refresh()
		' Returns to the graph tab and redraws it after printing.
		IDFCOEFF_Activated()
		Msg = My.Resources.Resources.ExpressApp_Printing_complete_
		MsgBox(Msg, MsgBoxStyle.Information, My.Resources.ExpressApp_Hydraflow_Express)
		Exit Sub

PtrCancel:
		On Error GoTo 0
		Exit Sub
	End Sub

	Private Sub OKIDF_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKIDF.Click
		H35 = 0
		NOAA = 0
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	''' <summary>
	''' Tab 0 edits the coefficients in TDBGrid1 or TDBGrid2, tab 1 shows TDBGrid3 through
	''' EXISTGRID, and any other tab shows the graph. Calls made while JustStarting is True are
	''' ignored, so code can set the tab during start-up.
	''' </summary>
	Private Sub SSTab1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab1.SelectedIndexChanged
		Static Index As Short = SSTab1.SelectedIndex
		If JustStarting Then Exit Sub

		Select Case SSTab1.SelectedIndex
			Case 0
				GraphOn = False
				'UPGRADE_WARNING: Couldn't resolve default property of object CANCELTABLE.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
				CANCELTABLE.Visible = False
				'UPGRADE_WARNING: Couldn't resolve default property of object UPDATETABLE.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
				UPDATETABLE.Visible = False
				'UPGRADE_WARNING: Couldn't resolve default property of object CLEARTABLE.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
				CLEARTABLE.Visible = False
				'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid3.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
				TDBGrid3.Visible = False
				'UPGRADE_WARNING: Couldn't resolve default property of object UPDATEBUT.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
				UPDATEBUT.Visible = True
				'UPGRADE_WARNING: Couldn't resolve default property of object CANCEL.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
				'UPGRADE_WARNING: Couldn't resolve default property of object CLEARBUT.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
				CLEARBUT.Visible = True
				CANCEL.Visible = True
				' FHA curves use the B, D, E table (TabCoeff page 0); every other type uses the
				' polynomial page. If this assignment changes the index,
				' TabCoeff_SelectedIndexChanged has already built the grid and the call below
				' builds it a second time; the call is what builds it when the index is already
				' set.
				If IDFType = ExpressEnums.EnumIDFType.ExpressApp_FHA Then
					TabCoeff.SelectedIndex = 0
					TABLEGRID()
				Else
					TabCoeff.SelectedIndex = 1
					PolyGrid()
				End If
			Case 1
				GraphOn = False
				'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid2.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
				TDBGrid2.Visible = False
				'UPGRADE_WARNING: Couldn't resolve default property of object UPDATEBUT.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
				UPDATEBUT.Visible = True
				'UPGRADE_WARNING: Couldn't resolve default property of object CANCEL.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
				'UPGRADE_WARNING: Couldn't resolve default property of object CLEARBUT.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
				CLEARBUT.Visible = False
				CANCEL.Visible = False
				' Polynomial coefficients are read-only on this tab: the edit buttons are hidden
				' and TDBGrid3 refuses updates. Other types can be edited here.
				If IDFType = ExpressEnums.EnumIDFType.idfcoeff_Poly Then
					'UPGRADE_WARNING: Couldn't resolve default property of object CANCELTABLE.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
					CANCELTABLE.Visible = False
					'UPGRADE_WARNING: Couldn't resolve default property of object UPDATETABLE.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
					UPDATETABLE.Visible = False
					'UPGRADE_WARNING: Couldn't resolve default property of object CLEARTABLE.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
					CLEARTABLE.Visible = False
					'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid3.AllowUpdate. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
					TDBGrid3.AllowUpdate = False
				Else
					'UPGRADE_WARNING: Couldn't resolve default property of object CANCELTABLE.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
					CANCELTABLE.Visible = True
					'UPGRADE_WARNING: Couldn't resolve default property of object UPDATETABLE.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
					UPDATETABLE.Visible = True
					'UPGRADE_WARNING: Couldn't resolve default property of object CLEARTABLE.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
					CLEARTABLE.Visible = True
					'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid3.AllowUpdate. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
					TDBGrid3.AllowUpdate = True
				End If
				EXISTGRID()
			Case Else
				'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid2.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
				TDBGrid2.Visible = False
				'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid3.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
				TDBGrid3.Visible = False
				' GraphOn is set before PlotIDF redraws the curves.
				GraphOn = True
				PlotIDF()
		End Select
		Index = SSTab1.SelectedIndex
	End Sub

	''' <summary>
	''' Switching pages rebuilds TableArray, so unsaved edits on the page being left are discarded.
	''' </summary>
	Private Sub TabCoeff_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TabCoeff.SelectedIndexChanged
		Static Index As Short = TabCoeff.SelectedIndex
		Dim position As Integer

		position = TabCoeff.SelectedIndex
		Select Case position
			Case 0
				TABLEGRID()
			Case Else
				PolyGrid()
		End Select
		Index = TabCoeff.SelectedIndex
	End Sub


	''' <summary>
	''' The first edit enables Update and Cancel for the coefficient grids on tab 0.
	''' </summary>
	Private Sub TDBGrid1_Change(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.Change
		'UPGRADE_WARNING: Couldn't resolve default property of object UPDATEBUT.Enabled. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		UPDATEBUT.Enabled = True
		'UPGRADE_WARNING: Couldn't resolve default property of object CANCEL.Enabled. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		CANCEL.Enabled = True
	End Sub

	Private Sub TDBGrid2_Change(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid2.Change
		'UPGRADE_WARNING: Couldn't resolve default property of object UPDATEBUT.Enabled. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		UPDATEBUT.Enabled = True
		'UPGRADE_WARNING: Couldn't resolve default property of object CANCEL.Enabled. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		CANCEL.Enabled = True
	End Sub

	''' <summary>
	''' Edits on the tab 1 table also set Edited, unlike edits in the coefficient grids.
	''' </summary>
	Private Sub TDBGrid3_Change(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid3.Change
		Edited = True
		'UPGRADE_WARNING: Couldn't resolve default property of object UPDATETABLE.Enabled. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		UPDATETABLE.Enabled = True
		'UPGRADE_WARNING: Couldn't resolve default property of object CANCELTABLE.Enabled. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		CANCELTABLE.Enabled = True
	End Sub
End Class
