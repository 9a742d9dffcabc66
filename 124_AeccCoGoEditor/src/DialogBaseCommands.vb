' Connects the traverse dialog's grid and toolbar events to the shared g_Traverse object: the
' scale/rotate row, inserting, deleting, duplicating and moving rows, reversing directions, the
' curve calculator, zooming, and picking values in the drawing. Most handlers change
' gridTraverseData cells first and then call g_Traverse.UpdateLeg, UpdateFullTraverse(True) or
' g_Traverse.UpdatePolyline so the legs and the drawing follow the grid. The zoom handlers find a
' row's leg by its 1-based position in g_Traverse.cLegs (row index + 1), and Insert renumbers the
' iSide keys, so grid row order and leg order are meant to stay aligned. Most handlers catch their
' own exceptions; some report through PrintError and others end quietly.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput


Partial Public Class DialogBase
    Inherits System.Windows.Forms.Form

#Region " Traverse Drawing "
    ''' <summary>
    ''' Keeps the rotation angle in column 6 in step with the direction cells. Editing column 1 or
    ''' column 6 passes row 0's columns 1, 6 and 0 to SetScaleRotate. Editing column 2 or 4 stores
    ''' the two directions and writes their difference into column 6 but does not call
    ''' SetScaleRotate in this branch.
    ''' </summary>
    Private Sub ScaleRotateDataGridView_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ScaleRotateDataGridView.CellEndEdit
        Try
            ' Only the column 6 branch uses sValue; a cell holding Nothing makes ToString throw,
            ' which the Catch below reports.
            Dim sValue As String = ScaleRotateDataGridView(e.ColumnIndex, e.RowIndex).Value.ToString
            If e.ColumnIndex = 1 Then
                ' Reads row 0 whatever row was edited, so the grid is treated as having a single
                ' scale/rotate row.
                g_Traverse.SetScaleRotate(ScaleRotateDataGridView(1, 0).Value.ToString, ScaleRotateDataGridView(6, 0).Value.ToString, ScaleRotateDataGridView(0, 0).Value)
            ElseIf e.ColumnIndex = 2 Or e.ColumnIndex = 4 Then
                Dim dblAngle1 As Double = 0.0
                Dim dblAngle2 As Double = 0.0
                Dim sAngle1 As String = ScaleRotateDataGridView(2, e.RowIndex).Value.ToString
                Dim sAngle2 As String = ScaleRotateDataGridView(4, e.RowIndex).Value.ToString

                ' Both directions must parse. If the first fails, nothing changes; if only the
                ' second fails, g_sDirection1 is updated but the rotation angle keeps its old
                ' value.
                If GetAngleFromString(sAngle1, dblAngle1) Then
                    g_sDirection1 = sAngle1
                    If GetAngleFromString(sAngle2, dblAngle2) Then
                        g_sDirection2 = sAngle2
                        ' Example: directions that parse to 0.5 and 0.8 radians give a rotation of
                        ' 0.3 radians; a reversed order gives -0.3, and no normalisation is
                        ' applied here.
                        g_dblRotationAngle = dblAngle2 - dblAngle1
                        ScaleRotateDataGridView(6, e.RowIndex).Value = RadianAngleToDegreeString(g_dblRotationAngle, g_formatAnglePrec)
                    End If
                End If

            ElseIf e.ColumnIndex = 6 Then 'enter a value into the rotation angle
                ' Non-numeric text is left in the cell without updating the rotation or the
                ' traverse.
                If IsNumeric(sValue) Then
                    ' The parsed angle is written straight into g_dblRotationAngle through the
                    ' second argument; the Boolean result is not checked.
                    GetAngleFromString(sValue, g_dblRotationAngle)
                    ' Clearing both direction cells shows that the angle was typed in directly
                    ' rather than derived from them.
                    ScaleRotateDataGridView(2, e.RowIndex).Value = ""
                    ScaleRotateDataGridView(4, e.RowIndex).Value = ""
                    g_Traverse.SetScaleRotate(ScaleRotateDataGridView(1, 0).Value.ToString, ScaleRotateDataGridView(6, 0).Value.ToString, ScaleRotateDataGridView(0, 0).Value)
                End If
            End If
        Catch ex As Exception
            PrintError("error ScaleRotateDataGridView_CellEndEdit")
        End Try
    End Sub

    ''' <summary>
    ''' Commits a column 0 edit as soon as the cell becomes dirty, instead of waiting for the user
    ''' to leave the cell.
    ''' </summary>
    Private Sub ScaleRotateDataGridView_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScaleRotateDataGridView.CurrentCellDirtyStateChanged
        If Me.ScaleRotateDataGridView.CurrentCell.ColumnIndex = 0 Then
            Me.ScaleRotateDataGridView.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
#End Region

#Region "Grid View"

#Region "Context Menu - Insert, Delete, Duplicate"
    ''' <summary>
    ''' Inserts an empty row above the current row and shifts the iSide key of every later leg up by
    ''' one. Example: legs 1–4 with the insert at row index 2 become legs 1, 2, 4, 5, which leaves
    ''' key 3 free for the new row.
    ''' </summary>
    Private Sub InsertMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertMenuItem.Click
        Try
            Dim insertRowIndex As Integer = gridTraverseData.CurrentRow.Index
            gridTraverseData.Rows.Insert(insertRowIndex)

            ' Legs are first copied to a temporary collection because Collection keys cannot be
            ' changed in place, and renumbering in place could clash with keys that still exist.
            Dim tempCollection As New Microsoft.VisualBasic.Collection
            Dim tempLeg As TraverseLeg
            For Each tempLeg In g_Traverse.cLegs
                tempCollection.Add(tempLeg, CStr(tempLeg.iSide))
            Next
            ' The collection is emptied so that re-adding legs under their new keys cannot hit a
            ' duplicate key.
            g_Traverse.cLegs.Clear()
            For Each tempLeg In tempCollection
                If (tempLeg.iSide > insertRowIndex) Then
                    tempLeg.iSide += 1
                End If
                g_Traverse.cLegs.Add(tempLeg, CStr(tempLeg.iSide))

            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Removes the current row after a Yes/No confirmation, then rebuilds the traverse and its
    ''' polyline. The last grid row is never deleted.
    ''' </summary>
    Private Sub DeleteMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteMenuItem.Click
        Try
            Dim dgr As DataGridViewRow = gridTraverseData.CurrentRow
            Dim rind As Integer = dgr.Index
            If rind >= gridTraverseData.RowCount - 1 Then
                Exit Sub
            End If
            Dim response As MsgBoxResult = MsgBox(My.Resources.AECCTRT_STR_ARE_YOU_SURE_TO_DELETE_THE_ROW, MsgBoxStyle.YesNo, My.Resources.AECCTRT_STR_DELETE_ROW)
            If response = MsgBoxResult.Yes Then
                gridTraverseData.Rows.Remove(dgr)
                UpdateFullTraverse(True)
                g_Traverse.UpdatePolyline()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Adds a copy of the current row directly below it. The values of columns 0 through 6 are
    ''' copied one cell at a time, so any later columns are not copied.
    ''' </summary>
    Private Sub DuplicateMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DuplicateMenuItem.Click
        Try
            Dim rind As Integer = gridTraverseData.CurrentRow.Index
            gridTraverseData.Rows.InsertCopy(rind, rind + 1)
            gridTraverseData(0, rind + 1).Value = gridTraverseData(0, rind).Value
            gridTraverseData(1, rind + 1).Value = gridTraverseData(1, rind).Value
            gridTraverseData(2, rind + 1).Value = gridTraverseData(2, rind).Value
            gridTraverseData(3, rind + 1).Value = gridTraverseData(3, rind).Value
            gridTraverseData(4, rind + 1).Value = gridTraverseData(4, rind).Value
            gridTraverseData(5, rind + 1).Value = gridTraverseData(5, rind).Value
            gridTraverseData(6, rind + 1).Value = gridTraverseData(6, rind).Value
            UpdateFullTraverse(True)
            g_Traverse.UpdatePolyline()
        Catch
        End Try
    End Sub
#End Region

#Region "Move Grid Row Up and Down"
    ''' <summary>
    ''' Swaps every cell value with the row above, moves the selection and the current cell to
    ''' column 1 of that row, and updates both legs before the full refresh. Example: moving up from
    ''' row 3 exchanges rows 2 and 3, and row 2 becomes current.
    ''' </summary>
    Private Sub GridUpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridUpButton.Click
        Try
            Dim rind As Integer = gridTraverseData.CurrentRow.Index
            ' Ends any open edit first so the text being typed is included in the swap.
            gridTraverseData.EndEdit()
            If rind > 0 Then
                Dim previousRow As DataGridViewRow = gridTraverseData.Rows(rind - 1)
                ' Captured before CurrentCell changes, because CurrentRow then points to the other
                ' row.
                Dim currentRow As DataGridViewRow = gridTraverseData.CurrentRow
                currentRow.Selected = False
                For i As Integer = 0 To currentRow.Cells.Count - 1
                    Dim previousValue = previousRow.Cells(i).Value
                    Dim currentValue = currentRow.Cells(i).Value
                    previousRow.Cells(i).Value = currentValue
                    currentRow.Cells(i).Value = previousValue
                Next
                previousRow.Selected = True
                gridTraverseData.CurrentCell = previousRow.Cells(1)
                g_Traverse.UpdateLeg(gridTraverseData.Rows(previousRow.Index))
                g_Traverse.UpdateLeg(gridTraverseData.Rows(currentRow.Index))
                UpdateFullTraverse(True)
                UpdateCellColor()
            End If
        Catch
            PrintError("error grid up")
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors GridUpButton_Click, but only rows before RowCount - 2 can move. With 5 rows (indices
    ''' 0–4), only rows 0–2 move down, so nothing is swapped into the last row.
    ''' </summary>
    Private Sub GridDownButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridDownButton.Click
        Try
            Dim rind As Integer = gridTraverseData.CurrentRow.Index
            gridTraverseData.EndEdit()
            If rind < gridTraverseData.RowCount - 2 Then
                Dim nextRow As DataGridViewRow = gridTraverseData.Rows(rind + 1)
                Dim currentRow As DataGridViewRow = gridTraverseData.CurrentRow
                currentRow.Selected = False
                For i As Integer = 0 To currentRow.Cells.Count - 1
                    Dim nextValue = nextRow.Cells(i).Value
                    Dim currentValue = currentRow.Cells(i).Value
                    nextRow.Cells(i).Value = currentValue
                    currentRow.Cells(i).Value = nextValue
                Next
                nextRow.Selected = True
                gridTraverseData.CurrentCell = nextRow.Cells(1)
                g_Traverse.UpdateLeg(gridTraverseData.Rows(nextRow.Index))
                g_Traverse.UpdateLeg(gridTraverseData.Rows(currentRow.Index))
                UpdateFullTraverse(True)
                UpdateCellColor()
            End If
        Catch
            PrintError("error grid down")
        End Try
    End Sub
#End Region

#Region "Grid Reverse Button"
    ''' <summary>
    ''' Reverses column 1 of every selected row, or of the current row if no rows are selected, then
    ''' refreshes the traverse once. g_bSuspendUpdate stays True while the cells are rewritten and
    ''' is cleared both before the refresh and in the Catch, so an error does not leave it set.
    ''' </summary>
    Private Sub GridReverseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridReverseButton.Click
        Try
            g_bSuspendUpdate = True
            If gridTraverseData.SelectedRows.Count > 0 Then
                For Each dgr As DataGridViewRow In gridTraverseData.SelectedRows
                    Dim rind As Integer = dgr.Index
                    ReverseCell(rind)
                Next
            Else
                ReverseCell(gridTraverseData.CurrentRow.Index)
            End If
            g_bSuspendUpdate = False
            UpdateFullTraverse(True)
        Catch ex As System.Exception
            g_bSuspendUpdate = False
            PrintError("grid reverse button" + vbCrLf + ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the direction text in column 1 around. A numeric value is negated. Otherwise a leading
    ''' N/S and a trailing E/W are swapped, a leading quadrant "1.."–"4.." is replaced by its
    ''' opposite, and a leading R/L is swapped. Each letter test also checks its
    ''' sLN/sLS/sLE/sLW/sLR/sLL alternative. Example: "N45.3000E" becomes "S45.3000W".
    ''' </summary>
    Private Sub ReverseCell(ByVal irow As Integer)
        Dim sValue As String
        Dim sOriginalValue As String
        Try
            PrintError("ReverseCell ")
            ' The text is upper-cased, so the letter tests ignore case and the cell is written
            ' back in upper case.
            sOriginalValue = UCase(gridTraverseData(1, irow).Value.ToString)
            sValue = sOriginalValue
            If IsNumeric(sValue) Then
                ' The string is converted to a number for the multiplication, and the result is
                ' converted back to String, so "12" becomes "-12".
                sValue = -1 * sValue
            Else
                ' Replace changes every occurrence of the letter, not only the leading one.
                If sValue Like "N*" Then
                    sValue = sValue.Replace("N", "S")
                ElseIf sValue Like sLN & "*" Then
                    sValue = sValue.Replace(sLN, sLS)
                ElseIf sValue Like "S*" Then
                    sValue = sValue.Replace("S", "N")
                ElseIf sValue Like sLS & "*" Then
                    sValue = sValue.Replace(sLS, sLN)
                End If
                If sValue Like "*E" Then
                    sValue = sValue.Replace("E", "W")
                ElseIf sValue Like "*" & sLE Then
                    sValue = sValue.Replace(sLE, sLW)
                ElseIf sValue Like "*W" Then
                    sValue = sValue.Replace("W", "E")
                ElseIf sValue Like "*" & sLW Then
                    sValue = sValue.Replace(sLW, sLE)
                End If
                ' These tests are independent of the letter swaps above, so "1..45" becomes
                ' "3..45".
                If sValue Like "1..*" Then
                    sValue = sValue.Replace("1..", "3..")
                ElseIf sValue Like "2..*" Then
                    sValue = sValue.Replace("2..", "4..")
                ElseIf sValue Like "3..*" Then
                    sValue = sValue.Replace("3..", "1..")
                ElseIf sValue Like "4..*" Then
                    sValue = sValue.Replace("4..", "2..")
                End If
                If sValue Like "R*" Then
                    sValue = sValue.Replace("R", "L")
                ElseIf sValue Like sLR & "*" Then
                    sValue = sValue.Replace(sLR, sLL)
                ElseIf sValue Like "L*" Then
                    sValue = sValue.Replace("L", "R")
                ElseIf sValue Like sLL & "*" Then
                    sValue = sValue.Replace(sLL, sLR)
                End If
            End If
            ' Used when none of the rules changed the text: the leading minus is added or removed,
            ' so "X" becomes "-X" and "-X" becomes "X".
            If sValue = sOriginalValue Then
                If sValue Like "-*" Then
                    sValue = sValue.Replace("-", "")
                Else
                    sValue = "-" & sValue
                End If
            End If

            gridTraverseData(1, irow).Value = sValue
        Catch
            PrintError("error reverse")
        End Try

    End Sub
#End Region

#Region "Grid Curve Calculator Button"
    ''' <summary>
    ''' Opens CurveCalculator pre-filled from the current row and writes its results back according
    ''' to the curve type in column 0. Column 3 (radius) is used first, with column 4 imported as a
    ''' delta only when column 3 is empty.
    ''' </summary>
    Private Sub GridCalculatorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridCalculatorButton.Click
        Try
            Dim dgr As DataGridViewRow = gridTraverseData.CurrentRow
            If dgr Is Nothing Then Exit Sub
            Dim bChordIsMarker As Boolean
            Dim myCurve As New CurveCalculator()
            'we're selecting by radius
            If dgr.Cells(3).Value IsNot Nothing AndAlso dgr.Cells(3).Value.ToString <> "" Then
                myCurve.ImportData(dgr.Cells(3).Value, False)
                'we're selecting by delta
            ElseIf dgr.Cells(4).Value IsNot Nothing AndAlso dgr.Cells(4).Value.ToString <> "" Then
                myCurve.ImportData(dgr.Cells(4).Value, True)
            End If

            ' A chord in column 2 may end with "M", "m" or "'". Example: "120.5 m" becomes
            ' "120.5m", which is split into ChordText "120.5" and sMarker "m".
            Dim sAll As String = ""
            Dim sNumber As String = ""
            Dim sMarker As String = ""
            If Not dgr.Cells(2).Value Is Nothing Then
                sAll = dgr.Cells(2).Value.ToString
            End If
            sAll = sAll.Replace(" ", "")
            bChordIsMarker = False
            If sAll <> "" Then
                If IsNumeric(sAll) Then
                    myCurve.ChordText.Text = sAll
                Else
                    ' sAll is not empty at this point, so len is at least 1 and both Substring
                    ' calls stay in range.
                    Dim len As Integer = sAll.Length
                    sMarker = sAll.Substring(len - 1)
                    sNumber = sAll.Substring(0, len - 1)
                    If IsNumeric(sNumber) = True Then
                        If UCase(sMarker) = "M" OrElse sMarker = "'" Then
                            myCurve.ChordText.Text = sNumber
                            bChordIsMarker = True
                        End If
                    End If
                End If
            End If

            ' Results are written only for radial, tangent and chord curves; any other column 0
            ' value leaves the row unchanged.
            If myCurve.ShowDialog(Me) = DialogResult.OK Then
                If dgr.Cells(0).Value.ToString = My.Resources.AECCTRT_STR_RADIAL_CURVE Then
                    dgr.Cells(3).Value = myCurve.RadiusText.Text
                    dgr.Cells(4).Value = myCurve.DeltaText.Text
                ElseIf dgr.Cells(0).Value.ToString = My.Resources.AECCTRT_STR_TANGENT_CURVE Then
                    dgr.Cells(3).Value = myCurve.RadiusText.Text
                    dgr.Cells(4).Value = myCurve.DeltaText.Text
                ElseIf dgr.Cells(0).Value.ToString = My.Resources.AECCTRT_STR_CHORD_CURVE Then
                    If bChordIsMarker = True Then
                        ' The chord is reformatted with g_formatDist and the marker is added back
                        ' with its original case.
                        dgr.Cells(2).Value = Format(CDbl(myCurve.ChordText.Text.ToString), g_formatDist) & sMarker
                    Else
                        dgr.Cells(2).Value = Format(CDbl(myCurve.ChordText.Text.ToString), g_formatDist)
                    End If
                    dgr.Cells(3).Value = myCurve.RadiusText.Text.ToString
                End If
            End If
        Catch
            PrintError("error calc")
        End Try
    End Sub
#End Region

#Region " Zoom Windows "
    ''' <summary>
    ''' Zooms to a box around every leg's start and end points, plus the side-shot end and the
    ''' radial-curve centre where they exist. The drop-down's default item, image and tooltip are
    ''' updated outside the Try.
    ''' </summary>
    Private Sub ZoomExtentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomExtentsToolStripMenuItem.Click
        ZoomDropDownList.DefaultItem = ZoomExtentsToolStripMenuItem
        ZoomDropDownList.Image = ZoomExtentsToolStripMenuItem.Image
        ZoomDropDownList.ToolTipText = ZoomExtentsToolStripMenuItem.ToolTipText
        Try
            If gridTraverseData.RowCount > 0 Then
                Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
                Dim exts As Extents3d = New Extents3d
                For Each storedLeg As TraverseLeg In g_Traverse.cLegs
                    exts.AddPoint(storedLeg.sPt)
                    exts.AddPoint(storedLeg.ePt)
                    If storedLeg.eSideType = SideType.eSideShot Then
                        exts.AddPoint(CType(storedLeg, TraverseLegSideShot).ePtSideShot)
                    End If
                    If storedLeg.eSideType = SideType.eRadialCurve Then
                        exts.AddPoint(CType(storedLeg, TraverseLegCurveRadial).cPt)
                    End If
                Next
                ' Extents3d keeps the running minimum and maximum, so MinPoint and MaxPoint cover
                ' every point added.
                ZoomWin(ed, exts.MinPoint, exts.MaxPoint)
                UpdateFullTraverse(True)
            End If
        Catch
            PrintError("zoom")
        End Try
    End Sub

    ''' <summary>
    ''' Zooms to the legs of the selected cells, or to the current row's leg if no cells are
    ''' selected. Collection.Item with an Integer selects by 1-based position, so grid row r maps to
    ''' the (r+1)th leg in cLegs order.
    ''' </summary>
    Private Sub ZoomRowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomRowToolStripMenuItem.Click
        Try
            ZoomDropDownList.DefaultItem = ZoomRowToolStripMenuItem
            ZoomDropDownList.Image = ZoomRowToolStripMenuItem.Image
            ZoomDropDownList.ToolTipText = ZoomRowToolStripMenuItem.ToolTipText

            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
            Dim exts As Extents3d = New Extents3d
            If gridTraverseData.RowCount > 0 Then
                If gridTraverseData.SelectedCells.Count > 0 Then
                    Dim drg As DataGridViewCell
                    ' Several selected cells in one row add the same points again, which leaves
                    ' the extents unchanged.
                    For Each drg In gridTraverseData.SelectedCells
                        Dim tempLeg As TraverseLeg = CType(g_Traverse.cLegs.Item(drg.RowIndex + 1), TraverseLeg)
                        exts.AddPoint(tempLeg.sPt)
                        exts.AddPoint(tempLeg.ePt)
                        If tempLeg.eSideType = SideType.eSideShot Then
                            exts.AddPoint(CType(tempLeg, TraverseLegSideShot).ePtSideShot)
                        End If
                        If tempLeg.eSideType = SideType.eRadialCurve Then
                            exts.AddPoint(CType(tempLeg, TraverseLegCurveRadial).cPt)
                        End If

                    Next
                Else
                    ' Without a selection, only the start and end points are used, not the
                    ' side-shot end or the curve centre.
                    Dim curLeg As TraverseLeg = CType(g_Traverse.cLegs.Item(gridTraverseData.CurrentRow.Index + 1), TraverseLeg)

                    exts.AddPoint(curLeg.sPt)
                    exts.AddPoint(curLeg.ePt)
                End If
                ZoomWin(ed, exts.MinPoint, exts.MaxPoint)
            End If
        Catch
            PrintError("error: zoom")
        End Try

    End Sub

    Private Sub ZoomInDrawingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomInDrawingToolStripMenuItem.Click
        Try
            ZoomDropDownList.DefaultItem = ZoomInDrawingToolStripMenuItem
            ZoomDropDownList.Image = ZoomInDrawingToolStripMenuItem.Image
            ZoomDropDownList.ToolTipText = ZoomInDrawingToolStripMenuItem.ToolTipText

            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
            Dim exts As Extents3d = New Extents3d
            ' The dialog is hidden so the user can pick in the drawing. It is shown again whether
            ' or not both corners were picked, and zooming runs only when both were.
            Me.Hide()
            Dim p1 As Point3d
            Dim p2 As Point3d
            Dim bPicked As Boolean = False
            Dim pr1 As PromptPointResult = ed.GetPoint(vbLf & My.Resources.AECCTRT_STR_SPECIFY_FIRST_CORNER)
            If pr1.Status = PromptStatus.OK Then
                p1 = pr1.Value
                ' GetCorner prompts for the second point as the opposite corner of a rectangle
                ' from p1.
                Dim pr2 As PromptPointResult = ed.GetCorner(vbLf & My.Resources.AECCTRT_STR_SPECIFY_SECOND_CORNER, p1)
                If pr2.Status = PromptStatus.OK Then
                    p2 = pr2.Value
                    ' Adding both corners to the extents puts them in order. Example: corners
                    ' (10,20) and (5,30) give MinPoint (5,20) and MaxPoint (10,30), whichever
                    ' corner was picked first.
                    exts.AddPoint(p1)
                    exts.AddPoint(p2)
                    bPicked = True
                End If
            End If

            Me.Show()
            If bPicked Then
                ZoomWin(ed, exts.MinPoint, exts.MaxPoint)
            End If
        Catch
            PrintError("error: zoom in drawing")
        End Try

    End Sub
#End Region

#Region "Grid Picks - Click to Pick Locations or Points "
    ''' <summary>
    ''' Fills the current cell from points measured in the drawing: column 1 gets an angle formatted
    ''' with g_formatAnglePrec and column 2 a distance formatted with g_formatDist. Other columns do
    ''' nothing, and an empty result leaves the cell unchanged.
    ''' </summary>
    Private Sub GridPickLocationsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridPickLocationsButton.Click
        Try
            gridTraverseData.EndEdit()
            Dim iColumn As Integer
            Dim iRow As Integer
            Dim bPickedLocation As Boolean
            Dim sLeft As String
            bPickedLocation = False
            iRow = gridTraverseData.CurrentRow.Index
            iColumn = gridTraverseData.CurrentCell.ColumnIndex
            sLeft = ""
            If iColumn = 1 Then
                Me.Hide()
                sLeft = GetAngleFromPoints(g_formatAnglePrec)
                If sLeft <> "" Then
                    gridTraverseData(1, iRow).Value = sLeft
                    ' Marks the current cell dirty so the grid treats the new value as a user
                    ' edit.
                    gridTraverseData.NotifyCurrentCellDirty(True)
                End If
                Me.Show()
            ElseIf iColumn = 2 Then
                Me.Hide()
                sLeft = GetDistanceFromPoints(g_formatDist)
                If sLeft <> "" Then
                    gridTraverseData(2, iRow).Value = sLeft
                    gridTraverseData.NotifyCurrentCellDirty(True)
                End If
                Me.Show()
            End If
        Catch
            PrintError("error GridPickLocationsButton_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Builds "first TO second" text from two snapped points and writes it into the current cell of
    ''' any column except 0. Cancelling the first point exits at once; cancelling the second leaves
    ''' the cell unchanged.
    ''' </summary>
    Private Sub GridPickPointsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridPickPointsButton.Click
        Try
            Dim iColumn, iRow As Integer
            Dim sLeft, sRight As String
            Dim bPickedLocation As Boolean
            sLeft = ""
            sRight = ""

            ' Ends any open edit first so the cell being typed in does not keep its old text over
            ' the picked value.
            gridTraverseData.EndEdit()
            iRow = gridTraverseData.CurrentRow.Index
            iColumn = gridTraverseData.CurrentCell.ColumnIndex
            bPickedLocation = False
            Dim sString As String = ""

            If iColumn = 0 Then
                Exit Sub
            End If

            If PointSnap(vbLf & My.Resources.AECCTRT_STR_SELECT_FIRST_POINT, sLeft) Then
                If PointSnap(vbLf & My.Resources.AECCTRT_STR_SELECT_SECOND_POINT, sRight) Then
                    sString = sLeft & " " & My.Resources.AECCTRT_STR_TO & " " & sRight
                    gridTraverseData(iColumn, iRow).Value = sString
                    gridTraverseData.NotifyCurrentCellDirty(True)
                    bPickedLocation = True
                End If
            Else
                Exit Sub
            End If
        Catch
            PrintError("error GridPickPointsButton_Click")
        End Try
    End Sub

#End Region
#End Region
End Class
