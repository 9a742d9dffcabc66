' Loads a saved traverse from the file named by g_txtTrvFilename into the dialog's grids and the
' shared g_Traverse object, reformats shown values when display settings change, builds the
' closure report, and fills the adjustment list. ReadOldFile reads a quoted layout whose first
' line contains "Record", and ReadNewFile reads a layout headed "Traverse Data" that adds a scale
' and rotation block and per-leg colours. Both fill the POB and POC rows of dataGridPoints first,
' then the scale and rotation row, then one gridTraverseData row per leg. The Settings and Check
' handlers read the legs and points those loaders stored in g_Traverse.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Imports AeccDb
Imports AeccUi
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application


Partial Public Class DialogBase
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the older fixed layout: a header line containing "Record", the POB line, the POC line,
    ''' the scale factor line, two ignored lines, the rotation line, and then one quoted leg per
    ''' line until a "Version 3.2" line or the end of the file.
    ''' </summary>
    Private Sub ReadOldFile()
        Dim oldVersionLine As String = ""
        Dim paramType As String = ""
        Dim param1 As String = ""
        Dim param2 As String = ""
        Dim param3 As String = ""
        Dim intSplit As Integer = 0
        Dim iRow As Integer = 0
        Dim ptValue As Point3d
        Dim bValid As Boolean

        Dim reader As System.IO.StreamReader
        ' The file is opened before the Try, so the Finally block only closes a reader that was
        ' opened.
        reader = System.IO.File.OpenText(g_txtTrvFilename)
        Try
        oldVersionLine = Utilities.ReadLine(reader)

        If Not oldVersionLine Like "*Record*" Then
            MsgBox(My.Resources.AECCTRT_STR_INVALID_FILE_FORMAT, MsgBoxStyle.Critical, My.Resources.AECCTRT_STR_LOAD_TRAVERSE_FROM_FILE)
            reader.Close()
            ' Clearing the name on a bad header leaves g_txtTrvFilename no longer naming the
            ' rejected file.
            g_txtTrvFilename = ""
            Exit Sub
        End If

        'POB
        oldVersionLine = Utilities.ReadLine(reader)
        ' The raw POB text goes into column 1 whether or not it resolves. Coordinates in columns 3
        ' and 4 are filled only when GetCogoPoint finds the point.
        dataGridPoints(1, 0).Value = oldVersionLine

        ptValue = New Point3d
        bValid = Utilities.GetCogoPoint(oldVersionLine, ptValue)
        If bValid = True Then
            g_Traverse.SetPOB(ptValue, oldVersionLine)
            dataGridPoints(3, 0).Value = g_Traverse.pPOB.X.ToString(g_formatCoordXY)
            dataGridPoints(4, 0).Value = g_Traverse.pPOB.Y().ToString(g_formatCoordXY)
        End If

        'POC
        oldVersionLine = Utilities.ReadLine(reader)
        dataGridPoints(1, 1).Value = oldVersionLine
        bValid = Utilities.GetCogoPoint(oldVersionLine, ptValue)
        If bValid = True Then
            g_Traverse.SetPOC(ptValue, oldVersionLine)
            dataGridPoints(3, 1).Value = g_Traverse.pPOC.X.ToString(g_formatCoordXY)
            dataGridPoints(4, 1).Value = g_Traverse.pPOC.Y().ToString(g_formatCoordXY)
        End If

        Dim arrLine As String()
        Dim rotationEnabled As Boolean
        Dim vSplitName As String

        ' A blank scale factor is shown as 1.000000 rather than left empty.
        oldVersionLine = Utilities.ReadLine(reader)
        If Trim(oldVersionLine) = "" Then
            ScaleRotateDataGridView(1, 0).Value = "1.000000"
        Else
            ScaleRotateDataGridView(1, 0).Value = oldVersionLine
        End If

        ' The fifth and sixth lines are read and discarded, so only the third read here, the
        ' seventh line of the file, is used as the rotation.
        oldVersionLine = Utilities.ReadLine(reader)
        oldVersionLine = Utilities.ReadLine(reader)
        oldVersionLine = Utilities.ReadLine(reader)

        ' Blank text, or numeric text whose value is zero, is shown as a rotation of 0.000000.
        If Trim(oldVersionLine) = "" OrElse (IsNumeric(oldVersionLine) AndAlso CDbl(oldVersionLine) = 0) Then
            ScaleRotateDataGridView(6, 0).Value = "0.000000"
        Else
            ScaleRotateDataGridView(6, 0).Value = oldVersionLine
        End If

        While Not reader.EndOfStream
            rotationEnabled = False

            oldVersionLine = reader.ReadLine()
            ' Turns quoted comma-separated fields into pipe-separated ones so that commas inside a
            ' quoted field survive the split. For example "R","N45E","100","50" becomes
            ' "R|N45E|100|50" after both replacements.
            oldVersionLine = oldVersionLine.Replace(""",""", "|")
            oldVersionLine = oldVersionLine.Replace("""", "")

            arrLine = Split(oldVersionLine, "|")
            paramType = arrLine(0)

            vSplitName = UCase(paramType)

            ' The upper-cased type code is compared with resource strings. Right and Left curves
            ' set rotationEnabled, which later sends the third value to column 3 instead of column
            ' 5. Any code not matched, blank included, is loaded as a Line.
            If vSplitName = My.Resources.AECCTRT_STR_C Then
                paramType = "Center Curve"
            ElseIf vSplitName = My.Resources.AECCTRT_STR_R Then
                paramType = "Right Curve"
                rotationEnabled = True
            ElseIf vSplitName = My.Resources.AECCTRT_STR_L Then
                paramType = "Left Curve"
                rotationEnabled = True
            ElseIf vSplitName = My.Resources.AECCTRT_STR_H Then
                paramType = "Line"
            ElseIf vSplitName = My.Resources.AECCTRT_STR_S Then
                paramType = "Side Shot"
            Else
                paramType = "Line"
            End If

            ' A line with no separator gives empty parameters, so the param1 check below skips it
            ' instead of adding a row.
            If UBound(arrLine) > 0 Then
                param1 = arrLine(1)
                param2 = arrLine(2)
                param3 = arrLine(3)
            Else
                param1 = ""
                param2 = ""
                param3 = ""
            End If


            ' A "Version 3.2" line ends the leg section. The two lines after it are read and
            ' discarded, and nothing further is loaded.
            If arrLine(0) Like "Version 3.2*" Then
                oldVersionLine = Utilities.ReadLine(reader)
                oldVersionLine = Utilities.ReadLine(reader)
                Exit While
            ElseIf param1 <> "" Then
                Try
                    ' Rows.Add returns the index of the new row, which addresses the cells set
                    ' below.
                    iRow = gridTraverseData.Rows.Add()
                    gridTraverseData(0, iRow).Value = paramType
                    gridTraverseData(1, iRow).Value = param1
                    gridTraverseData(2, iRow).Value = param2
                    If rotationEnabled Then
                        gridTraverseData(3, iRow).Value = param3
                    Else
                        gridTraverseData(5, iRow).Value = param3
                    End If
                Catch
                    ' A row that cannot be filled shows the invalid-input message, and the loop
                    ' goes on with the next line.
                    MsgBox(My.Resources.AECCTRT_STR_INVALID_INPUT, MsgBoxStyle.Critical, My.Resources.AECCTRT_STR_LOAD_TRAVERSE_FROM_FILE)
                End Try
            End If
        End While

        ' The report form's text output is replaced with a single space once loading ends.
        g_reportForm.SetTxtOutput(" ")
        Finally
            reader.Close()
        End Try

    End Sub

    ''' <summary>
    ''' read file created by the current version of the traverse editor
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReadNewFile()
        ' The reader starts as Nothing so that the Finally block can tell whether OpenText
        ' succeeded before it closes the reader.
        Dim reader As System.IO.StreamReader = Nothing
        Try
            reader = System.IO.File.OpenText(g_txtTrvFilename)
            Dim header As String = ""
            header = reader.ReadLine()
            ' The header must equal "Traverse Data" exactly, with no trimming and no partial
            ' match.
            If header <> "Traverse Data" Then
                MsgBox(My.Resources.AECCTRT_STR_INVALID_FILE_FORMAT, MsgBoxStyle.Critical, My.Resources.AECCTRT_STR_LOAD_TRAVERSE_FROM_FILE)
                reader.Close()
                g_txtTrvFilename = ""
                Exit Sub
            End If
            Dim inputLine As String = ""
            inputLine = Trim(reader.ReadLine())

            Dim ptValue As Point3d
            ptValue = New Point3d
            Dim bValid As Boolean
            ' The POB line is either a COGO point reference or a literal "x,y" pair. A literal
            ' pair is formatted with g_formatCoordXY and then parsed back, so the stored point is
            ' rounded to display precision with Z = 0 and no name. For example,
            ' "1000.12345,2000.5" with format "0.00" stores (1000.12, 2000.50, 0).
            bValid = Utilities.GetCogoPoint(inputLine, ptValue)
            If bValid = True Then
                g_Traverse.SetPOB(ptValue, inputLine)
                dataGridPoints(1, 0).Value = inputLine
                dataGridPoints(3, 0).Value = ptValue.X.ToString(g_formatCoordXY)
                dataGridPoints(4, 0).Value = ptValue.Y.ToString(g_formatCoordXY)
            ElseIf inputLine Like "*,*" Then
                Dim arrCor As String()
                Dim xPOB As String
                Dim yPOB As String
                arrCor = Split(inputLine, ",")
                xPOB = CDbl(arrCor(0)).ToString(g_formatCoordXY)
                yPOB = CDbl(arrCor(1)).ToString(g_formatCoordXY)

                dataGridPoints(3, 0).Value = xPOB
                dataGridPoints(4, 0).Value = yPOB
                g_Traverse.SetPOB(New Point3d(CDbl(xPOB), CDbl(yPOB), 0), "")
            End If

            inputLine = Trim(reader.ReadLine())
            ' The POC is handled like the POB, except that the coordinates go into row 1 of
            ' dataGridPoints.
            bValid = Utilities.GetCogoPoint(inputLine, ptValue)
            If bValid = True Then
                g_Traverse.SetPOC(ptValue, inputLine)
                dataGridPoints(1, 1).Value = inputLine
                dataGridPoints(3, 1).Value = ptValue.X.ToString(g_formatCoordXY)
                dataGridPoints(4, 1).Value = ptValue.Y.ToString(g_formatCoordXY)
            ElseIf inputLine Like "*,*" Then
                Dim arrCor As String()
                Dim xPOC As String
                Dim yPOB As String
                arrCor = Split(inputLine, ",")
                xPOC = CDbl(arrCor(0)).ToString(g_formatCoordXY)
                yPOB = CDbl(arrCor(1)).ToString(g_formatCoordXY)
                dataGridPoints(3, 1).Value = xPOC
                dataGridPoints(4, 1).Value = yPOB
                g_Traverse.SetPOC(New Point3d(CDbl(xPOC), CDbl(yPOB), 0), "")
            End If

            inputLine = reader.ReadLine()

            ' A bare "rotation 1" line marks a file without a scale block. Its value line is
            ' skipped and the scale and rotation row is greyed. "Use Scale Factor" starts the full
            ' block, in which every setting is a label line followed by a value line.
            If inputLine = "rotation 1" Then
                inputLine = reader.ReadLine()
                ScaleRotateDataGridView_SetRowColor(Color.LightGray)
            ElseIf inputLine = "Use Scale Factor" Then
                Dim rowColor As Color
                inputLine = reader.ReadLine()
                ' Flag 1 enables scaling and rotation and shows the row in white, while 0 disables
                ' them and greys the row. The same flag drives the checkbox in column 0 and
                ' g_Traverse.bScaleRotate.
                If inputLine = "1" Then
                    rowColor = Color.White
                    Me.ScaleRotateDataGridView(0, 0).Value = True
                    g_Traverse.bScaleRotate = True
                ElseIf inputLine = "0" Then
                    rowColor = Color.LightGray
                    Me.ScaleRotateDataGridView(0, 0).Value = False
                    g_Traverse.bScaleRotate = False
                End If

                ScaleRotateDataGridView_SetRowColor(rowColor)

                inputLine = reader.ReadLine()
                ' The value line is read only when the label matches exactly. A blank scale shows
                ' 1.000000 but leaves g_Traverse.dScaleFactor unchanged.
                If inputLine = "Scale Factor" Then
                    inputLine = reader.ReadLine()
                    If Trim(inputLine) = "" Then
                        ScaleRotateDataGridView(1, 0).Value = "1.000000"
                    Else
                        ScaleRotateDataGridView(1, 0).Value = inputLine
                        g_Traverse.dScaleFactor = CDbl(inputLine)
                    End If
                End If

                inputLine = reader.ReadLine()
                If inputLine = "rotation 1" Then
                    inputLine = reader.ReadLine()
                    ScaleRotateDataGridView(2, 0).Value = inputLine
                End If

                inputLine = reader.ReadLine()
                If inputLine = "rotation 2" Then
                    inputLine = reader.ReadLine()
                    ScaleRotateDataGridView(4, 0).Value = inputLine
                End If

                inputLine = reader.ReadLine()
                If inputLine = "Rotation" Then
                    inputLine = reader.ReadLine()
                    ScaleRotateDataGridView(6, 0).Value = inputLine
                    ' Rotation text that GetAngleFromString cannot parse sets g_Traverse.dRotation
                    ' to 0, while the grid still shows the text as read.
                    If Not Utilities.GetAngleFromString(inputLine, g_Traverse.dRotation) Then
                        g_Traverse.dRotation = 0
                    End If
                End If

                '4510
                Dim dRotate1 As Double = 0.0
                Dim dRotate2 As Double = 0.0

                Dim sRotate1 As String
                Dim sRotate2 As String
                sRotate1 = Me.ScaleRotateDataGridView(2, 0).Value.ToString
                sRotate2 = Me.ScaleRotateDataGridView(4, 0).Value.ToString

                ' g_dblRotationAngle is set only when both rotation texts parse. It is rotation 2
                ' minus rotation 1 in the units GetAngleFromString returns, so a rotation 1 of 30°
                ' and a rotation 2 of 45° give 15°.
                If (Utilities.GetAngleFromString(sRotate1, dRotate1) AndAlso Utilities.GetAngleFromString(sRotate2, dRotate2)) Then
                    g_dblRotationAngle = dRotate2 - dRotate1
                End If
                '4510


                If Not CBool(Me.ScaleRotateDataGridView(0, 0).Value) Then
                    g_Traverse.SetScaleRotate("", "", False)
                Else
                    g_Traverse.SetScaleRotate(Me.ScaleRotateDataGridView(1, 0).Value.ToString, Me.ScaleRotateDataGridView(6, 0).Value.ToString, True)
                End If
            End If

            'reset loaded values
            Dim rowIndex As Integer
            rowIndex = 1

            ' g_bSuspendUpdate stays raised while rows are filled. It is lowered just before the
            ' single UpdateControlPoints and UpdateFullTraverse pass after the loop.
            gridTraverseData.SuspendLayout()
            g_bSuspendUpdate = True

            While reader.EndOfStream = False
                Dim vLine As String = ""
                Dim vSplitLine As String()
                Dim vSplitName As String

                vLine = reader.ReadLine
                ' Leg lines are split on plain commas with no quote handling. The fields are type,
                ' columns 1 to 4, the description (which may span several fields), and the check
                ' flag last.
                vSplitLine = Split(vLine, ",")

                rowIndex = gridTraverseData.Rows.Add()
                Dim newRowPtr As DataGridViewRow
                newRowPtr = gridTraverseData.Rows(rowIndex)
                ' Columns 1 to 4 first take column 0's back colour. Each leg type then greys its
                ' own columns at RGB 240: Line greys 3 and 4, Tangent curve greys 1 and 2, Chord
                ' curve greys 4, Radial curve greys 2, and Side shot greys 3 and 4.
                newRowPtr.Cells(1).Style.BackColor = newRowPtr.Cells(0).Style.BackColor
                newRowPtr.Cells(2).Style.BackColor = newRowPtr.Cells(0).Style.BackColor
                newRowPtr.Cells(3).Style.BackColor = newRowPtr.Cells(0).Style.BackColor
                newRowPtr.Cells(4).Style.BackColor = newRowPtr.Cells(0).Style.BackColor

                vSplitName = UCase(vSplitLine(0))

                ' The codes here differ from ReadOldFile's: L means Line rather than Left curve,
                ' and C means Chord curve rather than Center curve. An unknown code leaves column
                ' 0 empty but still fills the other columns.
                If vSplitName = My.Resources.AECCTRT_STR_L Then 'AECCTRT_STR_LINE
                    'Line
                    gridTraverseData(0, rowIndex).Value = My.Resources.AECCTRT_STR_LINE
                    newRowPtr.Cells(3).Style.BackColor = System.Drawing.Color.FromArgb(CType(240, Byte), CType(240, Byte), CType(240, Byte))
                    newRowPtr.Cells(4).Style.BackColor = System.Drawing.Color.FromArgb(CType(240, Byte), CType(240, Byte), CType(240, Byte))
                ElseIf vSplitName = My.Resources.AECCTRT_STR_T Then 'AECCTRT_STR_TANGENT_CURVE
                    gridTraverseData(0, rowIndex).Value = My.Resources.AECCTRT_STR_TANGENT_CURVE
                    newRowPtr.Cells(1).Style.BackColor = Color.FromArgb(CType(240, Byte), CType(240, Byte), CType(240, Byte))
                    newRowPtr.Cells(2).Style.BackColor = Color.FromArgb(CType(240, Byte), CType(240, Byte), CType(240, Byte))
                ElseIf vSplitName = My.Resources.AECCTRT_STR_C Then 'AECCTRT_STR_CHORD_CURVE
                    gridTraverseData(0, rowIndex).Value = My.Resources.AECCTRT_STR_CHORD_CURVE
                    newRowPtr.Cells(4).Style.BackColor = Color.FromArgb(CType(240, Byte), CType(240, Byte), CType(240, Byte))
                ElseIf vSplitName = My.Resources.AECCTRT_STR_R Then 'AECCTRT_STR_RADIAL_CURVE
                    gridTraverseData(0, rowIndex).Value = My.Resources.AECCTRT_STR_RADIAL_CURVE
                    newRowPtr.Cells(2).Style.BackColor = Color.FromArgb(CType(240, Byte), CType(240, Byte), CType(240, Byte))
                ElseIf vSplitName = My.Resources.AECCTRT_STR_S Then 'AECCTRT_STR_SIDE_SHOT
                    gridTraverseData(0, rowIndex).Value = My.Resources.AECCTRT_STR_SIDE_SHOT
                    newRowPtr.Cells(3).Style.BackColor = Color.FromArgb(CType(240, Byte), CType(240, Byte), CType(240, Byte))
                    newRowPtr.Cells(4).Style.BackColor = Color.FromArgb(CType(240, Byte), CType(240, Byte), CType(240, Byte))
                End If

                gridTraverseData(1, rowIndex).Value = vSplitLine(1)
                gridTraverseData(2, rowIndex).Value = vSplitLine(2)
                gridTraverseData(3, rowIndex).Value = vSplitLine(3)
                gridTraverseData(4, rowIndex).Value = vSplitLine(4)

                Dim j As Integer
                ' Fields 5 through UBound-1 are the description (it may hold commas), rejoined
                ' in column 5. When the loop ends, j is UBound, the last field, which holds the
                ' check flag. A line needs at least seven fields.
                gridTraverseData(5, rowIndex).Value = vSplitLine(5)
                For j = 6 To UBound(vSplitLine) - 1
                    gridTraverseData(5, rowIndex).Value = CStr(gridTraverseData(5, rowIndex).Value) & "," & vSplitLine(j)
                Next j
                Dim lastColumnSheck As DataGridViewCheckBoxCell = CType(gridTraverseData.Rows(rowIndex).Cells(6), DataGridViewCheckBoxCell)

                ' For example, "L,N45E,100,,,Fence, north,1" has UBound 7. Column 5 becomes
                ' "Fence, north", j ends at 7, and the "1" checks the box. Any other number
                ' unchecks it, and a non-numeric flag throws into the Catch block.
                If (CDbl(vSplitLine(j)) = 1) Then
                    gridTraverseData(6, rowIndex).Value = True
                Else
                    gridTraverseData(6, rowIndex).Value = False
                End If

            End While

            g_bSuspendUpdate = False
            ' Control points are recomputed before the whole traverse is refreshed from the loaded
            ' rows.
            g_Traverse.UpdateControlPoints()
            UpdateFullTraverse(True)
            gridTraverseData.ResumeLayout()
        Catch
            ' On any failure, the suspend flag and the grid layout are restored and the error is
            ' printed. Rows added before the failing line stay in the grid, and the traverse
            ' refresh is not run.
            g_bSuspendUpdate = False
            gridTraverseData.ResumeLayout()
            Utilities.PrintError("read new")
        Finally
            If reader IsNot Nothing Then
                reader.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' apply new settings from settings form.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SettingsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SettingsButton.Click
        ' Settings are applied only when the dialog returns OK. The coordinate and distance
        ' formats are the combo texts, used as format strings, while the angle and direction
        ' precisions are the combo indices.
        If g_settingsForm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            g_formatCoordXY = g_settingsForm.cboCoordXY.Text
            g_formatDist = g_settingsForm.cboDistance.Text
            g_formatAnglePrec = g_settingsForm.cboAngle.SelectedIndex
            g_formatDirectionPrec = g_settingsForm.cboDirection.SelectedIndex

            Dim validAngle As Double

            validAngle = 0

            'Reset POB/POC grid
            If g_Traverse.pPOB.bValid = True Then
                dataGridPoints(3, 0).Value = g_Traverse.pPOB.X.ToString(g_formatCoordXY)
                dataGridPoints(4, 0).Value = g_Traverse.pPOB.Y.ToString(g_formatCoordXY)
            End If

            If g_Traverse.pPOC.bValid = True Then
                dataGridPoints(3, 1).Value = g_Traverse.pPOC.X.ToString(g_formatCoordXY)
                dataGridPoints(4, 1).Value = g_Traverse.pPOC.Y.ToString(g_formatCoordXY)
            End If

            'Reset traverse leg grid
            Dim indexRow As Integer = 0
            Try
                ' Leg N is assumed to sit in grid row N. Distance and radius are reformatted from
                ' the leg's stored raw strings instead of the grid text, so an earlier coarse
                ' format does not lose digits when a finer one is chosen later.
                For Each leg As TraverseLeg In g_Traverse.cLegs
                    'if leg.radius is null, grid is also null
                    If Not String.IsNullOrEmpty(leg.sRawDistance) Then
                        gridTraverseData(2, indexRow).Value = Format(CDbl(leg.sRawDistance), g_formatDist)
                    End If

                    If Not String.IsNullOrEmpty(leg.sRawRadius) Then
                        gridTraverseData(3, indexRow).Value = Format(CDbl(leg.sRawRadius), g_formatDist)
                    End If

                    Dim vInput As String
                    Dim vOutput As String

                    vInput = gridTraverseData(1, indexRow).Value
                    vOutput = vInput

                    ' Angles that ProcessAnglePrecision accepts are first tried as decimal degrees
                    ' at the new precision. Otherwise the text is parsed and rewritten as a
                    ' surveyor bearing, with ClearBearingFormat applied.
                    If Utilities.ProcessAnglePrecision(vInput) Then
                        If Utilities.GetDecimalDegreeAngleByPrecision(vOutput, g_formatAnglePrec) Then
                            gridTraverseData(1, indexRow).Value = vOutput
                        ElseIf Utilities.GetAngleFromString(vInput, validAngle) Then
                            vInput = Converter.AngleToString(validAngle, AngularUnitFormat.SurveyorUnits, g_formatAnglePrec)
                            gridTraverseData(1, indexRow).Value = Utilities.ClearBearingFormat(vInput)
                        End If
                    End If

                    vInput = gridTraverseData(4, indexRow).Value
                    vOutput = vInput
                    If Utilities.ProcessAnglePrecision(vInput) Then
                        If Utilities.GetDecimalDegreeAngleByPrecision(vOutput, g_formatAnglePrec) Then
                            gridTraverseData(4, indexRow).Value = vOutput
                        ElseIf Utilities.GetAngleFromString(vInput, validAngle) Then
                            ' Column 4 falls back to a degree string built from the parsed angle
                            ' rather than a bearing.
                            gridTraverseData(4, indexRow).Value = Utilities.RadianAngleToDegreeString(validAngle, g_formatAnglePrec)
                        End If
                    End If

                    indexRow += 1
                Next
            Catch
            End Try

            'Reset rotation, rotation 1, rotation 2 
            Try
                Dim vInput As String
                Dim vOutput As String

                ' Step 2 visits only columns 2 and 4, the rotation 1 and rotation 2 cells, and
                ' formats them as bearings like column 1 of the leg grid.
                For Index As Integer = 2 To 4 Step 2
                    vInput = ScaleRotateDataGridView(Index, 0).Value
                    vOutput = vInput
                    If Utilities.ProcessAnglePrecision(vInput) Then
                        If Utilities.GetDecimalDegreeAngleByPrecision(vOutput, g_formatAnglePrec) Then
                            ScaleRotateDataGridView(Index, 0).Value = vOutput
                        ElseIf Utilities.GetAngleFromString(vInput, validAngle) Then
                            vInput = Converter.AngleToString(validAngle, AngularUnitFormat.SurveyorUnits, g_formatAnglePrec)
                            ScaleRotateDataGridView(Index, 0).Value = Utilities.ClearBearingFormat(vInput)
                        End If
                    End If
                Next
            Catch
            End Try

        End If
    End Sub

    Private Sub CheckButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CheckButton.Click
        Try
            ' A report window that was closed is disposed, so a new one is created. An open one is
            ' brought to the front instead.
            If g_reportForm.IsDisposed Then
                g_reportForm = New TraverseReports
                g_reportForm.Show()
            Else
                g_reportForm.Show()
                g_reportForm.BringToFront()
            End If

            g_reportForm.gTraverse = g_Traverse

            Dim str As String

            Dim htmlString As String = ""
            htmlString = htmlString & "<html><head><title>" & My.Settings.ReportTitle & "</title></head><body>"
            htmlString = htmlString & "<h1>" & My.Settings.ReportTitle & "</h1>"

            Dim textString As String = ""
            textString = textString & My.Settings.ReportTitle & vbNewLine

            Dim selectedSection As String()
            ' ReportSections is a comma list of codes 1 to 5. The list order sets the section
            ' order, a repeated code repeats its section, and unknown codes are ignored.
            selectedSection = Split(My.Settings.ReportSections, ",")

            Dim sectionText As String = ""

            For Each str In selectedSection
                Select Case str
                    Case "1"
                        ' Each Print method returns its HTML and places the same section as plain
                        ' text in sectionText, which is then appended to the text report.
                        htmlString = htmlString & g_Traverse.PrintClosureReport(sectionText)
                        textString = textString & sectionText
                    Case "2"
                        htmlString = htmlString & g_Traverse.PrintPointInformation(sectionText)
                        textString = textString & sectionText
                    Case "3"
                        htmlString = htmlString & g_Traverse.PrintRawValues(sectionText)
                        textString = textString & sectionText
                    Case "4"
                        htmlString = htmlString & g_Traverse.PrintRecordData(sectionText, False)
                        textString = textString & sectionText
                    Case "5"
                        ' Section 5 runs the adjustment chosen in the drop-down on g_Traverse
                        ' before printing, so it changes the traverse state that any sections
                        ' listed after it report.
                        g_Traverse.Adjust(AdjustementDropDownList.SelectedItem)
                        htmlString = htmlString & g_Traverse.PrintAdjustmentReport(sectionText)
                        textString = textString & sectionText
                End Select

            Next
            'This identifies the end of report
            htmlString = htmlString & "</body></html>"
            ' The HTML is assigned only after the closing tags are added, so the browser receives
            ' one complete page.
            g_reportForm.WebBrowser1.DocumentText = htmlString

            g_reportForm.SetTxtOutput(textString)

        Catch
            Utilities.PrintError("Error CheckButton_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the adjustment choices while keeping the previous selection where the new list
    ''' allows it. An ioption other than 0, 1 or 2 leaves the list unchanged.
    ''' </summary>
    Private Sub fillTraverseList(Optional ByVal ioption As Integer = 0)

        ' ioption can be:
        ' 0 - no constraint on number of legs
        ' 1 - exactly 3 legs
        ' 2 - more than 3 legs
        Dim lastSelectionIndex As Integer = 0

        If AdjustementDropDownList.Items.Count > 0 Then
            ' With an empty list the remembered index stays 0. A list with no selection yields -1,
            ' which is restored as no selection.
            lastSelectionIndex = AdjustementDropDownList.SelectedIndex
        End If

        Select Case ioption
            Case 0 ' no constraint
                AdjustementDropDownList.Items.Clear()
                AdjustementDropDownList.Items.Add(My.Resources.AECCTRT_STR_NO_ADJUSTMENT)
                AdjustementDropDownList.Items.Add(My.Resources.AECCTRT_STR_COMPASS_RULE)
                AdjustementDropDownList.Items.Add(My.Resources.AECCTRT_STR_TRANSIT_RULE)
                AdjustementDropDownList.Items.Add(My.Resources.AECCTRT_STR_CRANDALL_RULE)
                AdjustementDropDownList.Items.Add(My.Resources.AECCTRT_STR_ROTATE_AND_SCALE_TO_KNOWN_LINE)
                AdjustementDropDownList.SelectedIndex = lastSelectionIndex
                AdjustementDropDownList.Enabled = True
            Case 1
                AdjustementDropDownList.Items.Clear()
                ' With exactly three legs, only the single "Calculate Unknowns" choice is offered,
                ' and the list is disabled so it cannot be changed.
                AdjustementDropDownList.Items.Add("Calculate Unknowns")
                AdjustementDropDownList.SelectedIndex = 0
                AdjustementDropDownList.Enabled = False
            Case 2
                AdjustementDropDownList.Items.Clear()
                AdjustementDropDownList.Items.Add(My.Resources.AECCTRT_STR_NO_ADJUSTMENT)
                AdjustementDropDownList.Items.Add(My.Resources.AECCTRT_STR_COMPASS_RULE)
                AdjustementDropDownList.Items.Add(My.Resources.AECCTRT_STR_TRANSIT_RULE)
                AdjustementDropDownList.Items.Add(My.Resources.AECCTRT_STR_CRANDALL_RULE)
                ' This list lacks the rotate-and-scale entry at index 4, so a previous selection
                ' of index 4 falls back to index 0.
                If lastSelectionIndex < 4 Then
                    AdjustementDropDownList.SelectedIndex = lastSelectionIndex
                Else
                    AdjustementDropDownList.SelectedIndex = 0
                End If
                AdjustementDropDownList.Enabled = True
        End Select

    End Sub

End Class
