' Shows and edits a table of up to 50 points for the set selected by SC: column 1 goes to StaEl(i,
' 0, SC), column 2 to StaEl(i, 1, SC) and column 3 to ChUNVC(i, SC). GridSet fills the grid from
' those arrays on the first activation. Insert, delete and edits change only grid text until OK
' parses every row back with HHVal and derives ChInvEl(SC). The edit and cell-entry handlers keep
' row 1's column 3 fixed at "---" and prefill empty n cells with the last positive n typed.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class StaElev
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Last positive column-3 entry, reused by BeforeEdit to prefill a cell that holds no positive
    ''' value.
    ''' </summary>
    Dim DefNValue As String
    ''' <summary>
    ''' Set on the first activation and reset on close, so each showing reloads the grid once.
    ''' </summary>
    Dim GridLoaded As Boolean
	Sub GridSet()
		
		GridStaElev.Redraw = RedrawSettings.flexRDNone
        GridStaElev.Clear()
		GridStaElev.FixedRows = 1
		GridStaElev.FixedCols = 1
        GridStaElev.Clear()
		GridStaElev.Cols = 4
		' One header row plus 50 data rows, matching the point indices 1 to 50 read and written
		' below.
		GridStaElev.Rows = 51
		
		Dim i As Short
		
		GridStaElev.RowHeight(0) = 30
		For i = 1 To GridStaElev.Rows - 1
            GridStaElev.RowHeight(i) = 15
		Next 
		
		GridStaElev.Row = 0
		GridStaElev.Col = 0
		GridStaElev.ColAlignment(0) = AlignmentSettings.flexAlignCenterCenter
		GridStaElev.FixedAlignment(0) = AlignmentSettings.flexAlignCenterCenter
		
		GridStaElev.Text = My.Resources.Resources.StaElev_Point & vbCrLf & My.Resources.Resources.StaElev_No
		GridStaElev.ColWidth(0) = 36
		GridStaElev.ColAlignment(0) = AlignmentSettings.flexAlignCenterCenter
		
		' CellFontBold applies only to the current cell, so each header cell is selected and then
		' bolded.
		GridStaElev.CellFontBold = True
		
		GridStaElev.Col = 1
		GridStaElev.ColAlignment(1) = AlignmentSettings.flexAlignCenterCenter
		GridStaElev.FixedAlignment(1) = AlignmentSettings.flexAlignCenterCenter
		
		GridStaElev.Text = My.Resources.Resources.StaElev_Sta & vbCrLf & "(" & LengthFt2M.Unit & ")"
		GridStaElev.ColWidth(1) = 60
		GridStaElev.CellFontBold = True
		
		GridStaElev.Col = 2
		GridStaElev.ColAlignment(2) = AlignmentSettings.flexAlignCenterCenter
		GridStaElev.FixedAlignment(2) = AlignmentSettings.flexAlignCenterCenter
		
		GridStaElev.ColWidth(2) = 60
		GridStaElev.Text = My.Resources.Resources.StaElev_Elev & vbCrLf & "(" & LengthFt2M.Unit & ")"
		GridStaElev.CellFontBold = True
		
		GridStaElev.Col = 3
		GridStaElev.ColAlignment(3) = AlignmentSettings.flexAlignCenterCenter
		GridStaElev.FixedAlignment(3) = AlignmentSettings.flexAlignCenterCenter
		
		GridStaElev.ColWidth(2) = 60
		GridStaElev.Text = My.Resources.Resources.StaElev_Mannings & vbCrLf & My.Resources.Resources.StaElev_n
		GridStaElev.CellFontBold = True
		
		' A point counts as empty when neither stored value has EngValue above 0, and its cells
		' show blank; a point at station 0, elevation 0 therefore also shows blank.
		For i = 1 To GridStaElev.Rows - 1
			GridStaElev.Col = 0
			GridStaElev.Row = i
			GridStaElev.Text = VB6.Format(i, "0")
			GridStaElev.Col = 1
			If StaEl(i, 0, SC).EngValue > 0 Or StaEl(i, 1, SC).EngValue > 0 Then
				GridStaElev.Text = VB6.Format(StaEl(i, 0, SC).Value, UnitFormat)
			Else
				GridStaElev.Text = ""
			End If
			GridStaElev.Col = 2
			If StaEl(i, 0, SC).EngValue > 0 Or StaEl(i, 1, SC).EngValue > 0 Then
				GridStaElev.Text = VB6.Format(StaEl(i, 1, SC).Value, UnitFormat)
			Else
				GridStaElev.Text = ""
			End If
			GridStaElev.Col = 3
			' Row 1 never gets an n value and shows "---" instead; EnterCell also makes that cell
			' read-only.
			If i > 1 And (StaEl(i, 0, SC).EngValue > 0 Or StaEl(i, 1, SC).EngValue > 0) Then
				GridStaElev.Text = VB6.Format(ChUNVC(i, SC), "0.000")
			ElseIf i <= 1 Then 
				GridStaElev.Text = "---"
			Else
				GridStaElev.Text = ""
			End If
		Next 
		GridStaElev.AutoSize(0, GridStaElev.Cols - 1, False, 0)
		GridStaElev.Col = 1
		GridStaElev.Row = 1
		' Leaves the current cell at row 1, column 1 before focusing, so typing starts at the
		' first station.
		GridStaElev.Text = VB6.Format(StaEl(1, 0, SC).Value, UnitFormat)
        GridStaElev.Focus()
		
		GridStaElev.Redraw = RedrawSettings.flexRDDirect
		
	End Sub
	
	Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
		
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
		
	End Sub
	
	''' <summary>
	''' Zeroes the stored arrays at once, not on OK, so Cancel afterwards does not bring the data
	''' back; GridSet then redraws every row blank.
	''' </summary>
	Private Sub ClearBut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ClearBut.Click
		
		Msg = My.Resources.Resources.ExpressApp_whether_Clear_data
		Beep()
		Dim Style As MsgBoxStyle = MsgBoxStyle.Question Or MsgBoxStyle.YesNo
		If MsgBox(Msg, Style, My.Resources.Resources.ExpressApp_Clear_Data) <> MsgBoxResult.Yes Then Exit Sub
		
		Dim i As Short
		
		For i = 1 To GridStaElev.Rows - 1
			GridStaElev.Row = i
			
			GridStaElev.Col = 1
			GridStaElev.Text = ""
            StaEl(i, 0, SC).EngValue = 0
			
			GridStaElev.Col = 2
            StaEl(i, 1, SC).EngValue = 0
			GridStaElev.Text = ""
			
			GridStaElev.Col = 3
			ChUNVC(i, SC) = 0
			GridStaElev.Text = ""
			
		Next 
		
		GridSet()
		
	End Sub
	
	''' <summary>
	''' Shifts the text of every row below the current one up by one and blanks the last row; the
	''' stored arrays change only on OK. With the cursor on row 5, rows 6 to 50 move to 5 to 49 and
	''' row 50 is cleared.
	''' </summary>
	Private Sub DeleteRowBut_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DeleteRowBut.Click
		
		Dim i As Short
		
		Dim Row As Short
		Dim StrSta, StrElev, StrNV As String
		Row = GridStaElev.Row + 1
		For i = GridStaElev.Row + 1 To GridStaElev.Rows - 1
			GridStaElev.Row = i
			
			GridStaElev.Col = 1
			StrSta = GridStaElev.Text
			
			GridStaElev.Col = 2
			StrElev = GridStaElev.Text
			
			GridStaElev.Col = 3
			StrNV = GridStaElev.Text
			
			GridStaElev.Row = i - 1
			
			GridStaElev.Col = 1
			GridStaElev.Text = StrSta
			
			GridStaElev.Col = 2
			GridStaElev.Text = StrElev
			
			GridStaElev.Col = 3
			GridStaElev.Text = StrNV
			
		Next 
		' After the loop i equals Rows, so i - 1 is the last data row.
		GridStaElev.Row = i - 1
		
		GridStaElev.Col = 1
		GridStaElev.Text = ""
		
		GridStaElev.Col = 2
		GridStaElev.Text = ""
		
		GridStaElev.Col = 3
		GridStaElev.Text = ""
		
		GridStaElev.Row = Row - 1
		GridStaElev.Col = 1
        GridStaElev.Focus()
		
	End Sub
	
	''' <summary>
	''' Loads the grid from the stored arrays on the first activation after the form is shown;
	''' later activations keep grid text not yet stored by OK.
	''' </summary>
	Private Sub StaElev_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		If Not GridLoaded Then
			GridLoaded = True
			GridSet()
		End If
		
	End Sub
	
	''' <summary>
	''' Clears the flag so the next showing of the form reloads the grid from the arrays.
	''' </summary>
	Private Sub StaElev_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		GridLoaded = False
	End Sub
	
	Private Sub StaElev_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		With Me
			' Centres the form on the primary screen; only X and Y are applied, so the zero width
			' and height are ignored.
			.SetBounds(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(.Width)) / 2), VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(.Height)) / 2), 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
		End With
		
    End Sub
    Private Sub GridStaElev_AfterEdit(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridStaElev.AfterEdit

        If eventArgs.Col > 0 Then
            GridStaElev.Col = eventArgs.Col
            GridStaElev.Row = eventArgs.Row
            ' Remembers a positive n as the default for the next empty n cell.
            If eventArgs.Col = 3 And HHVal(GridStaElev.Text) > 0 Then DefNValue = GridStaElev.Text
            ' Puts back "---" in case row 1's n cell was edited anyway.
            If eventArgs.Col = 3 And eventArgs.Row = 1 Then GridStaElev.Text = "---"
        End If

    End Sub

    Private Sub GridStaElev_BeforeEdit(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridStaElev.BeforeEdit

        If eventArgs.Col > 0 Then
            GridStaElev.Col = eventArgs.Col
            GridStaElev.Row = eventArgs.Row
            If eventArgs.Col = 3 And eventArgs.Row = 1 Then
                GridStaElev.Text = "---"
            ElseIf eventArgs.Col = 3 And HHVal(GridStaElev.Text) <= 0 Then
                GridStaElev.Text = DefNValue
            End If
        End If

    End Sub

    Private Sub GridStaElev_EnterCell(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles GridStaElev.EnterCell

        ' Locks only row 1's n cell; every other cell stays editable by keyboard and mouse.
        If GridStaElev.Row = 1 And GridStaElev.Col = 3 Then
            GridStaElev.Editable = EditableSettings.flexEDNone
        Else
            GridStaElev.Editable = EditableSettings.flexEDKbdMouse
        End If

    End Sub
	
	''' <summary>
	''' Moves each row from the current one down by one and blanks the current row; the last row's
	''' text is dropped. With the cursor on row 5, rows 5 to 49 move to 6 to 50.
	''' </summary>
	Private Sub InsertRowBut_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InsertRowBut.Click
		
		Dim i As Short
		
		Dim Row As Short
		Dim StrSta, StrElev, StrNV As String
		Row = GridStaElev.Row
		For i = GridStaElev.Rows - 1 To Row + 1 Step -1
			
			GridStaElev.Row = i - 1
			
			GridStaElev.Col = 1
			StrSta = GridStaElev.Text
			
			GridStaElev.Col = 2
			StrElev = GridStaElev.Text
			
			GridStaElev.Col = 3
			StrNV = GridStaElev.Text
			
			GridStaElev.Row = i
			
			GridStaElev.Col = 1
			GridStaElev.Text = StrSta
			
			GridStaElev.Col = 2
			GridStaElev.Text = StrElev
			
			GridStaElev.Col = 3
			GridStaElev.Text = StrNV
			
		Next 
		' After the loop i equals Row, the row just opened; if Row is the last row the loop body
		' never runs and only that row is blanked.
		GridStaElev.Row = i
		
		GridStaElev.Col = 1
		GridStaElev.Text = ""
		
		GridStaElev.Col = 2
		GridStaElev.Text = ""
		
		GridStaElev.Col = 3
		GridStaElev.Text = ""
		
		GridStaElev.Row = Row
		GridStaElev.Col = 1
        GridStaElev.Focus()
		
    End Sub

    ''' <summary>
    ''' Stores every grid row, even blank ones, so blank cells become whatever HHVal returns for
    ''' empty text.
    ''' </summary>
    Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click

        Dim i As Short
        Dim ChMinEl As Single

        INeedSaved = True
        For i = 1 To GridStaElev.Rows - 1
            GridStaElev.Row = i
            GridStaElev.Col = 1
            StaEl(i, 0, SC).Value = HHVal(GridStaElev.Text)
            GridStaElev.Col = 2
            StaEl(i, 1, SC).Value = HHVal(GridStaElev.Text)
            GridStaElev.Col = 3
            ChUNVC(i, SC) = HHVal(GridStaElev.Text)
        Next

        ' 100000 is a sentinel: ChInvEl(SC) is updated only when at least one non-empty point
        ' exists. With elevations 12.5, 8.0 and 10.0 it becomes 8.0.
        ChMinEl = 100000
        For i = 1 To GridStaElev.Rows - 1
            If StaEl(i, 0, SC).EngValue > 0 Or StaEl(i, 1, SC).EngValue > 0 Then
                If StaEl(i, 1, SC).EngValue < ChMinEl Then
                    ChMinEl = StaEl(i, 1, SC).EngValue
                End If
            End If
        Next

        If ChMinEl < 100000 Then ChInvEl(SC).EngValue = ChMinEl
        ' Closes through the cancel handler, so the form's DialogResult is Cancel after OK too;
        ' the stored arrays and INeedSaved carry the result.
        CancelButton_Renamed_Click(CancelButton_Renamed, New System.EventArgs())

    End Sub

End Class
