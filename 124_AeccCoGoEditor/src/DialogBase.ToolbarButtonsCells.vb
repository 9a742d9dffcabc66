' Event handlers for a traverse-editing dialog that connect an AutoCAD drawing, a leg grid
' (gridTraverseData), a points grid (dataGridPoints) and the shared g_Traverse object. Loading
' from a polyline fills one grid row per segment with a bearing, a distance and, for arcs, a
' radius. It records the start and end points, then calls UpdateFullTraverse to rebuild every leg
' and UpdateCellColor to shade the cells. Edits in the grid go through CellValidated, which
' normalizes the text, and through the combo handler, which reshades the row. The toolbar buttons
' adjust the traverse with the chosen method and then draw or export it.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Public Class DialogBase
    Inherits System.Windows.Forms.Form

    Private Sub CreateFromPolyline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateFromPolyline.Click

        ' Any row beyond the first counts as existing data, so the user must confirm before
        ' ClearGrid wipes it; answering No leaves the grid untouched.
        If gridTraverseData.RowCount > 1 Then
            Dim MyReturnValue As Global.Microsoft.VisualBasic.MsgBoxResult = MsgBox(My.Resources.AECCTRT_STR_EXISTING_DATA_LOST & vbCrLf & _
                                                                                        My.Resources.AECCTRT_STR_DO_YOU_CONTINUE, _
                                                                                         MsgBoxStyle.YesNo, _
                                                                                         My.Resources.AECCTRT_STR_LOAD_TRAVERSE_FROM_POLYLINE)
            If MyReturnValue = Global.Microsoft.VisualBasic.MsgBoxResult.Yes Then
                ClearGrid()
            Else
                Return
            End If
        End If

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim quadatorEd As Editor = acDoc.Editor

        Dim selOpt As New PromptEntityOptions(vbLf & My.Resources.AECCTRT_STR_SELECT_A_POLYLINE)
        selOpt.SetRejectMessage(vbCrLf & My.Resources.AECCTRT_STR_PLEASE_SELECT_A_POLYLINE)
        ' Lightweight, 2D and 3D polylines are accepted; the False argument admits only these
        ' exact classes and not types derived from them.
        selOpt.AddAllowedClass(GetType(Polyline), False)
        selOpt.AddAllowedClass(GetType(Polyline2d), False)
        selOpt.AddAllowedClass(GetType(Polyline3d), False)

        Dim selRes As PromptEntityResult = _
          Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(selOpt)

        ' Cancel, Escape or a failed pick ends the handler before any transaction is opened.
        If selRes.Status <> PromptStatus.OK Then
            Return
        End If

        Dim oPolyline As Polyline = Nothing
        Dim oEntity As Entity = Nothing


        Dim acCurDb As Database
        acCurDb = Application.DocumentManager.MdiActiveDocument.Database


        Dim acTransMgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acCurDb.TransactionManager

        ' Start a transaction
        '
        Using acTrans As Transaction = acTransMgr.StartTransaction()

            Try
                oEntity = DirectCast(acTrans.GetObject(selRes.ObjectId, OpenMode.ForRead), Entity)

                ' The picked entity's id is kept in the shared global so that later code can refer
                ' to the source polyline.
                g_oidPolyline = selRes.ObjectId

                ' Every branch ends with a lightweight Polyline so that the loop below can use one
                ' API. A 2D polyline is converted into a new, unsaved Polyline.
                If TypeOf oEntity Is Polyline2d Then
                    oPolyline = New Polyline()
                    oPolyline.ConvertFrom(oEntity, False)
                ElseIf TypeOf oEntity Is Polyline3d Then
                    ' A 3D polyline is flattened by copying each vertex's X and Y with a bulge of
                    ' zero, so every segment becomes a straight line and Z is dropped.
                    oPolyline = New Polyline()
                    Dim iVert3d As Integer = 0
                    For Each vId As ObjectId In DirectCast(oEntity, Polyline3d)
                        Dim v3d As PolylineVertex3d = DirectCast(acTrans.GetObject(vId, OpenMode.ForRead), PolylineVertex3d)
                        oPolyline.AddVertexAt(iVert3d, New Point2d(v3d.Position.X, v3d.Position.Y), 0.0, 0.0, 0.0)
                        iVert3d += 1
                    Next
                    oPolyline.Closed = DirectCast(oEntity, Polyline3d).Closed
                Else
                    ' A lightweight polyline is read in place, opened ForRead, and is not
                    ' modified.
                    oPolyline = DirectCast(oEntity, Polyline)
                End If

                Dim numVert As Integer = oPolyline.NumberOfVertices

                ' One row per segment: n vertices give n-1 legs. A closing segment of a closed
                ' polyline gets no row of its own.
                gridTraverseData.Rows.Add(numVert - 1)

                Dim firstPoint As Point2d = oPolyline.GetPoint2dAt(0)
                Dim lastPoint As Point2d
                Dim startPoint As Point2d = oPolyline.GetPoint2dAt(0)

                ' The first vertex becomes the start point in g_Traverse and is shown in row 0 of
                ' the points grid, with Z forced to 0.
                g_Traverse.SetPOB(New Point3d(firstPoint.X, firstPoint.Y, 0.0), "")
                dataGridPoints(3, 0).Value = firstPoint.X.ToString(g_formatCoordXY)
                dataGridPoints(4, 0).Value = firstPoint.Y.ToString(g_formatCoordXY)

                lastPoint = Nothing

                Dim idx As Integer = 0
                Dim idy As Integer = 0

                Dim strBearing As String
                Dim bulge As Double
                Dim dist As Double
                Dim R As Double

                Dim vec As Vector2d
                Dim sa As Double
                Dim cd As Double

                gridTraverseData.SuspendLayout()

                ' idx walks the segments from vertex idx to idx+1. idy is the grid row and
                ' advances in step with idx.
                For idx = 0 To numVert - 2

                    firstPoint = oPolyline.GetPoint2dAt(idx)
                    lastPoint = oPolyline.GetPoint2dAt(idx + 1)

                    'Calculate the curve information
                    dist = firstPoint.GetDistanceTo(lastPoint)
                    ' The bulge is the tangent of a quarter of the arc's included angle, and zero
                    ' marks a straight segment.
                    bulge = oPolyline.GetBulgeAt(idx)

                    If bulge = 0.0# Then
                        gridTraverseData(0, idy).Value = My.Resources.AECCTRT_STR_LINE
                        gridTraverseData(3, idy).Value = ""
                    Else
                        ' sa is half the included angle, so cd is half the chord over the sine of
                        ' sa, which is the arc radius. Example: bulge 1 gives sa = pi/2 and cd =
                        ' dist/2, a semicircle. A negative bulge gives a negative cd.
                        sa = 2.0 * Math.Atan(bulge)
                        cd = dist * 0.5 / Math.Sin(sa)
                        gridTraverseData(3, idy).Value = Format(cd, g_formatDist)
                        gridTraverseData(0, idy).Value = My.Resources.AECCTRT_STR_CHORD_CURVE
                    End If

                    ' The bearing is taken from the chord vector's angle measured from the X axis,
                    ' even for arcs, and the chord length fills the distance column.
                    vec = firstPoint.GetVectorTo(lastPoint)
                    strBearing = Utilities.AngleToBearing(vec.Angle, g_formatAnglePrec)
                    gridTraverseData(1, idy).Value = strBearing
                    gridTraverseData(2, idy).Value = Format(dist, g_formatDist)

                    ' Columns 4 and 5 are blanked for every leg so that no value from an earlier
                    ' load remains.
                    gridTraverseData(4, idy).Value = ""
                    gridTraverseData(5, idy).Value = ""

                    idy += 1
                Next

                'Save COGO edit point start/end with global info
                If oPolyline.Closed Then
                    ' On a closed polyline the end point is set back to the first vertex, so the
                    ' traverse closes on its start. Otherwise it ends at the last vertex.
                    g_Traverse.SetPOC(New Point3d(startPoint.X, startPoint.Y, 0.0), "")
                Else
                    g_Traverse.SetPOC(New Point3d(lastPoint.X, lastPoint.Y, 0.0), "")
                End If

                ' The end point is read back from g_Traverse.pPOC rather than the local variable,
                ' so row 1 shows what SetPOC stored.
                dataGridPoints(3, 1).Value = g_Traverse.pPOC.X.ToString(g_formatCoordXY)
                dataGridPoints(4, 1).Value = g_Traverse.pPOC.Y.ToString(g_formatCoordXY)

                'Calculate all curve information
                UpdateFullTraverse(True)

                'Set the cell color based on cell info
                UpdateCellColor()

                ' Layout is resumed only on success; on an exception the catch reports the error
                ' and layout stays suspended.
                gridTraverseData.ResumeLayout()

            Catch Ex As System.Exception
                Utilities.PrintError("CreateFromPolyline")
            End Try

            ' The commit runs even when the Try block failed. Nothing is written to the database,
            ' because every object was opened for read or created in memory.
            acTrans.Commit()
            acTrans.Dispose()

        End Using

    End Sub

    '-----------------------------------------------------------------------------
    Private Sub AddTraverseAsPolylineButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddTraverseAsPolylineButton.Click
        Try
            ' Adjusting with the currently selected method before drawing makes the polyline
            ' reflect the adjustment shown in the drop-down.
            g_Traverse.Adjust(CStr(AdjustementDropDownList.SelectedItem))
            g_Traverse.AddAsPolyline()
        Catch
            Utilities.PrintError("error add poly")
        End Try

    End Sub

    '-----------------------------------------------------------------------------
    Private Sub AdjustementDropDownList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdjustementDropDownList.Click

    End Sub

    '-----------------------------------------------------------------------------
    Private Sub AdjustementDropDownList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdjustementDropDownList.SelectedIndexChanged
        Try
            ' Changing the adjustment method re-adjusts the traverse at once; any failure is only
            ' reported.
            g_Traverse.Adjust(CStr(AdjustementDropDownList.SelectedItem))
        Catch
            Utilities.PrintError("error AdjustementDropDownList_SelectedIndexChanged")
        End Try
    End Sub

    Private Sub ExpandCollapseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpandCollapseButton.Click
        Dim dialogHeight As Integer

        ' Expanding grows both the minimum size and the height by Panel1's height, and the minimum
        ' is raised first so the taller height is allowed. Example: a 400-pixel form with a
        ' 120-pixel panel becomes 520.
        If SplitContainer1.Panel1Collapsed Then
            dialogHeight = Me.Height
            SplitContainer1.Panel1Collapsed = False
            Me.MinimumSize = New System.Drawing.Size(Me.MinimumSize.Width, Me.MinimumSize.Height + SplitContainer1.Panel1.Height)
            Me.Height = dialogHeight + SplitContainer1.Panel1.Height
            ExpandCollapseButton.Image = My.Resources.CollapseButton
        Else
            ' Collapsing reads Panel1's height before the panel is collapsed, and lowers the
            ' minimum before shrinking so the form may get smaller.
            Me.MinimumSize = New System.Drawing.Size(Me.MinimumSize.Width, Me.MinimumSize.Height - SplitContainer1.Panel1.Height)
            Me.Height = Me.Height - SplitContainer1.Panel1.Height
            SplitContainer1.Panel1Collapsed = True
            ExpandCollapseButton.Image = My.Resources.ExpandButton
        End If

    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Try
            ' False is passed for bSavePoints when the drawn traverse is erased, and the screen is
            ' refreshed. This handler does not close the form itself.
            g_Traverse.EraseTraverse(False)
            Application.UpdateScreen()
        Catch ex As System.Exception
            Utilities.PrintError("Close")
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the whole traverse: it erases the drawn legs (bSavePoints is passed through),
    ''' refreshes the control points, and then updates one leg per grid row in order.
    ''' </summary>
    Private Sub UpdateFullTraverse(Optional ByVal bSavePoints As Boolean = False)
        Try
            g_Traverse.EraseTraverse(bSavePoints)
            g_Traverse.UpdateControlPoints()

            Dim g_row As DataGridViewRow = Nothing

            ProgressBar1.Visible = True
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = gridTraverseData.RowCount
            ProgressBar1.Step = 1

            ' Process all lines in grid
            For Each g_row In gridTraverseData.Rows
                ' The new-entry row at NewRowIndex and any row after it are skipped, so only
                ' committed rows become legs.
                If g_row.Index < gridTraverseData.NewRowIndex() Then
                    g_Traverse.UpdateLeg(g_row)

                    ProgressBar1.Increment(1)
                End If
            Next

            ProgressBar1.Visible = False

        Catch
            Utilities.PrintError("error UpdateFullTraverse")
        Finally
            ' The screen is refreshed in Finally, so the drawing is redrawn even when a leg update
            ' throws.
            Application.UpdateScreen()
        End Try

    End Sub

    Private Sub AddCOGOPointsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddCOGOPointsButton.Click

        ' There is no Try here, so an exception from Adjust or AddCOGOPoints is not caught in this
        ' handler.
        g_Traverse.Adjust(CStr(AdjustementDropDownList.SelectedItem))
        g_Traverse.AddCOGOPoints()

    End Sub

    Private Sub PanButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanButton.Click
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim quadatorEd As Editor = acDoc.Editor

        Dim g_ext As New Extents3d
        Dim bHasExt As Boolean = False

        Try

            ' Pans the view to the centre of the box that encloses the legs of the selected cells,
            ' or the current row's leg when no cell is selected.
            If gridTraverseData.RowCount > 0 Then

                If gridTraverseData.SelectedCells.Count > 0 Then

                    For Each g_cell As DataGridViewCell In gridTraverseData.SelectedCells
                        ' Legs in cLegs are addressed as grid row index plus one. Several cells in
                        ' the same row add the same leg's points again, which leaves the extents
                        ' unchanged.
                        Dim g_leg As TraverseLeg = DirectCast(g_Traverse.cLegs(g_cell.RowIndex + 1), TraverseLeg)

                        If bHasExt Then
                            g_ext.AddPoint(g_leg.sPt)
                        Else
                            ' The first leg seeds the extents with a zero-size box at its start
                            ' point; every leg then stretches the box to include its start and
                            ' end.
                            g_ext = New Extents3d(g_leg.sPt, g_leg.sPt)
                            bHasExt = True
                        End If
                        g_ext.AddPoint(g_leg.ePt)
                    Next

                Else ' select the whole row
                    Dim g_leg As TraverseLeg = DirectCast(g_Traverse.cLegs(gridTraverseData.CurrentRow.Index + 1), TraverseLeg)

                    g_ext = New Extents3d(g_leg.sPt, g_leg.sPt)
                    g_ext.AddPoint(g_leg.ePt)

                End If

                ' The pan target is the midpoint of the extents. Example: legs from (0,0) to
                ' (10,0) and from (10,0) to (10,20) span (0,0) to (10,20), centred at (5,10).
                Dim center As Point2d = New Point2d((g_ext.MinPoint.X + g_ext.MaxPoint.X) / 2.0, _
                                                    (g_ext.MinPoint.Y + g_ext.MaxPoint.Y) / 2.0)

                Utilities.Pan(quadatorEd, center)
            End If
        Catch
            Utilities.PrintError("error PanToSelectionToolStripMenuItem_Click")
        End Try

    End Sub

    ''' <summary>
    ''' Created on the first SetErrorOnCell call from the grid's font at that moment, then reused
    ''' for every flagged cell.
    ''' </summary>
    Private m_errorCellFont As Drawing.Font

    ''' <summary>
    ''' Marks a cell as invalid with red text, the bold font and the message as its tooltip.
    ''' ClearErrorOnCell undoes all three.
    ''' </summary>
    Public Sub SetErrorOnCell(ByVal iColumn As Integer, ByVal irow As Integer, ByVal sError As String)
        Try
            gridTraverseData(iColumn, irow).Style.ForeColor = Color.Red
            Dim g_font As Drawing.Font = gridTraverseData.Font
            ' A bold copy of the grid font is made once and shared by all flagged cells.
            If m_errorCellFont Is Nothing Then m_errorCellFont = New Drawing.Font(g_font, Drawing.FontStyle.Bold)
            g_font = m_errorCellFont
            gridTraverseData(iColumn, irow).Style.Font = g_font
            gridTraverseData(iColumn, irow).ToolTipText = sError
        Catch
            Utilities.PrintError("error: set error")
        End Try
    End Sub

    ''' <summary>
    ''' Restores black text and the grid's own font, and clears the tooltip set by SetErrorOnCell.
    ''' </summary>
    Public Sub ClearErrorOnCell(ByVal iColumn As Integer, ByVal irow As Integer)
        Try
            gridTraverseData(iColumn, irow).Style.ForeColor = Color.Black
            Dim g_font As Drawing.Font = gridTraverseData.Font

            gridTraverseData(iColumn, irow).Style.Font = g_font
            gridTraverseData(iColumn, irow).ToolTipText = ""
        Catch
            Utilities.PrintError("error: clear error")
        End Try
    End Sub


    ''' <summary>
    ''' DataGridView reuses its editing control, so the handler is removed before being added. This
    ''' keeps a single subscription however often a combo cell is edited.
    ''' </summary>
    Private Sub gridTraverseData_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles gridTraverseData.EditingControlShowing

        Try
            Dim combo As ComboBox = TryCast(e.Control, ComboBox)
            If combo Is Nothing Then Return
            RemoveHandler combo.SelectedIndexChanged, AddressOf Me.editingComboBox_SelectedIndexChanged
            AddHandler combo.SelectedIndexChanged, AddressOf Me.editingComboBox_SelectedIndexChanged
        Catch
            Utilities.PrintError("gridTraverseData_EditingControlShowing")
        End Try
    End Sub

    Private Sub editingComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

        ' While g_bSuspendUpdate is set, for example during bulk loading, changes of the leg type
        ' do not reshade the row.
        If Not g_bSuspendUpdate Then
            Dim combo As ComboBox = CType(sender, ComboBox)

            Dim row As DataGridViewRow = Me.gridTraverseData.CurrentRow

            ' Columns 1 to 4 are first reset to column 0's color, which removes shading left by
            ' the previous type before the new pattern is applied.
            row.Cells(1).Style.BackColor = row.Cells(0).Style.BackColor
            row.Cells(2).Style.BackColor = row.Cells(0).Style.BackColor
            row.Cells(3).Style.BackColor = row.Cells(0).Style.BackColor
            row.Cells(4).Style.BackColor = row.Cells(0).Style.BackColor

            ' These cases shade the same columns that UpdateCellColor shades for tangent (index
            ' 1), chord (2) and radial (3) curves. Any other index, including a line, shades
            ' columns 3 and 4.
            Select Case combo.SelectedIndex()

                Case 1
                    row.Cells(1).Style.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
                    row.Cells(2).Style.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))

                Case 2
                    row.Cells(4).Style.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))

                Case 3
                    row.Cells(2).Style.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))

                Case Else
                    row.Cells(3).Style.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
                    row.Cells(4).Style.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Reshades every row from its type text in column 0. It follows the same reset-then-shade
    ''' steps as the combo handler but matches resource strings instead of an index.
    ''' </summary>
    Private Sub UpdateCellColor()
        If gridTraverseData.RowCount > 0 Then

            Dim strType As String
            For Each g_row As DataGridViewRow In gridTraverseData.Rows
                strType = Convert.ToString(g_row.Cells(0).Value)

                g_row.Cells(1).Style.BackColor = g_row.Cells(0).Style.BackColor
                g_row.Cells(2).Style.BackColor = g_row.Cells(0).Style.BackColor
                g_row.Cells(3).Style.BackColor = g_row.Cells(0).Style.BackColor
                g_row.Cells(4).Style.BackColor = g_row.Cells(0).Style.BackColor

                Select Case strType
                    Case My.Resources.AECCTRT_STR_TANGENT_CURVE
                        g_row.Cells(1).Style.BackColor = Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
                        g_row.Cells(2).Style.BackColor = Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))

                    Case My.Resources.AECCTRT_STR_CHORD_CURVE
                        g_row.Cells(4).Style.BackColor = Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))

                    Case My.Resources.AECCTRT_STR_RADIAL_CURVE
                        g_row.Cells(2).Style.BackColor = Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))

                    ' Any type not matched above, such as a line or an empty new row, gets columns
                    ' 3 and 4 shaded.
                    Case Else
                        g_row.Cells(3).Style.BackColor = Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
                        g_row.Cells(4).Style.BackColor = Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))

                End Select
            Next
        End If
    End Sub


    ''' <summary>
    ''' Normalizes the text typed into a leg cell after validation, by column: 1 is the direction, 2
    ''' the distance, 3 the value that takes a radius, and 4 an angle.
    ''' </summary>
    Private Sub gridTraverseData_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gridTraverseData.CellValidated

        Try
            Dim g_row As DataGridViewRow = Me.gridTraverseData.CurrentRow
            Dim strText As String
            If e.ColumnIndex = 1 Then
                strText = g_row.Cells(1).Value

                ' Processing stops here when ProcessAnglePrecision returns False, and the cell
                ' keeps its text.
                If Not Utilities.ProcessAnglePrecision(strText) Then
                    Return
                End If

                'First point in the traverse
                If e.RowIndex = 0 AndAlso IsNumeric(strText) Then
                    MsgBox(My.Resources.AECCTRT_STR_ANGLE_CANNOT_BE_SPECIFIED_FOR_FIRST_SIDE & vbCrLf & My.Resources.AECCTRT_STR_ENTER_DIRECTION_AT_ROW1, MsgBoxStyle.Critical, My.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR)
                    g_row.Cells(1).Value = ""
                    Return
                End If

                'Check for correct format
                Dim strFormatted As String
                strFormatted = strText
                ' A decimal-degree entry that can be reformatted to the angle precision is written
                ' back and needs no further parsing.
                If Utilities.GetDecimalDegreeAngleByPrecision(strFormatted, g_formatAnglePrec) Then
                    g_row.Cells(1).Value = strFormatted
                    Return
                End If

                Dim dAngle As Double
                dAngle = 0.0
                If Utilities.GetAngleFromString(strText, dAngle) Then
                    ' Other parsable angles are rewritten in surveyor units at g_formatAnglePrec,
                    ' and then ClearBearingFormat is applied.
                    strText = Converter.AngleToString(dAngle, AngularUnitFormat.SurveyorUnits, g_formatAnglePrec)
                    g_row.Cells(1).Value = Utilities.ClearBearingFormat(strText)
                End If

            End If

            If e.ColumnIndex = 2 Then
                strText = g_row.Cells(2).Value

                strText = strText.Trim()
                If strText.Length <= 0 Then
                    Return
                End If

                'scenario no units e.g. 4.8
                If IsNumeric(strText) Then
                    g_row.Cells(2).Value = Format(CDbl(strText), g_formatDist)
                    Return
                End If

                Dim lTotalLen As Integer = strText.Length()
                ' A non-numeric distance is split into its last character as a unit and the rest
                ' as the number. Example: "4.8m" gives 4.8 and "m".
                Dim strUnits As String = strText.Substring(lTotalLen - 1)
                Dim strNumber As String = strText.Substring(0, lTotalLen - 1)

                'scenario no space between 4.8m or 4.8M
                If IsNumeric(strNumber) Then
                    Dim number As Double = CDbl(strNumber)

                    ' Only an m or M suffix or an apostrophe is reformatted, with the original
                    ' suffix character kept. Any other suffix leaves the text as typed.
                    If UCase(strUnits) = "M" Then
                        g_row.Cells(2).Value = Format(number, g_formatDist) & strUnits
                    End If
                    If strUnits = "'" Then
                        g_row.Cells(2).Value = Format(number, g_formatDist) & strUnits
                    End If

                End If
            End If

            If e.ColumnIndex = 3 Then
                strText = g_row.Cells(3).Value

                strText = strText.Trim()
                If strText.Length <= 0 Then
                    Return
                End If

                'scenario no unit  4.8
                If IsNumeric(strText) Then
                    g_row.Cells(3).Value = Format(CDbl(strText), g_formatDist)
                    Return
                End If
            End If

            If e.ColumnIndex = 4 Then
                strText = g_row.Cells(4).Value

                If Not Utilities.ProcessAnglePrecision(strText) Then
                    Return
                End If

                Dim strFormatted As String
                strFormatted = strText
                If Utilities.GetDecimalDegreeAngleByPrecision(strFormatted, g_formatAnglePrec) Then
                    g_row.Cells(4).Value = strFormatted
                    Return
                End If

                Dim dAngle As Double
                dAngle = 0.0
                If Utilities.GetAngleFromString(strText, dAngle) Then
                    ' Column 4 angles that are not decimal degrees are parsed and rewritten as a
                    ' degree string at the angle precision.
                    g_row.Cells(4).Value = Utilities.RadianAngleToDegreeString(dAngle, g_formatAnglePrec)
                End If
            End If

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Checking the box sets the global flag and redraws the polyline at once. Unchecking only
    ''' clears the flag and leaves the drawn polyline as it is.
    ''' </summary>
    Private Sub UpdatePolyline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdatePolyline.CheckedChanged
        If UpdatePolyline.Checked Then
            UpdatePolyline.Image = My.Resources.CheckYes
            g_bUpdatePolyline = True
            g_Traverse.UpdatePolyline()
        Else
            UpdatePolyline.Image = My.Resources.UnChecked
            g_bUpdatePolyline = False
        End If

    End Sub

    ''' <summary>
    ''' The dialog always opens with polyline updating off, whatever the flag held before, and then
    ''' applies TranslateReportSettings.
    ''' </summary>
    Private Sub DialogBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UpdatePolyline.Image = My.Resources.UnChecked
        g_bUpdatePolyline = False

        TranslateReportSettings()

    End Sub

    Private Sub HelpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpButtonX.Click
        Utilities.OpenHelp("IDH_AECC_COORDINATE_GEOMETRY_EDITOR")
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the Help button.
    ''' </summary>
    Private Sub DialogBase_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Utilities.OpenHelp("IDH_AECC_COORDINATE_GEOMETRY_EDITOR")
    End Sub
End Class
