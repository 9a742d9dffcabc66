' Handles events for three grids on the traverse dialog: the two-row control-point grid
' (`dataGridPoints`), the legs grid (`gridTraverseData`) and the one-row scale/rotate grid
' (`ScaleRotateDataGridView`). Typed values and drawing picks go into the shared `g_Traverse`
' object through SetPOB/SetPOC, UpdateLeg/UpdateTraverse and SetScaleRotate/Adjust, and then
' UpdateFullTraverse or fillTraverseList refreshes the dialog. Shared flags set the order of
' events. `g_bDataGridChanged` is set on any value change and gates the point grid's validation.
' `g_bMouseClicked` is set on MouseDown and cleared on MouseClick, so CellEnter can tell a mouse
' entry from keyboard navigation. `g_bSuspendUpdate`, `g_bNewRow` and `g_bClearing` silence
' handlers while values are filled in by code.
Option Strict Off
Option Explicit On
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD
Imports System.Windows.Forms
Imports Autodesk.Civil.DatabaseServices

Partial Public Class DialogBase
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Column 2 is a button that snaps to a named COGO point and column 5 is a button that picks a
    ''' free point in the drawing. Row 0 sets the point through SetPOB and any other row through
    ''' SetPOC. The dialog is hidden during the pick so the drawing editor can take the input, and
    ''' it is shown again afterwards whether or not a point was chosen.
    ''' </summary>
    Private Sub dataGridPoints_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dataGridPoints.CellContentClick
        Dim row As Integer
        Dim col As Integer
        Dim sName As String
        Dim sel As Boolean
        Dim pt As Autodesk.AutoCAD.Geometry.Point3d
        Dim pt2 As Autodesk.AutoCAD.Geometry.Point3d
        Try
            ' Row and column come from the grid's current cell, not from the event arguments.
            row = dataGridPoints.CurrentCell.RowIndex
            col = dataGridPoints.CurrentCell.ColumnIndex
            If col = 2 Then
                sName = ""
                Me.Hide()
                If Utilities.PointSnap(vbLf & My.Resources.AECCTRT_STR_SELECT_COGO_POINT, sName) Then
                    pt = New Point3d
                    ' GetCogoPoint fills pt with the coordinates of the snapped point's name; the
                    ' name and coordinates are then written into the grid.
                    sel = Utilities.GetCogoPoint(sName, pt)
                    If row = 0 Then g_Traverse.SetPOB(pt, sName) Else g_Traverse.SetPOC(pt, sName)

                    dataGridPoints.Item(1, row).Value = sName
                    ' Moves the current cell off the button column to the name column (col - 1 =
                    ' 1) before EndEdit commits the edit.
                    dataGridPoints.CurrentCell = dataGridPoints.Item(col - 1, row)
                    ' Only X and Y are shown, each formatted with g_formatCoordXY; Z is not
                    ' displayed in the grid.
                    dataGridPoints.Item(3, row).Value = pt.X.ToString(g_formatCoordXY)
                    dataGridPoints.Item(4, row).Value = pt.Y.ToString(g_formatCoordXY)
                    dataGridPoints.EndEdit()
                    ' Control points are refreshed before the full traverse is rebuilt, so the
                    ' rebuild uses the new point.
                    g_Traverse.UpdateControlPoints()
                    UpdateFullTraverse(True)
                End If
                Me.Show()
            ElseIf col = 5 Then
                Me.Hide()
                ' A picked point has no COGO name, so an empty name is stored and the name cell is
                ' cleared.
                If Utilities.PickPoint(pt2) Then
                    If e.RowIndex = 0 Then
                        g_Traverse.SetPOB(pt2, "")
                        ' When the row-0 point is picked, the user may reuse it as the row-1
                        ' point, which gives both rows the same coordinates.
                        If MsgBox(My.Resources.AECCTRT_STR_USE_POB_AS_POC & vbCrLf & My.Resources.AECCTRT_STR_CREATE_CLOSED_TRAVERSE, MsgBoxStyle.YesNo, My.Resources.AECCTRT_STR_TRAVERSE_CONTROL) = MsgBoxResult.Yes Then
                            g_Traverse.SetPOC(pt2, "")
                            dataGridPoints.Item(1, 1).Value = ""
                            dataGridPoints.Item(3, 1).Value = pt2.X.ToString(g_formatCoordXY)
                            dataGridPoints.Item(4, 1).Value = pt2.Y.ToString(g_formatCoordXY)
                        End If
                    Else
                        g_Traverse.SetPOC(pt2, "")
                    End If
                    ' These writes go to the current-cell row, while the SetPOB/SetPOC choice
                    ' above uses e.RowIndex.
                    dataGridPoints.Item(1, row).Value = ""
                    dataGridPoints.Item(3, row).Value = pt2.X.ToString(g_formatCoordXY)
                    dataGridPoints.Item(4, row).Value = pt2.Y.ToString(g_formatCoordXY)
                    g_Traverse.UpdateControlPoints()
                    UpdateFullTraverse(True)
                End If
                Me.Show()
            End If
        Catch ex As System.Exception
            ' Any exception is reported by message only and is not rethrown.
            Utilities.PrintError("Error dataGridPoints_CellContentClick")
        End Try
    End Sub

    ''' <summary>
    ''' Columns 2 and 5 are pick buttons. When they are reached from the keyboard (no MouseDown
    ''' since the last MouseClick), a TAB moves past them. A mouse click keeps focus on the button
    ''' so CellContentClick can run.
    ''' </summary>
    Private Sub dataGridPoints_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dataGridPoints.CellEnter
        If e.ColumnIndex = 2 OrElse e.ColumnIndex = 5 Then
            If Not g_bMouseClicked Then
                SendKeys.Send("{TAB}")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only after CellValueChanged has set g_bDataGridChanged, so leaving a cell that was not
    ''' edited does nothing. Column 1 holds a COGO point name; columns 3 and 4 hold X and Y. The
    ''' flag is cleared at the end, except on the early Exit Sub paths, which leave it set.
    ''' </summary>
    Private Sub dataGridPoints_CellValidated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dataGridPoints.CellValidated
        Dim bResult As Boolean
        Dim pt As Autodesk.AutoCAD.Geometry.Point3d
        Try
            If g_bDataGridChanged Then ' Avoid validating when the program makes changes
                Dim ptNull As Point3d
                ' This Static value keeps its state across calls. It is True only while the name
                ' branch runs, so a validation that re-enters during that branch (for example
                ' while the message box is open) can reach the coordinate branch only for columns
                ' 3 and 4.
                Static bUpdating As Boolean = False
                bResult = False
                Try
                    pt = New Point3d
                    Dim sName As String
                    If e.ColumnIndex = 1 Then

                        ' data change in the names column
                        bUpdating = True
                        ' A non-empty name is looked up as a COGO point. An empty name clears the
                        ' row's point: an unset Point3d and an empty name go to SetPOB/SetPOC, and
                        ' the coordinate cells are blanked.
                        If dataGridPoints.Item(1, e.RowIndex).Value IsNot Nothing AndAlso dataGridPoints.Item(1, e.RowIndex).Value.ToString() <> "" Then
                            sName = dataGridPoints.Item(1, e.RowIndex).Value.ToString()
                            If sName = "" Then
                                Exit Sub
                            End If

                            ' A name that resolves writes its coordinates to the row. When row 0
                            ' is set and row 1 has no name yet, the user is offered the same point
                            ' as the closing one.
                            If Utilities.GetCogoPoint(sName, pt) Then
                                ' check if it is the first row (row 1)
                                If e.RowIndex = 0 Then
                                    bResult = g_Traverse.SetPOB(pt, sName)
                                    dataGridPoints.Item(3, 0).Value = pt.X.ToString(g_formatCoordXY)
                                    dataGridPoints.Item(4, 0).Value = pt.Y.ToString(g_formatCoordXY)
                                    If dataGridPoints.Item(1, 1).Value.ToString = "" Then
                                        If MsgBox(My.Resources.AECCTRT_STR_USE_POB_AS_POC & vbCrLf & My.Resources.AECCTRT_STR_CREATE_CLOSED_TRAVERSE, MsgBoxStyle.YesNo, My.Resources.AECCTRT_STR_TRAVERSE_CONTROL) = MsgBoxResult.Yes Then
                                            bResult = g_Traverse.SetPOC(pt, sName)
                                            dataGridPoints.Item(1, 1).Value = sName
                                            dataGridPoints.Item(3, 1).Value = pt.X.ToString(g_formatCoordXY)
                                            dataGridPoints.Item(4, 1).Value = pt.Y.ToString(g_formatCoordXY)
                                        End If
                                    End If
                                Else ' set the values for row number 2
                                    ' Any row other than 0 is treated as row 1; the grid holds
                                    ' only the two control points.
                                    bResult = g_Traverse.SetPOC(pt, sName)
                                    dataGridPoints.Item(3, 1).Value = pt.X.ToString(g_formatCoordXY)
                                    dataGridPoints.Item(4, 1).Value = pt.Y.ToString(g_formatCoordXY)
                                End If
                            Else
                                ' A name that does not resolve puts back the name stored on
                                ' pPOB/pPOC if that point is valid, else blanks it. bResult stays
                                ' False, so nothing is redrawn.
                                If e.RowIndex = 0 Then
                                    If g_Traverse.pPOB.bValid Then dataGridPoints.Item(1, 0).Value = g_Traverse.pPOB.sName _
                                     Else dataGridPoints.Item(1, 0).Value = ""
                                ElseIf g_Traverse.pPOC.bValid Then
                                    dataGridPoints.Item(1, 1).Value = g_Traverse.pPOC.sName
                                Else : dataGridPoints.Item(1, 1).Value = ""
                                End If
                            End If
                        Else
                            ' ptNull is never assigned, so it keeps Point3d's default (0,0,0) and
                            ' the point is stored with an empty name.
                            If e.RowIndex = 0 Then
                                bResult = g_Traverse.SetPOB(ptNull, "")
                            Else
                                bResult = g_Traverse.SetPOC(ptNull, "")
                            End If
                            dataGridPoints.Item(3, e.RowIndex).Value = ""
                            dataGridPoints.Item(4, e.RowIndex).Value = ""
                        End If
                        bUpdating = False
                    ElseIf Not bUpdating OrElse (e.ColumnIndex = 3 OrElse e.ColumnIndex = 4) Then
                        ' Both coordinates are read even when only one was edited, because a point
                        ' needs X and Y together.
                        Dim sx As String = dataGridPoints.Item(3, e.RowIndex).Value.ToString
                        Dim sy As String = dataGridPoints.Item(4, e.RowIndex).Value.ToString

                        ' Non-numeric X text reverts to the stored X, or blank if no point is
                        ' valid. sx still holds the bad text, so the check below fails and the
                        ' handler exits.
                        If Not IsNumeric(sx) Then
                            If e.RowIndex = 0 Then
                                If g_Traverse.pPOB.bValid Then dataGridPoints.Item(3, 0).Value = g_Traverse.pPOB.pt.X.ToString(g_formatCoordXY) Else dataGridPoints.Item(3, 0).Value = ""
                            Else
                                If g_Traverse.pPOC.bValid Then dataGridPoints.Item(3, 1).Value = g_Traverse.pPOC.pt.X.ToString(g_formatCoordXY) Else dataGridPoints.Item(3, 1).Value = ""
                            End If
                        End If
                        If Not IsNumeric(sy) Then
                            If e.RowIndex = 0 Then
                                If g_Traverse.pPOB.bValid Then dataGridPoints.Item(4, 0).Value = g_Traverse.pPOB.pt.Y.ToString(g_formatCoordXY) Else dataGridPoints.Item(4, 0).Value = ""
                            Else
                                If g_Traverse.pPOC.bValid Then dataGridPoints.Item(4, 1).Value = g_Traverse.pPOC.pt.Y.ToString(g_formatCoordXY) Else dataGridPoints.Item(4, 1).Value = ""
                            End If
                        End If

                        ' A point is built only when both texts are numeric, with Z set to 0. For
                        ' example, stored (100,200) with X edited to 150 gives (150,200,0). That
                        ' differs from the stored point, so the name is cleared and the point is
                        ' stored unnamed because it no longer matches a COGO point.
                        If sx <> "" AndAlso IsNumeric(sx) AndAlso sy <> "" AndAlso IsNumeric(sy) Then
                            pt = New Point3d(CDbl(dataGridPoints.Item(3, e.RowIndex).Value), CDbl(dataGridPoints.Item(4, e.RowIndex).Value), 0)
                            If e.RowIndex = 0 Then
                                If pt <> g_Traverse.pPOB.pt Then
                                    dataGridPoints.Item(1, 0).Value = ""
                                    bResult = g_Traverse.SetPOB(pt, "")
                                End If
                            Else
                                If pt <> g_Traverse.pPOC.pt Then
                                    dataGridPoints.Item(1, 1).Value = ""
                                    bResult = g_Traverse.SetPOC(pt, "")
                                End If
                            End If
                        Else
                            Exit Sub
                        End If
                    End If
                    ' If the two control points are equal, which is how the closed-traverse prompt
                    ' sets them, the list header uses mode 2; otherwise mode 0.
                    If g_Traverse.pPOB.pt <> g_Traverse.pPOC.pt Then
                        fillTraverseList(0)
                    Else
                        fillTraverseList(2)
                    End If
                    ' The leg list is rebuilt only when SetPOB/SetPOC reported success.
                    If bResult = True Then
                        g_Traverse.UpdateControlPoints()
                        UpdateFullTraverse(True)
                    End If
                Catch ex As System.Exception
                    Utilities.PrintError("dataGridPoints_CellValidated")
                End Try
                g_bDataGridChanged = False
            End If
        Catch ex As System.Exception
            Utilities.PrintError("dataGridPoints_CellValidated 2")
        End Try
    End Sub

    ''' <summary>
    ''' Fires for edits made by code as well as by the user, so writes inside the handlers also set
    ''' the flag.
    ''' </summary>
    Private Sub dataGridPoints_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dataGridPoints.CellValueChanged
        g_bDataGridChanged = True
    End Sub

    ''' <summary>
    ''' Clearing the flag here after the click, paired with MouseDown below, marks later cell
    ''' entries as keyboard-driven unless a new MouseDown happens.
    ''' </summary>
    Private Sub dataGridPoints_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dataGridPoints.MouseClick
        g_bMouseClicked = False
    End Sub

    Private Sub dataGridPoints_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dataGridPoints.MouseDown
        g_bMouseClicked = True
    End Sub

    ''' <summary>
    ''' Cells shaded with ARGB (255,240,240,240) are fields that the row's leg type does not use,
    ''' and they are skipped. If the last cell was in the same row and to the right, the user is
    ''' moving left, so Shift+TAB keeps going left; otherwise TAB moves forward. For example, moving
    ''' left from column 5 into a shaded column 4 sends Shift+TAB and lands on column 3. The last
    ''' position comes from CellLeave.
    ''' </summary>
    Private Sub gridTraverseData_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gridTraverseData.CellEnter
        Try
            If Not g_bSuspendUpdate Then
                Dim cell As DataGridViewCell = gridTraverseData.CurrentCell
                If cell.Style.BackColor = System.Drawing.Color.FromArgb(255, 240, 240, 240) Then
                    If g_iLastRow = e.RowIndex AndAlso g_iLastColumn > e.ColumnIndex Then
                        SendKeys.Send("+{TAB}")
                    Else
                        SendKeys.Send("{TAB}")
                    End If
                End If
            End If
        Catch ex As System.Exception
            Utilities.PrintError("gridTraverseData_CellEnter")
        End Try
    End Sub

    ''' <summary>
    ''' Records the cell being left so CellEnter can tell the direction of travel.
    ''' </summary>
    Private Sub gridTraverseData_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gridTraverseData.CellLeave
        g_iLastColumn = e.ColumnIndex
        g_iLastRow = e.RowIndex
    End Sub

    ''' <summary>
    ''' Leg numbers are 1-based, so row index 0 is side 1. The empty new-row placeholder is ignored.
    ''' </summary>
    Private Sub gridTraverseData_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gridTraverseData.RowEnter
        If Not g_bSuspendUpdate Then
            Try
                If gridTraverseData.NewRowIndex <> e.RowIndex Then
                    g_Traverse.iCurrentSide = e.RowIndex + 1
                    g_Traverse.DrawLeg(e.RowIndex + 1)
                End If
            Catch ex As System.Exception
                Utilities.PrintError("gridTraverseData_RowEnter")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sets no current side and redraws the leg being left.
    ''' </summary>
    Private Sub gridTraverseData_RowLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gridTraverseData.RowLeave
        If Not g_bSuspendUpdate Then
            Try
                If gridTraverseData.NewRowIndex <> e.RowIndex Then
                    g_Traverse.iCurrentSide = 0
                    g_Traverse.DrawLeg(e.RowIndex + 1)
                End If
            Catch ex As System.Exception
                Utilities.PrintError("gridTraverseData_RowLeave")
            End Try
        End If
        
    End Sub

    ''' <summary>
    ''' Sets the first added row to a line leg with blank fields and shades columns 3 and 4, the
    ''' same shading CellValueChanged gives a line type. g_bNewRow is held True during these writes,
    ''' so the CellValueChanged calls they raise skip leg updates.
    ''' </summary>
    Private Sub gridTraverseData_RowsAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles gridTraverseData.RowsAdded
        Try
            Dim row As DataGridViewRow = gridTraverseData.Rows(e.RowIndex)
            g_bNewRow = True

            row.Cells(0).Value = My.Resources.AECCTRT_STR_LINE
            row.Cells(1).Value = ""
            row.Cells(2).Value = ""
            row.Cells(3).Value = ""
            row.Cells(4).Value = ""
            row.Cells(5).Value = ""

            row.Cells(3).Style.BackColor = System.Drawing.Color.FromArgb(255, 240, 240, 240)
            row.Cells(4).Style.BackColor = System.Drawing.Color.FromArgb(255, 240, 240, 240)
            g_bNewRow = False
        Catch ex As System.Exception
            Utilities.PrintError("error gridTraverseData_RowsAdded")
        End Try

    End Sub

    ''' <summary>
    ''' Changing column 0 (the leg type) resets columns 1–4 to column 0's colour and then shades the
    ''' unused fields: tangent curve shades 1 and 2, chord curve shades 4, radial curve shades 2,
    ''' and any other type shades 3 and 4. The row is acted on through CurrentRow, not e.RowIndex.
    ''' </summary>
    Private Sub gridTraverseData_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gridTraverseData.CellValueChanged
        If Not g_bSuspendUpdate Then
            Try
                If e.RowIndex >= 0 Then
                    If e.RowIndex <> gridTraverseData.NewRowIndex Then
                        Dim currentRow As DataGridViewRow = gridTraverseData.CurrentRow
                        If e.ColumnIndex = 0 Then
                            Dim s As String = currentRow.Cells(0).Value.ToString
                            currentRow.Cells(1).Style.BackColor = currentRow.Cells(0).Style.BackColor
                            currentRow.Cells(2).Style.BackColor = currentRow.Cells(0).Style.BackColor
                            currentRow.Cells(3).Style.BackColor = currentRow.Cells(0).Style.BackColor
                            currentRow.Cells(4).Style.BackColor = currentRow.Cells(0).Style.BackColor

                            Select Case s
                                Case My.Resources.AECCTRT_STR_TANGENT_CURVE
                                    currentRow.Cells(1).Style.BackColor = Color.FromArgb(255, 240, 240, 240)
                                    currentRow.Cells(2).Style.BackColor = Color.FromArgb(255, 240, 240, 240)
                                Case My.Resources.AECCTRT_STR_CHORD_CURVE
                                    currentRow.Cells(4).Style.BackColor = Color.FromArgb(255, 240, 240, 240)
                                Case My.Resources.AECCTRT_STR_RADIAL_CURVE
                                    currentRow.Cells(2).Style.BackColor = Color.FromArgb(255, 240, 240, 240)
                                Case Else
                                    currentRow.Cells(3).Style.BackColor = Color.FromArgb(255, 240, 240, 240)
                                    currentRow.Cells(4).Style.BackColor = Color.FromArgb(255, 240, 240, 240)
                            End Select
                        End If

                        ' A leg is recomputed once all fields required by its type are filled:
                        ' line or side shot needs 1 and 2, tangent needs 3 and 4, chord needs 1, 2
                        ' and 3, radial needs 1, 3 and 4. UpdateTraverse, given the 1-based leg
                        ' number, runs only when the edited column is one of those required
                        ' fields; editing other columns updates just the leg.
                        If Not g_bNewRow AndAlso gridTraverseData.RowCount > 1 Then

                            '******* changes to the CELL *******
                            '*******  update the leg and COGO points *******

                            If currentRow.Cells(0).Value.ToString = My.Resources.AECCTRT_STR_LINE OrElse currentRow.Cells(0).Value.ToString = My.Resources.AECCTRT_STR_SIDE_SHOT Then
                                If currentRow.Cells(1).Value.ToString <> "" AndAlso currentRow.Cells(2).Value.ToString <> "" Then
                                    g_Traverse.UpdateLeg(currentRow)
                                    If e.ColumnIndex = 1 Or e.ColumnIndex = 2 Then
                                        g_Traverse.UpdateTraverse(currentRow.Index + 1)
                                    End If
                                End If
                            ElseIf currentRow.Cells(0).Value.ToString = My.Resources.AECCTRT_STR_TANGENT_CURVE Then
                                If currentRow.Cells(3).Value.ToString <> "" AndAlso currentRow.Cells(4).Value.ToString <> "" Then
                                    g_Traverse.UpdateLeg(currentRow)
                                    If e.ColumnIndex = 3 Or e.ColumnIndex = 4 Then
                                        g_Traverse.UpdateTraverse(currentRow.Index + 1)
                                    End If
                                End If
                            ElseIf currentRow.Cells(0).Value.ToString = My.Resources.AECCTRT_STR_CHORD_CURVE Then
                                If currentRow.Cells(1).Value.ToString <> "" AndAlso currentRow.Cells(2).Value.ToString <> "" AndAlso currentRow.Cells(3).Value.ToString <> "" Then
                                    g_Traverse.UpdateLeg(currentRow)
                                    If e.ColumnIndex = 1 Or e.ColumnIndex = 2 Or e.ColumnIndex = 3 Then
                                        g_Traverse.UpdateTraverse(currentRow.Index + 1)
                                    End If
                                End If
                            ElseIf currentRow.Cells(0).Value.ToString = My.Resources.AECCTRT_STR_RADIAL_CURVE Then
                                If currentRow.Cells(1).Value.ToString <> "" AndAlso currentRow.Cells(3).Value.ToString <> "" AndAlso currentRow.Cells(4).Value.ToString <> "" Then
                                    g_Traverse.UpdateLeg(currentRow)
                                    If e.ColumnIndex = 1 Or e.ColumnIndex = 3 Or e.ColumnIndex = 4 Then
                                        g_Traverse.UpdateTraverse(currentRow.Index + 1)
                                    End If
                                End If
                            End If

                            ' Runs after every leg recompute so the list header follows whether
                            ' any unknowns remain.
                            checkForUnknowns()

                        End If
                    End If

                End If
            Catch ex As System.Exception
                Utilities.PrintError("gridTraverseData_CellValueChanged")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Recomputes bHasUnknowns as true when any leg has bUnknownA or bUnknownD set. The header is
    ''' refilled only when the state changes: false to true uses mode 1 and stops at the first
    ''' unknown leg; true to false uses mode 0.
    ''' </summary>
    Private Sub checkForUnknowns()
        Dim bOld As Boolean = g_Traverse.bHasUnknowns
        Dim pLeg As TraverseLeg
        g_Traverse.bHasUnknowns = False

        For Each pLeg In g_Traverse.cLegs
            If pLeg.bUnknownA Or pLeg.bUnknownD Then
                ' Update the header when an unknown is detected
                g_Traverse.bHasUnknowns = True
                If Not bOld Then fillTraverseList(1) ' open with unknowns
                Exit Sub
            End If
        Next

        g_Traverse.bHasUnknowns = False
        ' Update the header when an unknown is removed
        If bOld Then fillTraverseList(0)

    End Sub

    ''' <summary>
    ''' Columns 3 and 5 are pick buttons for the directions in columns 2 and 4 (col - 1). After a
    ''' pick, if both directions parse, the rotation is ang2 - ang1 in radians and is shown in
    ''' column 6 in degrees. For example, 0.2 and 0.5 rad give 0.3 rad, about 17.19°.
    ''' </summary>
    Private Sub ScaleRotateDataGridView_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ScaleRotateDataGridView.CellContentClick
        If e.ColumnIndex = 3 Or e.ColumnIndex = 5 Then
            Me.Hide()
            Dim s As String = Utilities.GetAngleFromPoints(g_formatAnglePrec)
            If s <> "" Then ScaleRotateDataGridView.Item(e.ColumnIndex - 1, e.RowIndex).Value = s

            Dim ang1 As Double = 0.0
            Dim ang2 As Double = 0.0
            Dim s1 As String = ScaleRotateDataGridView.Item(2, e.RowIndex).Value.ToString
            Dim s2 As String = ScaleRotateDataGridView.Item(4, e.RowIndex).Value.ToString
            If Utilities.GetAngleFromString(s1, ang1) Then
                g_sDirection1 = s1
                If Utilities.GetAngleFromString(s2, ang2) Then
                    g_sDirection2 = s2
                    ' The difference is stored in g_dblRotationAngle, which CellValidated uses to
                    ' restore column 6 when its text does not parse.
                    g_dblRotationAngle = ang2 - ang1
                    ScaleRotateDataGridView.Item(6, e.RowIndex).Value = Utilities.RadianAngleToDegreeString(g_dblRotationAngle, g_formatAnglePrec)
                End If
            End If
            Me.Show()

        End If
    End Sub
    ''' <summary>
    ''' g_bClearing turns this handler off while the grid is cleared. The row-0 checkbox in column 0
    ''' switches scale/rotate on or off: off greys the row and sends empty values, on whitens it and
    ''' sends the scale (column 1) and rotation (column 6) text. Edits to other cells are passed on
    ''' only while the box is checked.
    ''' </summary>
    Private Sub ScaleRotateDataGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ScaleRotateDataGridView.CellValueChanged

        Try
            If e.RowIndex >= 0 AndAlso Not g_bClearing Then
                If e.ColumnIndex = 0 And e.RowIndex = 0 Then
                    Dim col As Color = Nothing
                    If CBool(ScaleRotateDataGridView(0, 0).Value) = False Then
                        col = Color.LightGray
                        g_Traverse.SetScaleRotate("", "", False)
                    Else
                        col = Color.White
                        g_Traverse.SetScaleRotate(ScaleRotateDataGridView(1, 0).Value.ToString, ScaleRotateDataGridView(6, 0).Value.ToString, True)
                    End If
                    ScaleRotateDataGridView_SetRowColor(col)
                Else
                    If CBool(ScaleRotateDataGridView(0, 0).Value) = True Then
                        g_Traverse.SetScaleRotate(ScaleRotateDataGridView(1, 0).Value.ToString, ScaleRotateDataGridView(6, 0).Value.ToString, True)
                    End If
                End If
                ' Each accepted change reruns the adjustment selected in the drop-down list and
                ' rebuilds the traverse, including changes written by the other handlers.
                g_Traverse.Adjust(CStr(AdjustementDropDownList.SelectedItem))
                UpdateFullTraverse(True)
            End If
        Catch ex As System.Exception
            Utilities.PrintError("ScaleRotateDataGridView_CellValueChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Normalises the direction text in columns 2 and 4. Text is first checked with
    ''' ProcessAnglePrecision. A decimal-degree value at the set precision is written back as is.
    ''' Other text is parsed as an angle and rewritten as a bearing by AutoCAD's
    ''' Converter.AngleToString, cleaned by ClearBearingFormat and remembered in g_sDirection1/2.
    ''' Text that does not parse reverts to the last remembered direction.
    ''' </summary>
    Private Sub ScaleRotateDataGridView_CellValidated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ScaleRotateDataGridView.CellValidated
        Try
            If e.ColumnIndex = 2 Then
                Dim s1 As String = CStr(ScaleRotateDataGridView.Item(2, 0).Value)
                If Not Utilities.ProcessAnglePrecision(s1) Then Exit Sub
                Dim ss As String = s1
                If Utilities.GetDecimalDegreeAngleByPrecision(ss, g_formatAnglePrec) Then
                    ScaleRotateDataGridView.Item(2, 0).Value = ss
                Else
                    Dim ang1 As Double = 0.0
                    If Utilities.GetAngleFromString(s1, ang1) Then
                        s1 = Autodesk.AutoCAD.Runtime.Converter.AngleToString(ang1, Autodesk.AutoCAD.Runtime.AngularUnitFormat.Bearing, g_formatAnglePrec)
                        ScaleRotateDataGridView.Item(2, 0).Value = Utilities.ClearBearingFormat(s1)
                        g_sDirection1 = CStr(ScaleRotateDataGridView.Item(2, 0).Value)
                    Else : ScaleRotateDataGridView.Item(2, 0).Value = g_sDirection1
                    End If
                End If
            End If
            If e.ColumnIndex = 4 Then
                Dim s2 As String = CStr(ScaleRotateDataGridView.Item(4, 0).Value)
                If Not Utilities.ProcessAnglePrecision(s2) Then Exit Sub
                Dim ss As String = s2
                If Utilities.GetDecimalDegreeAngleByPrecision(ss, g_formatAnglePrec) Then
                    ScaleRotateDataGridView.Item(4, 0).Value = ss
                Else
                    Dim ang2 As Double = 0.0
                    If Utilities.GetAngleFromString(s2, ang2) Then
                        s2 = Autodesk.AutoCAD.Runtime.Converter.AngleToString(ang2, Autodesk.AutoCAD.Runtime.AngularUnitFormat.Bearing, g_formatAnglePrec)
                        ScaleRotateDataGridView.Item(4, 0).Value = Utilities.ClearBearingFormat(s2)
                        g_sDirection2 = CStr(ScaleRotateDataGridView.Item(4, 0).Value)
                    Else : ScaleRotateDataGridView.Item(4, 0).Value = g_sDirection2
                    End If
                End If
            End If
            ' A numeric scale is stored in g_dblScaleFactor; anything else puts back the last
            ' stored factor.
            If e.ColumnIndex = 1 Then
                Dim s3 As String = CStr(ScaleRotateDataGridView.Item(e.ColumnIndex, 0).Value)
                If IsNumeric(s3) Then
                    g_dblScaleFactor = CDbl(ScaleRotateDataGridView.Item(e.ColumnIndex, 0).Value)
                Else
                    ScaleRotateDataGridView.Item(e.ColumnIndex, 0).Value = g_dblScaleFactor
                End If
            End If
            ' Rotation text that does not parse is replaced by g_dblRotationAngle, formatted in
            ' degrees.
            If e.ColumnIndex = 6 Then
                Dim s6 As String = CStr(ScaleRotateDataGridView.Item(e.ColumnIndex, 0).Value)
                Dim ang6 As Double = 0.0
                If Not Utilities.GetAngleFromString(s6, ang6) Then ScaleRotateDataGridView.Item(e.ColumnIndex, 0).Value = Utilities.RadianAngleToDegreeString(g_dblRotationAngle, g_formatAnglePrec)
            End If
        Catch ex As System.Exception
            ' On any error, a direction cell being validated is reset to its last remembered
            ' value.
            Utilities.PrintError("ScaleRotateDataGridView_CellValidated")
            If e.ColumnIndex = 2 Then ScaleRotateDataGridView.Item(2, 0).Value = g_sDirection1
            If e.ColumnIndex = 4 Then ScaleRotateDataGridView.Item(4, 0).Value = g_sDirection2
        End Try
    End Sub

    ''' <summary>
    ''' Colours all seven cells (columns 0–6) of row 0, the grid's only data row.
    ''' </summary>
    Private Sub ScaleRotateDataGridView_SetRowColor(ByVal color As System.Drawing.Color)

        Dim i As Integer = 1
        For i = 0 To 6
            ScaleRotateDataGridView(i, 0).Style.BackColor = color
        Next
    End Sub

    ''' <summary>
    ''' Paired with MouseDown, as in the point grid, so CellEnter can tell a mouse entry from a
    ''' keyboard entry.
    ''' </summary>
    Private Sub ScaleRotateDataGridView_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ScaleRotateDataGridView.MouseClick
        g_bMouseClicked = False
    End Sub

    Private Sub ScaleRotateDataGridView_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ScaleRotateDataGridView.MouseDown
        g_bMouseClicked = True

    End Sub

    ''' <summary>
    ''' Columns 3 and 5 are pick buttons and are tabbed past when reached from the keyboard, as in
    ''' the point grid.
    ''' </summary>
    Private Sub ScaleRotateDataGridView_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ScaleRotateDataGridView.CellEnter
        If e.ColumnIndex = 3 OrElse e.ColumnIndex = 5 Then
            If Not g_bMouseClicked Then
                SendKeys.Send("{TAB}")
            End If
        End If
    End Sub


End Class
