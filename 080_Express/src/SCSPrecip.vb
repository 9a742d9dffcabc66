' Shows, edits, loads and saves two rows of precipitation depths (24-hour and 6-hour) per return
' period, held in the shared SCSP and SCS6 arrays indexed 1 to IDF. GridSet rebuilds the grid from
' those arrays, and the Load, OK and Open paths all reach it through the Activated handler, which
' also disables OK. Editing a cell enables OK, and OK parses each cell back into the arrays. Open
' reads a .pcp file into temporary arrays and copies them over only when no error was raised. Save
' writes a header line and then one record per return period.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6.Support
Friend Class SCSPrecip
	Inherits System.Windows.Forms.Form
	Private HuffDummy As Single
	Private CustomDummy As Single
	Private ActiveDummy As Boolean

    Public Sub GridSet()
        ' Redraw stays off while the grid is rebuilt and is switched back on at the end of this
        ' method.
        Grid.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDNone
        Grid.Clear()
        Grid.FixedRows = 1
        Grid.FixedCols = 1

        Grid.Clear()
        Grid.Cols = 9
        Grid.Rows = 3

        Grid.Row = 0
        Grid.RowHeight(0) = 18
        Grid.Col = 0
        Grid.ColAlignment(0) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter
        Grid.Text = My.Resources.SCSPrecip_Return_Period__yrs_
        Grid.ColWidth(0) = 108

        Grid.Row = 1
        Grid.RowHeight(1) = 16
        Grid.Text = My.Resources.SCSPrecip_SCS_24_Hr _
             & "(" & LengthIn2CM.Unit & ")"

        Grid.Row = 2
        Grid.RowHeight(2) = 16
        Grid.Text = My.Resources.ExpressApp_SCS_6_Hr _
            & "(" & LengthIn2CM.Unit & ")"

        ' Each pixel row height is divided by 0.06 before conversion, e.g. heights 18, 16 and 16
        ' give 300 + 266.7 + 266.7 = 833.3 passed to TwipsToPixelsY.
        Grid.Height = TwipsToPixelsY((Grid.RowHeight(0) / 0.06 + Grid.RowHeight(1) / 0.06 + Grid.RowHeight(2) / 0.06))
        Grid.Height = TwipsToPixelsY(PixelsToTwipsY(Grid.Height + 21))

        Grid.Row = 0
        Dim i As Short
        For i = 1 To IDF
            Grid.Col = i
            Grid.Row = 0
            Grid.ColAlignment(i) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter
            ' Every data column gets an equal share of the width left after column 0. For example,
            ' a 5000-twip grid with column 0 at 108/0.06 = 1800 leaves (5000-1800)/8 = 400, which
            ' becomes a width of 24.
            Grid.ColWidth(i) = ((PixelsToTwipsX(Grid.Width) - Grid.ColWidth(0) / 0.06) / (Grid.Cols - 1)) * 0.06
            Grid.Text = GetReturnPeriod(i)
            Grid.Row = 1
            Grid.Text = Format(SCSP(i).Value, UnitFormat)
            Grid.Row = 2
            Grid.Text = Format(SCS6(i).Value, UnitFormat)
        Next i

        Grid.Row = 1
        Grid.Col = 1
        Grid.Focus()
        Grid.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDDirect

    End Sub
	
	Private Sub CANCELBUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CANCELBUT.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub
	
	''' <summary>
	''' Only the cells are emptied. SCSP and SCS6 keep their values until OK parses the blank cells.
	''' </summary>
	Private Sub ClearBut_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CLEARBUT.Click
		
		Dim i As Short
		For i = 1 To IDF
			Grid.Col = i
			Grid.Row = 1
            Grid.Text = String.Empty
			Grid.Row = 2
			Grid.Text = String.Empty
		Next i
		Grid.Col = 1
		Grid.Row = 1
        Grid.Focus()

	End Sub
	
	''' <summary>
	''' Rebuilding on every activation replaces any cell edits not yet applied with OK, and OK stays
	''' off until the next edit.
	''' </summary>
	Private Sub SCSPrecip_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		GridSet()
		Me.Text = String.Format(My.Resources.SCSPrecip_SCS_Precipitation_Data____0_, PRECIPTITLE)
        OKBUT.Enabled = False
	End Sub
	
	Private Sub SCSPrecip_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        With Me
            ' Centres the form on the primary screen, and only X and Y are applied.
            .SetBounds(TwipsToPixelsX((PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - PixelsToTwipsX(.Width)) / 2), TwipsToPixelsY((PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - PixelsToTwipsY(.Height)) / 2), 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
        End With
		SCSPrecip_Activated(Me, New System.EventArgs())
	End Sub
	
    Private Sub Grid_AfterEdit(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles Grid.AfterEdit
        OKBUT.Enabled = True

    End Sub


    Private Sub OKBUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKBUT.Click

        Dim I As Short
        For I = 1 To IDF
            Me.Grid.Col = I
            Me.Grid.Row = 1

            ' HHVal parses the cell into Value, while the range check below works on EngValue.
            SCSP(I).Value = HHVal(Grid.Text)

            ' A depth outside 0 to 50, such as 60 or -1, is stored as zero rather than rejected.
            If SCSP(I).EngValue < 0.0! Or SCSP(I).EngValue > 50.0! Then
                SCSP(I).EngValue = 0.0!

            End If

            Grid.Row = 2
            SCS6(I).Value = HHVal(Grid.Text)

            If SCS6(I).EngValue < 0.0! Or SCS6(I).EngValue > 50.0! Then
                SCS6(I).EngValue = 0.0!

            End If
        Next I

		' Re-running Activated redraws the grid from the stored, range-checked values and disables
		' OK again.
		SCSPrecip_Activated(Me, New System.EventArgs())

    End Sub

	Private Sub OPENBUT_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OPENBUT.Click
		
		Dim Dummy As String
        Dim i As Short
        ' File values go into these temporaries first, so a failed read leaves SCSP and SCS6
        ' untouched.
        Dim P24(IDF) As Single
        Dim P6(IDF) As Single
        Dummy = String.Empty
        ' Errors are not raised here. They are checked on Err.Number after the dialog and again
        ' after all reads.
        On Error Resume Next

        CMDialog1Open.Filter = My.Resources.SCSPrecip__pcp_Files____pcp
		CMDialog1Open.FilterIndex = 1
		CMDialog1Open.DefaultExt = "pcp"
		If CMDialog1Open.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then GoTo 201

		If Err.Number = 32755 Then GoTo 201
        If CMDialog1Open.FileName = String.Empty Then Exit Sub

		Err.Clear()
		FileOpen(1, CMDialog1Open.FileName, OpenMode.Input)
        Input(1, Dummy)

		' With this header the records hold no 6-hour depth, so P6 keeps the current SCS6 value.
		' Each record still carries three more fields, which are read into the dummies.
		If Dummy = "Hydraflow Hydrographs 2002 Precipitation Data" Then
			For i = 1 To IDF
				Input(1, P24(i))
				P6(i) = SCS6(i).EngValue
				Input(1, HuffDummy)
				Input(1, CustomDummy)
				Input(1, ActiveDummy)
            Next i


        Else


            For i = 1 To IDF
                Input(1, P24(i))
                Input(1, P6(i))
                Input(1, HuffDummy)
				Input(1, CustomDummy)
				Input(1, ActiveDummy)
			Next i
		End If

		' On a read error the file is closed and the method exits without updating the arrays or
		' the grid.
		If Err.Number <> 0 Then
			MsgBox(Err.Description, MsgBoxStyle.Exclamation)
			FileClose(1)
			Exit Sub
		End If
		For i = 1 To IDF
			SCSP(i).EngValue = P24(i)
			SCS6(i).EngValue = P6(i)
		Next i

		' With no argument, FileClose closes every file opened with FileOpen.
		FileClose()

        PRECIPFILN = CMDialog1Open.FileName
        PRECIPTITLE = CMDialog1Open.FileName

201:
        ' A cancelled dialog also reaches here, so the grid is redrawn and OK is enabled on cancel
        ' as well.
        On Error GoTo 0
        SCSPrecip_Activated(Me, New System.EventArgs())
        OKBUT.Enabled = True
    End Sub

    Private Sub SAVEBUT_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SAVEBUT.Click


        Dim K As Short
        CMDialog1Save.FileName = PRECIPFILN

        On Error Resume Next
        CMDialog1Save.Filter = My.Resources.SCSPrecip__pcp_Files____pcp
        CMDialog1Save.FilterIndex = 1
        CMDialog1Save.DefaultExt = "pcp"
        If CMDialog1Save.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then GoTo 100

        If Err.Number = 32755 Then GoTo 100
        If CMDialog1Save.FileName = String.Empty Then Exit Sub

		' The Huff and Custom fields are written as zero placeholders in every record.
		CustomDummy = 0.0!
		HuffDummy = 0.0!
		Err.Clear()
		FileOpen(1, CMDialog1Save.FileName, OpenMode.Output)
		HHWriteLine(1, "Hydraflow Express Precipitation Data")


        For K = 1 To IDF

            ' A record is flagged active when either of its depths is positive.
            If SCSP(K).EngValue > 0.0! Or SCS6(K).EngValue > 0.0! Then
				ActiveDummy = True
            Else
				ActiveDummy = False
            End If

            ' The field order (24-hour, 6-hour, Huff, Custom, Active) matches what the non-header
            ' branch of Open reads back.
            HHWriteLine(1, SCSP(K).EngValue, SCS6(K).EngValue, HuffDummy, CustomDummy, ActiveDummy)

        Next K

		FileClose()
		' Errors are checked only after the file is closed. On failure, PRECIPFILN and the title
		' keep their old values.
		If Err.Number <> 0 Then
			MsgBox(Err.Description, MsgBoxStyle.Exclamation)
			Exit Sub
		End If
        PRECIPFILN = CMDialog1Save.FileName
        PRECIPTITLE = CMDialog1Save.FileName
100:
        On Error GoTo 0
        ' Only the caption is refreshed here; the grid is not rebuilt.
        Me.Text = String.Format(My.Resources.SCSPrecip_SCS_Precipitation_Data____0_, PRECIPTITLE)
	End Sub
	
End Class
