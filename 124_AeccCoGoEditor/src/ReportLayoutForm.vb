' Lets the user lay out a report: which of five sections appear and in what order, the report and
' section titles, and each section's column headers, their order and whether each is shown. The
' two list boxes hold the section names, and the names map to the codes 1 to 5 stored in
' ReportSections. The grid edits one section at a time and is written back to the settings before
' a different section is loaded. Every edit goes straight into My.Settings, so Cancel reloads the
' copy saved when the form opened, and OK saves. Preview renders the saved layout as HTML.
Imports Autodesk.AECC.Interop.UiLand

''' <summary>
''' All layout state lives in My.Settings, not in the form; controls are filled from it and every
''' handler writes changes back at once.
''' </summary>
Public Class ReportLayoutForm
    Public cSettings As New Collection

#Region "Layout Form Functions"

    ''' <summary>
    ''' Builds the form from the stored layout: shown sections in stored order on the right, unused
    ''' ones on the left, then the title and the arrow images.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        My.Settings.Save()

        'Layout List Boxes
        Dim used(5) As Boolean
        ' ReportSections is a comma-separated list of codes such as "3,1,5". An empty setting
        ' splits into one empty string, which matches no case, so all five sections then start out
        ' available.
        For Each section As String In Split(My.Settings.ReportSections, ",")
            ' Each code adds the section's display name, in stored order; a repeated code adds the
            ' name twice.
            Select Case section
                Case "1"
                    listUsed.Items.Add(My.Resources.AECCTRT_STR_CLOSURE_REPORT)
                    used(1) = True
                Case "2"
                    listUsed.Items.Add(My.Resources.AECCTRT_STR_POINT)
                    used(2) = True
                Case "3"
                    listUsed.Items.Add(My.Resources.AECCTRT_STR_INPUT_DATA)
                    used(3) = True
                Case "4"
                    listUsed.Items.Add(My.Resources.AECCTRT_STR_TRAVERSE_DATA)
                    used(4) = True
                Case "5"
                    listUsed.Items.Add(My.Resources.AECCTRT_STR_ADJUSTMENT_REPORT)
                    used(5) = True
            End Select
        Next

        ' Any section whose code never appeared is offered in the available list, in fixed order 1
        ' to 5.
        If Not used(1) Then
            listAvailable.Items.Add(My.Resources.AECCTRT_STR_CLOSURE_REPORT)
        End If
        If Not used(2) Then
            listAvailable.Items.Add(My.Resources.AECCTRT_STR_POINT)
        End If
        If Not used(3) Then
            listAvailable.Items.Add(My.Resources.AECCTRT_STR_INPUT_DATA)
        End If
        If Not used(4) Then
            listAvailable.Items.Add(My.Resources.AECCTRT_STR_TRAVERSE_DATA)
        End If
        If Not used(5) Then
            listAvailable.Items.Add(My.Resources.AECCTRT_STR_ADJUSTMENT_REPORT)
        End If

        'Fill in Report Title Control
        ReportTitleText.Text = My.Settings.ReportTitle
        'Move buttons up and down
        Dim i As Drawing.Bitmap = My.Resources.MoveUp
        ' MakeTransparent with no argument treats the bitmap's lower-left pixel colour as
        ' transparent. One bitmap object is shared by both up buttons, and another by both down
        ' buttons.
        i.MakeTransparent()
        buttonUp.Image = i
        buttonRowUp.Image = i
        i = My.Resources.MoveDown
        i.MakeTransparent()
        buttonDown.Image = i
        buttonRowDown.Image = i

    End Sub
    ''' <summary>
    ''' Moves the selected available section into the used list, ahead of the used item that is
    ''' selected, or at the end when none is selected.
    ''' </summary>
    Private Sub buttonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonAdd.Click
        Try
            ' With nothing selected in the available list, SelectedItem is Nothing and ToString
            ' throws. The empty Catch then ends the click with no change.
            Dim Value As String = listAvailable.SelectedItem.ToString
            ' The first add to an empty or unselected list goes to the end and selects index 0.
            ' Setting it raises SelectedIndexChanged, which loads that section into the grid.
            If listUsed.SelectedIndices.Count = 0 Then
                listUsed.Items.Add(Value)
                listUsed.SelectedIndex = 0
            Else
                ' Insert puts the new name at the selected position and pushes the selected item
                ' down. The next line then steps SelectedIndex back by one.
                listUsed.Items.Insert(listUsed.SelectedIndex, Value)
                listUsed.SelectedIndex -= 1
            End If

            ' Removing by value drops the first matching name from the available list.
            listAvailable.Items.Remove(Value)
            If listUsed.Items.Count > 0 Then
                buttonRemove.Enabled = True
            End If
            If listAvailable.Items.Count = 0 Then
                buttonAdd.Enabled = False
            End If

            ' Rewrites ReportSections from the new order of the used list. Nothing is saved to
            ' disk until OK.
            SaveSettings()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Moves the selected used section back to the available list, where it is appended at the end.
    ''' </summary>
    Private Sub buttonRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonRemove.Click
        Try
            ' As in Add, having no selection throws here, and the empty Catch swallows it.
            Dim Value As String = listUsed.SelectedItem.ToString
            listAvailable.Items.Add(Value)
            listUsed.Items.Remove(Value)
            ' Once the last section is gone, the grid and section label are cleared. With the
            ' label empty, ChangeSection matches no section and writes nothing for the old one.
            If listUsed.Items.Count = 0 Then
                buttonRemove.Enabled = False
                dgColumns.Rows.Clear()
                SectionLabel.Text = ""
            End If
            If listAvailable.Items.Count > 0 Then
                buttonAdd.Enabled = True
            End If

            SaveSettings()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Swaps the selected used section with the one above it by removing it and inserting it one
    ''' place higher.
    ''' </summary>
    Private Sub buttonUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonUp.Click
        Try
            ' Index 0 would give Insert(-1). listUsed_SelectedIndexChanged disables this button
            ' whenever the top item is selected.
            Dim Value As String = listUsed.SelectedItem.ToString
            Dim index As Integer = listUsed.SelectedIndex
            listUsed.Items.Remove(Value)
            listUsed.Items.Insert(index - 1, Value)
            ' Reselecting the moved item raises SelectedIndexChanged, which refreshes the arrow
            ' buttons and reloads the grid for this section.
            listUsed.SelectedIndex() = index - 1
            SaveSettings()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Mirror of buttonUp_Click. The button is disabled while the last item is selected, so index +
    ''' 1 stays within the list after the removal.
    ''' </summary>
    Private Sub buttonDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonDown.Click
        Try
            Dim Value As String = listUsed.SelectedItem.ToString
            Dim index As Integer = listUsed.SelectedIndex
            listUsed.Items.Remove(Value)
            listUsed.Items.Insert(index + 1, Value)
            listUsed.SelectedIndex() = index + 1
            SaveSettings()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Settings were already changed in memory by the handlers. This writes the section order and
    ''' title once more, then persists everything.
    ''' </summary>
    Private Sub buttonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click
        SaveSettings()
        My.Settings.Save()
    End Sub
    ''' <summary>
    ''' Encodes the used list as comma-separated codes by comparing each display name with the
    ''' resource strings. For example, the used items Point then Closure Report give "2,1". A name
    ''' that matches no resource adds nothing, but its separating comma is still written.
    ''' </summary>
    Private Sub SaveSettings()
        Dim iIndex As Integer = 0
        Dim strStorage As String = ""
        ' The comma goes before each entry except the first, so the result has no trailing comma.
        For iIndex = 0 To (listUsed.Items.Count - 1)
            If Not iIndex = 0 Then
                strStorage &= ","
            End If
            Dim Value As String = listUsed.Items.Item(iIndex).ToString
            Select Case Value
                Case My.Resources.AECCTRT_STR_CLOSURE_REPORT
                    strStorage &= "1"
                Case My.Resources.AECCTRT_STR_POINT
                    strStorage &= "2"
                Case My.Resources.AECCTRT_STR_INPUT_DATA
                    strStorage &= "3"
                Case My.Resources.AECCTRT_STR_TRAVERSE_DATA
                    strStorage &= "4"
                Case My.Resources.AECCTRT_STR_ADJUSTMENT_REPORT
                    strStorage &= "5"
            End Select
        Next

        ' Unlike ReportTitleText_TextChanged, this stores the title text untrimmed, even when it
        ' is empty.
        My.Settings.ReportSections = strStorage
        'Report Title
        My.Settings.ReportTitle = ReportTitleText.Text
    End Sub
    ''' <summary>
    ''' Drops every in-memory change made since the last Save. The constructor's Save means this
    ''' reaches back to the state when the form opened.
    ''' </summary>
    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        My.Settings.Reload()
    End Sub
    ''' <summary>
    ''' Runs whenever the used-list selection changes, from a click or from code setting
    ''' SelectedIndex.
    ''' </summary>
    Private Sub listUsed_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listUsed.SelectedIndexChanged
        ' Must come before the Edit call below. The grid and SectionLabel still describe the old
        ' section, so this writes the old section's edits back before the grid is rebuilt.
        ChangeSection()
        ' No selection gives -1, which leaves Up enabled; the Try in its handler covers that case.
        If listUsed.SelectedIndex = 0 Then
            buttonUp.Enabled = False
        Else
            buttonUp.Enabled = True
        End If
        ' For a one-item list the selected index 0 equals Count - 1, so both Up and Down end up
        ' disabled.
        If listUsed.SelectedIndex = listUsed.Items.Count - 1 Then
            buttonDown.Enabled = False
        Else
            buttonDown.Enabled = True
        End If
        ' Loads the grid for the newly selected section. With no selection, SelectedItem.ToString
        ' throws, and the empty Catch leaves the grid as it was.
        Try
            Dim Value As String = listUsed.SelectedItem.ToString
            Select Case Value
                Case My.Resources.AECCTRT_STR_CLOSURE_REPORT
                    EditClosure()
                Case My.Resources.AECCTRT_STR_POINT
                    EditPoint()
                Case My.Resources.AECCTRT_STR_INPUT_DATA
                    EditInput()
                Case My.Resources.AECCTRT_STR_TRAVERSE_DATA
                    EditTraverse()
                Case My.Resources.AECCTRT_STR_ADJUSTMENT_REPORT
                    EditAdjustment()
            End Select

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Saves the grid back into settings for whichever section SectionLabel names. Cell 0 holds the
    ''' field's display name, cell 1 the header text, and cell 2 the show flag. The grid's row order
    ''' becomes the field-order setting, in which a code's sign stores the show flag. Handlers call
    ''' this before a reload or preview so grid edits are not lost.
    ''' </summary>
    Private Sub ChangeSection()
        Dim Settings As String
        ' Commits an edit still in progress, such as a just-clicked checkbox or header text being
        ' typed, so the loops below read the new value.
        dgColumns.EndEdit()
        Dim row As DataGridViewRow
        Settings = ""
        'Change Infomation for section
        Select Case SectionLabel.Text
            ' Closure codes: length 1, error 2, error part 3, north 4, east 5, direction 6. For
            ' example, the rows error (shown), length (hidden), east (shown) give "2,-1,5". A row
            ' whose display name matches none of these adds nothing.
            Case My.Resources.AECCTRT_STR_CLOSURE_SECTION
                For Each row In dgColumns.Rows
                    ' Only rows with all three cells are read, since cell 2 is read below.
                    If row.Cells.Count >= 3 Then
                        ' An empty checkbox cell has the value Nothing, which converts to False.
                        ' The field is then stored with a negative code.
                        Dim bDisplay As Boolean = row.Cells(2).Value
                        ' Convert.ToString turns a Nothing cell into an empty string, which
                        ' matches no field, so that row is skipped.
                        Dim col As String = Convert.ToString(row.Cells(0).Value)
                        Select Case col
                            Case My.Resources.AECCTRT_STR_CLOSURE_LENGTH
                                If bDisplay Then
                                    Settings &= "1,"
                                Else
                                    Settings &= "-1,"
                                End If
                                ' The header text is stored per field, separately from the order.
                                ' It is written even when the field is hidden, so it is kept if
                                ' the field is shown again.
                                My.Settings.closureLength = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_CLOSURE_ERROR
                                If bDisplay Then
                                    Settings &= "2,"
                                Else
                                    Settings &= "-2,"
                                End If
                                My.Settings.closureError = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_ERROR_PART
                                If bDisplay Then
                                    Settings &= "3,"
                                Else
                                    Settings &= "-3,"
                                End If
                                My.Settings.closurePart = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_CLOSURE_NORTH
                                If bDisplay Then
                                    Settings &= "4,"
                                Else
                                    Settings &= "-4,"
                                End If
                                My.Settings.closureNorth = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_CLOSURE_EAST
                                If bDisplay Then
                                    Settings &= "5,"
                                Else
                                    Settings &= "-5,"
                                End If
                                My.Settings.closureEast = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_CLOSURE_DIRECTION
                                If bDisplay Then
                                    Settings &= "6,"
                                Else
                                    Settings &= "-6,"
                                End If
                                My.Settings.closureDirection = row.Cells(1).Value.ToString
                        End Select
                    End If
                Next
                ' Every code was written with a trailing comma, so the last one is trimmed off,
                ' for example "2,-1,5," becomes "2,-1,5".
                Settings = Settings.TrimEnd(",")
                My.Settings.closureFields = Settings

            ' Point codes: point of beginning 1, point of closure 2, name 3, northing 4, easting
            ' 5. Codes 1 and 2 become rows in the preview and codes 3 to 5 become columns.
            Case My.Resources.AECCTRT_STR_POINT_SECTION
                For Each row In dgColumns.Rows
                    If row.Cells.Count >= 3 Then
                        Dim bDisplay As Boolean = row.Cells(2).Value
                        Dim col As String = Convert.ToString(row.Cells(0).Value)
                        Select Case col
                            Case My.Resources.AECCTRT_STR_POINT_OF_BEGINNING
                                If bDisplay Then
                                    Settings &= "1,"
                                Else
                                    Settings &= "-1,"
                                End If
                                My.Settings.pointPOB = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_POINT_OF_CLOSURE
                                If bDisplay Then
                                    Settings &= "2,"
                                Else
                                    Settings &= "-2,"
                                End If
                                My.Settings.pointPOC = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_POINT_NAME
                                If bDisplay Then
                                    Settings &= "3,"
                                Else
                                    Settings &= "-3,"
                                End If
                                My.Settings.pointName = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_NORTHING
                                If bDisplay Then
                                    Settings &= "4,"
                                Else
                                    Settings &= "-4,"
                                End If
                                My.Settings.pointNorthing = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_EASTING
                                If bDisplay Then
                                    Settings &= "5,"
                                Else
                                    Settings &= "-5,"
                                End If
                                My.Settings.pointEasting = row.Cells(1).Value.ToString
                        End Select
                    End If
                Next
                Settings = Settings.TrimEnd(",")
                My.Settings.pointOrder = Settings

            ' Input codes run from side 1 to description 6. The Side, Angle and Distance names are
            ' shared with the traverse and adjustment sections, but each section stores them in
            ' its own settings.
            Case My.Resources.AECCTRT_STR_INPUT_SECTION
                For Each row In dgColumns.Rows
                    If row.Cells.Count >= 3 Then
                        Dim bDisplay As Boolean = row.Cells(2).Value
                        Dim col As String = Convert.ToString(row.Cells(0).Value)
                        Select Case col
                            Case My.Resources.AECCTRT_STR_SIDE
                                If bDisplay Then
                                    Settings &= "1,"
                                Else
                                    Settings &= "-1,"
                                End If
                                My.Settings.inputSide = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_ANGLE
                                If bDisplay Then
                                    Settings &= "2,"
                                Else
                                    Settings &= "-2,"
                                End If
                                My.Settings.inputAngle = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_DISTANCE
                                If bDisplay Then
                                    Settings &= "3,"
                                Else
                                    Settings &= "-3,"
                                End If
                                My.Settings.inputDistance = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_RADIUS
                                If bDisplay Then
                                    Settings &= "4,"
                                Else
                                    Settings &= "-4,"
                                End If
                                My.Settings.inputRadius = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_DELTA
                                If bDisplay Then
                                    Settings &= "5,"
                                Else
                                    Settings &= "-5,"
                                End If
                                My.Settings.inputDelta = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_DESCRIPTION
                                If bDisplay Then
                                    Settings &= "6,"
                                Else
                                    Settings &= "-6,"
                                End If
                                My.Settings.inputDescription = row.Cells(1).Value.ToString
                        End Select
                    End If
                Next
                Settings = Settings.TrimEnd(",")
                My.Settings.inputOrder = Settings

            ' Traverse codes: side 1, direction 2, angle 3, distance 4, northing 5, easting 6. The
            ' angle is code 3 here but code 2 in the input section.
            Case My.Resources.AECCTRT_STR_TRAVERSE_SECTION
                For Each row In dgColumns.Rows
                    If row.Cells.Count >= 3 Then
                        Dim bDisplay As Boolean = row.Cells(2).Value
                        Dim col As String = Convert.ToString(row.Cells(0).Value)
                        Select Case col
                            Case My.Resources.AECCTRT_STR_SIDE
                                If bDisplay Then
                                    Settings &= "1,"
                                Else
                                    Settings &= "-1,"
                                End If
                                My.Settings.traverseSide = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_DIRECTION
                                If bDisplay Then
                                    Settings &= "2,"
                                Else
                                    Settings &= "-2,"
                                End If
                                My.Settings.traverseDirection = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_ANGLE
                                If bDisplay Then
                                    Settings &= "3,"
                                Else
                                    Settings &= "-3,"
                                End If
                                My.Settings.traverseAngle = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_DISTANCE
                                If bDisplay Then
                                    Settings &= "4,"
                                Else
                                    Settings &= "-4,"
                                End If
                                My.Settings.traverseDistance = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_NORTHINGY
                                If bDisplay Then
                                    Settings &= "5,"
                                Else
                                    Settings &= "-5,"
                                End If
                                My.Settings.traverseNorth = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_EASTINGX
                                If bDisplay Then
                                    Settings &= "6,"
                                Else
                                    Settings &= "-6,"
                                End If
                                My.Settings.traverseEast = row.Cells(1).Value.ToString
                        End Select
                    End If
                Next
                Settings = Settings.TrimEnd(",")
                My.Settings.traverseOrder = Settings

            ' Adjustment uses nine codes. Code 2 has the Angle display name but is stored in
            ' adjustmentBearing.
            Case My.Resources.AECCTRT_STR_ADJUSTMENT_SECTION
                For Each row In dgColumns.Rows
                    If row.Cells.Count >= 3 Then
                        Dim bDisplay As Boolean = row.Cells(2).Value
                        Dim col As String = Convert.ToString(row.Cells(0).Value)
                        Select Case col
                            Case My.Resources.AECCTRT_STR_SIDE
                                If bDisplay Then
                                    Settings &= "1,"
                                Else
                                    Settings &= "-1,"
                                End If
                                My.Settings.adjustmentSide = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_ANGLE
                                If bDisplay Then
                                    Settings &= "2,"
                                Else
                                    Settings &= "-2,"
                                End If
                                My.Settings.adjustmentBearing = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_DISTANCE
                                If bDisplay Then
                                    Settings &= "3,"
                                Else
                                    Settings &= "-3,"
                                End If
                                My.Settings.adjustmentDistance = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_DELTAY
                                If bDisplay Then
                                    Settings &= "4,"
                                Else
                                    Settings &= "-4,"
                                End If
                                My.Settings.adjustmentDeltaY = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_DELTAX
                                If bDisplay Then
                                    Settings &= "5,"
                                Else
                                    Settings &= "-5,"
                                End If
                                My.Settings.adjustmentDeltaX = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_DELTA_ANGLE1
                                If bDisplay Then
                                    Settings &= "6,"
                                Else
                                    Settings &= "-6,"
                                End If
                                My.Settings.adjustmentDeltaA = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_DELTA_DISTANCE
                                If bDisplay Then
                                    Settings &= "7,"
                                Else
                                    Settings &= "-7,"
                                End If
                                My.Settings.adjustmentDeltaD = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_ADJUSTMENT_NORTHING
                                If bDisplay Then
                                    Settings &= "8,"
                                Else
                                    Settings &= "-8,"
                                End If
                                My.Settings.adjustmentNorthing = row.Cells(1).Value.ToString
                            Case My.Resources.AECCTRT_STR_ADJUSTMENT_EASTING
                                If bDisplay Then
                                    Settings &= "9,"
                                Else
                                    Settings &= "-9,"
                                End If
                                My.Settings.adjustmentEasting = row.Cells(1).Value.ToString
                        End Select
                    End If
                Next
                Settings = Settings.TrimEnd(",")
                My.Settings.adjustmentOrder = Settings
        End Select

    End Sub
    ''' <summary>
    ''' Fills the grid from closureFields: row n gets the field whose code is the n-th entry, with
    ''' its stored header text and a checkbox set from the code's sign.
    ''' </summary>
    Private Sub EditClosure()
        ' The label is set before the title box. Changing the title box fires
        ' SectionTitleText_TextChanged, which uses the label to pick the setting to write.
        SectionLabel.Text = My.Resources.AECCTRT_STR_CLOSURE_SECTION
        SectionTitleText.Text = My.Settings.ClosureTitle
        dgColumns.Rows.Clear()
        ' The grid always gets six blank rows, one per closure field, and the stored codes fill
        ' them from the top.
        dgColumns.Rows.Add(6)
        Dim closureSetting As String() = Split(My.Settings.closureFields, ",")
        Dim columnsDisplayed(6) As Boolean
        Dim iCount As Integer = 0
        For Each f As String In closureSetting
            Dim row As DataGridViewRow = dgColumns.Rows(iCount)
            Dim pos As Integer
            ' Each entry is a signed code: the absolute value selects the field and the sign the
            ' checkbox. For example, "-3" fills the row with the error part name, the closurePart
            ' header, and an unchecked box.
            pos = CInt(f)
            Select Case Math.Abs(pos)
                Case 1
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_CLOSURE_LENGTH
                    row.Cells(1).Value = My.Settings.closureLength
                Case 2
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_CLOSURE_ERROR
                    row.Cells(1).Value = My.Settings.closureError
                Case 3
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_ERROR_PART
                    row.Cells(1).Value = My.Settings.closurePart
                Case 4
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_CLOSURE_NORTH
                    row.Cells(1).Value = My.Settings.closureNorth
                Case 5
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_CLOSURE_EAST
                    row.Cells(1).Value = My.Settings.closureEast
                Case 6
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_CLOSURE_DIRECTION
                    row.Cells(1).Value = My.Settings.closureDirection
            End Select
            ' Zero or negative leaves the field hidden; only a positive code checks the box.
            If pos > 0 Then
                row.Cells(2).Value = True
            Else
                row.Cells(2).Value = False
            End If
            iCount += 1
        Next

    End Sub
    ''' <summary>
    ''' Same scheme as EditClosure, with five point fields read from pointOrder.
    ''' </summary>
    Private Sub EditPoint()
        SectionLabel.Text = My.Resources.AECCTRT_STR_POINT_SECTION
        SectionTitleText.Text = My.Settings.PointTitle
        dgColumns.Rows.Clear()
        dgColumns.Rows.Add(5)
        Dim pointSetting As String() = Split(My.Settings.pointOrder, ",")
        Dim iCount As Integer = 0
        For Each f As String In pointSetting
            Dim row As DataGridViewRow = dgColumns.Rows(iCount)
            Dim pos As Integer
            pos = CInt(f)
            Select Case Math.Abs(pos)
                Case 1
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_POINT_OF_BEGINNING
                    row.Cells(1).Value = My.Settings.pointPOB
                Case 2
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_POINT_OF_CLOSURE
                    row.Cells(1).Value = My.Settings.pointPOC
                Case 3
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_POINT_NAME
                    row.Cells(1).Value = My.Settings.pointName
                Case 4
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_NORTHING
                    row.Cells(1).Value = My.Settings.pointNorthing
                Case 5
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_EASTING
                    row.Cells(1).Value = My.Settings.pointEasting
            End Select
            If pos > 0 Then
                row.Cells(2).Value = True
            Else
                row.Cells(2).Value = False
            End If
            iCount += 1
        Next
    End Sub
    ''' <summary>
    ''' Same scheme as EditClosure, with six input fields read from inputOrder.
    ''' </summary>
    Private Sub EditInput()
        SectionLabel.Text = My.Resources.AECCTRT_STR_INPUT_SECTION
        SectionTitleText.Text = My.Settings.InputTitle
        dgColumns.Rows.Clear()
        dgColumns.Rows.Add(6)
        Dim closureSetting As String() = Split(My.Settings.inputOrder, ",")
        Dim iCount As Integer = 0
        For Each f As String In closureSetting
            Dim row As DataGridViewRow = dgColumns.Rows(iCount)
            Dim pos As Integer
            pos = CInt(f)
            Select Case Math.Abs(pos)
                Case 1
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_SIDE
                    row.Cells(1).Value = My.Settings.inputSide
                Case 2
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_ANGLE
                    row.Cells(1).Value = My.Settings.inputAngle
                Case 3
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_DISTANCE
                    row.Cells(1).Value = My.Settings.inputDistance
                Case 4
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_RADIUS
                    row.Cells(1).Value = My.Settings.inputRadius
                Case 5
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_DELTA
                    row.Cells(1).Value = My.Settings.inputDelta
                Case 6
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_DESCRIPTION
                    row.Cells(1).Value = My.Settings.inputDescription
            End Select
            If pos > 0 Then
                row.Cells(2).Value = True
            Else
                row.Cells(2).Value = False
            End If
            iCount += 1
        Next
    End Sub
    ''' <summary>
    ''' Same scheme as EditClosure, with six traverse fields read from traverseOrder.
    ''' </summary>
    Private Sub EditTraverse()
        SectionLabel.Text = My.Resources.AECCTRT_STR_TRAVERSE_SECTION
        SectionTitleText.Text = My.Settings.TraverseTitle
        dgColumns.Rows.Clear()
        dgColumns.Rows.Add(6)
        Dim closureSetting As String() = Split(My.Settings.traverseOrder, ",")
        Dim iCount As Integer = 0
        For Each f As String In closureSetting
            Dim row As DataGridViewRow = dgColumns.Rows(iCount)
            Dim pos As Integer
            pos = CInt(f)
            Select Case Math.Abs(pos)
                Case 1
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_SIDE
                    row.Cells(1).Value = My.Settings.traverseSide
                Case 2
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_DIRECTION
                    row.Cells(1).Value = My.Settings.traverseDirection
                Case 3
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_ANGLE
                    row.Cells(1).Value = My.Settings.traverseAngle
                Case 4
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_DISTANCE
                    row.Cells(1).Value = My.Settings.traverseDistance
                Case 5
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_NORTHINGY
                    row.Cells(1).Value = My.Settings.traverseNorth
                Case 6
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_EASTINGX
                    row.Cells(1).Value = My.Settings.traverseEast
            End Select
            If pos > 0 Then
                row.Cells(2).Value = True
            Else
                row.Cells(2).Value = False
            End If
            iCount += 1
        Next
    End Sub
    ''' <summary>
    ''' Same scheme as EditClosure, with nine adjustment rows read from adjustmentOrder. Code 2
    ''' reads its header from adjustmentBearing.
    ''' </summary>
    Private Sub EditAdjustment()
        SectionLabel.Text = My.Resources.AECCTRT_STR_ADJUSTMENT_SECTION
        SectionTitleText.Text = My.Settings.AdjustmentTitle
        dgColumns.Rows.Clear()
        dgColumns.Rows.Add(9)
        Dim closureSetting As String() = Split(My.Settings.adjustmentOrder, ",")
        Dim iCount As Integer = 0
        For Each f As String In closureSetting
            Dim row As DataGridViewRow = dgColumns.Rows(iCount)
            Dim pos As Integer
            pos = CInt(f)
            Select Case Math.Abs(pos)
                Case 1
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_SIDE
                    row.Cells(1).Value = My.Settings.adjustmentSide
                Case 2
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_ANGLE
                    row.Cells(1).Value = My.Settings.adjustmentBearing
                Case 3
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_DISTANCE
                    row.Cells(1).Value = My.Settings.adjustmentDistance
                Case 4
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_DELTAY
                    row.Cells(1).Value = My.Settings.adjustmentDeltaY
                Case 5
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_DELTAX
                    row.Cells(1).Value = My.Settings.adjustmentDeltaX
                Case 6
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_DELTA_ANGLE1
                    row.Cells(1).Value = My.Settings.adjustmentDeltaA
                Case 7
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_DELTA_DISTANCE
                    row.Cells(1).Value = My.Settings.adjustmentDeltaD
                Case 8
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_ADJUSTMENT_NORTHING
                    row.Cells(1).Value = My.Settings.adjustmentNorthing
                Case 9
                    row.Cells(0).Value = My.Resources.AECCTRT_STR_ADJUSTMENT_EASTING
                    row.Cells(1).Value = My.Settings.adjustmentEasting
            End Select
            If pos > 0 Then
                row.Cells(2).Value = True
            Else
                row.Cells(2).Value = False
            End If
            iCount += 1
        Next
    End Sub
    ''' <summary>
    ''' Shows a sample of the report as HTML built from the saved settings. Only headings and empty
    ''' cells are drawn; no survey data is filled in.
    ''' </summary>
    Private Sub buttonPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonPreview.Click
        ' Saves the section in the grid first, so the preview reflects edits not yet written back.
        ChangeSection()

        Dim section As String
        Dim sections() As String
        Dim strBuilder As String = ""
        strBuilder &= "<h1>" & My.Settings.ReportTitle & "</h1>"
        sections = Split(My.Settings.ReportSections, ",")
        ' Sections appear in ReportSections order. A code with no case here, including the empty
        ' string from an empty setting, adds nothing.
        For Each section In sections
            Select Case section
                Case "1" 'Closure
                    Dim ClosureOut As String = ""
                    ClosureOut &= "<h2>" & My.Settings.ClosureTitle & "</h2>"
                    ClosureOut &= "<table  border=""1"" cellspacing=""0"" width=""100%"">"
                    Dim ClosureCollection As New Collection
                    Dim ClosureFields() As String = Split(My.Settings.closureFields, ",")

                    ' The cases match only the positive codes "1" to "6". Hidden fields stored as
                    ' "-n" fall through, so they drop out of the preview.
                    For Each field As String In ClosureFields
                        ClosureOut &= "<tr>"
                        ' Each shown field adds its header text followed by a blank cell. The
                        ' first field's blank cell is given half the table width.
                        Select Case field
                            Case "1"
                                ClosureOut &= "<td>" & My.Settings.closureLength & "</td>"
                                ClosureOut &= "<td width=""50%"">&nbsp</td>"
                            Case "2"
                                ClosureOut &= "<td>" & My.Settings.closureError & "</td>"
                                ClosureOut &= "<td>&nbsp</td>"
                            Case "3"
                                ClosureOut &= "<td>" & My.Settings.closurePart & "</td>"
                                ClosureOut &= "<td>&nbsp</td>"
                            Case "4"
                                ClosureOut &= "<td>" & My.Settings.closureNorth & "</td>"
                                ClosureOut &= "<td>&nbsp</td>"
                            Case "5"
                                ClosureOut &= "<td>" & My.Settings.closureEast & "</td>"
                                ClosureOut &= "<td>&nbsp</td>"
                            Case "6"
                                ClosureOut &= "<td>" & My.Settings.closureDirection & "</td>"
                                ClosureOut &= "<td>&nbsp</td>"
                        End Select

                    Next
                    ClosureOut &= "</tr>"
                    ClosureOut &= "</table>"
                    strBuilder &= ClosureOut
                ' The point table treats codes 1 and 2 as row labels and codes 3 to 5 as column
                ' headers. For example, "1,-2,3,4" gives a header row of a blank corner, name and
                ' northing, then one row for the point of beginning with two blank cells. The
                ' point of closure is hidden, so it gets no row.
                Case "2" 'Point
                    Dim PointOut As String = ""
                    PointOut &= "<h2>" & My.Settings.PointTitle & "</h2>"
                    PointOut &= "<table  border=""1"" cellspacing=""0"" width=""100%"">"
                    Dim PointCol As String = ""
                    Dim point As String() = Split(My.Settings.pointOrder, ",")
                    Dim i As Integer
                    Dim point2 As Boolean = False
                    ' This blank header sits above the column of row labels.
                    PointOut &= "<th>&nbsp</th>"
                    Dim iCount As Integer = 0
                    ' The first pass writes the column headers and counts them in iCount. It also
                    ' notes whether either point row is shown, because row cells can only be
                    ' padded after the column count is known.
                    For Each field As String In point
                        Select Case field
                            Case "1"
                                point2 = True
                            Case "2"
                                point2 = True
                            Case "3"
                                PointOut &= "<th>" & My.Settings.pointName & "</th>"
                                iCount += 1
                            Case "4"
                                PointOut &= "<th>" & My.Settings.pointNorthing & "</th>"
                                iCount += 1
                            Case "5"
                                PointOut &= "<th>" & My.Settings.pointEasting & "</th>"
                                iCount += 1
                        End Select
                    Next
                    ' The second pass walks the same order again, so the beginning and closure
                    ' rows keep their stored relative order.
                    If point2 Then
                        For Each field As String In point
                            Select Case field
                                Case "1"
                                    PointOut &= "<tr><td>" & My.Settings.pointPOB & "</td>"
                                    ' Pads each row with one blank cell per visible column, so
                                    ' rows line up with the headers. When iCount is 0 the loop
                                    ' runs no times.
                                    For i = 1 To iCount
                                        PointOut &= "<td>&nbsp</td>"
                                    Next
                                    PointOut &= "</tr>"
                                Case "2"
                                    PointOut &= "<tr><td>" & My.Settings.pointPOC & "</td>"
                                    For i = 1 To iCount
                                        PointOut &= "<td>&nbsp</td>"
                                    Next
                                    PointOut &= "</tr>"
                            End Select
                        Next
                    End If
                    PointOut &= "</table>"
                    ' With no visible field at all, the partly built table is replaced by the bare
                    ' heading.
                    If iCount = 0 AndAlso point2 = False Then
                        PointOut = "<h2>" & My.Settings.PointTitle & "</h2>"
                    End If
                    strBuilder &= PointOut

                ' The input, traverse and adjustment sections each produce one header row of the
                ' visible fields, in stored order. Hidden codes match no case, the same as in the
                ' closure loop.
                Case "3" 'Input
                    Dim InputOut As String = ""
                    InputOut &= "<h2>" & My.Settings.InputTitle & "</h2>"
                    InputOut &= "<table  border=""1"" cellspacing=""0"" width=""100%"">"
                    Dim InputCol As String = ""
                    Dim input As String() = Split(My.Settings.inputOrder, ",")
                    InputOut &= "<tr>"
                    For Each field As String In input
                        Select Case field
                            Case "1"
                                InputOut &= "<th>" & My.Settings.inputSide & "</th>"
                            Case "2"
                                InputOut &= "<th>" & My.Settings.inputAngle & "</th>"
                            Case "3"
                                InputOut &= "<th>" & My.Settings.inputDistance & "</th>"
                            Case "4"
                                InputOut &= "<th>" & My.Settings.inputRadius & "</th>"
                            Case "5"
                                InputOut &= "<th>" & My.Settings.inputDelta & "</th>"
                            Case "6"
                                InputOut &= "<th>" & My.Settings.inputDescription & "</th>"
                        End Select
                    Next
                    InputOut &= "</tr>"
                    InputOut &= "</table>"
                    strBuilder &= InputOut

                Case "4" 'Traverse
                    Dim TraverseOut As String = ""
                    TraverseOut &= "<h2>" & My.Settings.TraverseTitle & "</h2>"
                    TraverseOut &= "<table  border=""1"" cellspacing=""0"" width=""100%"">"
                    Dim TraverseCol As String = ""
                    Dim traverse As String() = Split(My.Settings.traverseOrder, ",")
                    For Each field As String In traverse
                        Select Case field
                            Case "1"
                                TraverseOut &= "<th>" & My.Settings.traverseSide & "</th>"
                            Case "2"
                                TraverseOut &= "<th>" & My.Settings.traverseDirection & "</th>"
                            Case "3"
                                TraverseOut &= "<th>" & My.Settings.traverseAngle & "</th>"
                            Case "4"
                                TraverseOut &= "<th>" & My.Settings.traverseDistance & "</th>"
                            Case "5"
                                TraverseOut &= "<th>" & My.Settings.traverseNorth & "</th>"
                            Case "6"
                                TraverseOut &= "<th>" & My.Settings.traverseEast & "</th>"
                        End Select
                    Next
                    TraverseOut &= "</tr>"
                    TraverseOut &= "</table>"
                    strBuilder &= TraverseOut
                Case "5" 'Adjustment
                    Dim AdjustmentOut As String = ""
                    AdjustmentOut &= "<h2>" & My.Settings.AdjustmentTitle & "</h2>"
                    AdjustmentOut &= "<table  border=""1"" cellspacing=""0"" width=""100%"">"
                    Dim AdjustmentCol As String = ""
                    Dim adjustment As String() = Split(My.Settings.adjustmentOrder, ",")
                    For Each field As String In adjustment
                        Select Case field
                            Case "1"
                                AdjustmentOut &= "<th>" & My.Settings.adjustmentSide & "</th>"
                            Case "2"
                                AdjustmentOut &= "<th>" & My.Settings.adjustmentBearing & "</th>"
                            Case "3"
                                AdjustmentOut &= "<th>" & My.Settings.adjustmentDistance & "</th>"
                            Case "4"
                                AdjustmentOut &= "<th>" & My.Settings.adjustmentDeltaY & "</th>"
                            Case "5"
                                AdjustmentOut &= "<th>" & My.Settings.adjustmentDeltaX & "</th>"
                            Case "6"
                                AdjustmentOut &= "<th>" & My.Settings.adjustmentDeltaA & "</th>"
                            Case "7"
                                AdjustmentOut &= "<th>" & My.Settings.adjustmentDeltaD & "</th>"
                            Case "8"
                                AdjustmentOut &= "<th>" & My.Settings.adjustmentNorthing & "</th>"
                            Case "9"
                                AdjustmentOut &= "<th>" & My.Settings.adjustmentEasting & "</th>"
                        End Select
                    Next
                    AdjustmentOut &= "</tr>"
                    AdjustmentOut &= "</table>"
                    strBuilder &= AdjustmentOut
            End Select
        Next

        ' Assigning DocumentText loads the HTML string into the browser control, which replaces
        ' the previous preview.
        WebBrowser1.DocumentText = strBuilder

    End Sub
    ''' <summary>
    ''' Moves the current grid row up by swapping all three cell values with the row above. The rows
    ''' themselves stay in place and the focus follows the moved values.
    ''' </summary>
    Private Sub buttonRowUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonRowUp.Click
        Try
            ' With no current row, CurrentRow is Nothing and this throws before anything changes;
            ' the empty Catch ends the click.
            Dim index As Integer = dgColumns.CurrentRow.Index
            dgColumns.EndEdit()
            ' Row 0 has nothing above it, so the click does nothing there.
            If index > 0 Then
                Dim previousRow As DataGridViewRow = dgColumns.Rows(index - 1)
                Dim currentRow As DataGridViewRow = dgColumns.CurrentRow
                currentRow.Selected = False
                ' Values are swapped through temporaries for cells 0 to 2: display name, header
                ' text and show flag.
                For iLoop = 0 To 2
                    Dim tmp1 As Object = previousRow.Cells(iLoop).Value
                    Dim tmp2 As Object = currentRow.Cells(iLoop).Value
                    previousRow.Cells(iLoop).Value = tmp2
                    currentRow.Cells(iLoop).Value = tmp1
                Next
                ' Selection and the current cell move to the row now holding the moved values, so
                ' repeated clicks keep moving the same field.
                previousRow.Selected = True
                dgColumns.CurrentCell = previousRow.Cells(1)
                ' Writes the new order to the section's order setting at once. The stored codes
                ' follow grid row order.
                ChangeSection()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of buttonRowUp_Click. The last row is left alone because it has no row below it.
    ''' </summary>
    Private Sub buttonRowDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonRowDown.Click
        Try
            Dim index As Integer = dgColumns.CurrentRow.Index
            dgColumns.EndEdit()
            If index < dgColumns.RowCount - 1 Then
                Dim nextRow As DataGridViewRow = dgColumns.Rows(index + 1)
                Dim currentRow As DataGridViewRow = dgColumns.CurrentRow
                currentRow.Selected = False
                For iLoop = 0 To 2
                    Dim tmp1 As Object = currentRow.Cells(iLoop).Value
                    Dim tmp2 As Object = nextRow.Cells(iLoop).Value
                    currentRow.Cells(iLoop).Value = tmp2
                    nextRow.Cells(iLoop).Value = tmp1
                Next
                nextRow.Selected = True
                dgColumns.CurrentCell = nextRow.Cells(1)
                ChangeSection()
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Saves the section on any content click, such as a checkbox toggle. The EndEdit inside
    ''' ChangeSection commits the toggle before it is read.
    ''' </summary>
    Private Sub dgColumns_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgColumns.CellContentClick
        ChangeSection()
    End Sub
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted

    End Sub
#End Region

    ''' <summary>
    ''' Runs after the constructor has filled the lists. It disables Add or Remove when its source
    ''' list is empty, so those buttons start in a state that matches the lists.
    ''' </summary>
    Private Sub ReportLayoutForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If listAvailable.Items.Count = 0 Then
            buttonAdd.Enabled = False
        End If
        If listUsed.Items.Count = 0 Then
            buttonRemove.Enabled = False
            dgColumns.Rows.Clear()
        End If

    End Sub
    'Title Changes
    Private Sub ReportTitleText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportTitleText.TextChanged
        ' Saves the title on each keystroke, trimmed.
        Dim ReportTitle As String = ReportTitleText.Text
        ReportTitle = ReportTitle.Trim()
        ' A blank or whitespace-only entry is not saved, so the last non-empty title stays in
        ' settings until SaveSettings stores the raw text.
        If Not String.IsNullOrEmpty(ReportTitle) Then
            My.Settings.ReportTitle = ReportTitle
        End If
    End Sub
    ''' <summary>
    ''' Writes the section title box to the title setting of the section named in SectionLabel. The
    ''' Edit methods trigger this too when they load a section's title, which writes the same value
    ''' back.
    ''' </summary>
    Private Sub SectionTitleText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SectionTitleText.TextChanged
        Dim SectionTitle As String = SectionTitleText.Text
        SectionTitle = SectionTitle.Trim()
        If Not String.IsNullOrEmpty(SectionTitle) Then
            ' SectionLabel is compared with these fixed English strings, while the other methods
            ' compare it with resource strings. The title is saved only when the label text is
            ' exactly one of these five.
            Select Case SectionLabel.Text
                Case "Closure Section"
                    My.Settings.ClosureTitle = SectionTitle
                Case "Point Section"
                    My.Settings.PointTitle = SectionTitle
                Case "Input Section"
                    My.Settings.InputTitle = SectionTitle
                Case "Traverse Section"
                    My.Settings.TraverseTitle = SectionTitle
                Case "Adjustment Section"
                    My.Settings.AdjustmentTitle = SectionTitle
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Lays out the controls relative to the report title box and the OK button. The two lists
    ''' share the title box width on either side of the Add/Remove buttons, with a 5-pixel gap. For
    ''' example, a 400-pixel title box and a 30-pixel Add button give each list (400 - 30) / 2 - 5 =
    ''' 180 pixels.
    ''' </summary>
    Private Sub ReportLayoutForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'Repane layout form when resize
        listAvailable.Width = (ReportTitleText.Width - buttonAdd.Width) / 2 - 5
        ' Aligns the used list's right edge with the title box's right edge.
        listUsed.Left = ReportTitleText.Right - listAvailable.Width
        listUsed.Width = listAvailable.Width
        buttonAdd.Left = listAvailable.Right + 5
        buttonRemove.Left = buttonAdd.Left
        ' The grid takes 18/51 of the span from the row-up button down to OK. A 510-pixel span
        ' gives 180 pixels. The Double result is rounded to an Integer when it is assigned.
        dgColumns.Height = ((buttonOK.Top - buttonRowUp.Top) * 18) / 51
        ' The preview fills the rest of that span, with an 8-pixel gap above and below.
        WebBrowser1.Top = dgColumns.Bottom + 8
        WebBrowser1.Height = buttonOK.Top - WebBrowser1.Top - 8
        ' Centres Preview on the form width and places OK and Cancel 8 pixels to its left and
        ' right.
        buttonPreview.Left = Me.Width / 2 - buttonPreview.Width / 2
        buttonOK.Left = buttonPreview.Left - 8 - buttonOK.Width
        buttonCancel.Left = buttonPreview.Right + 8
    End Sub
End Class
