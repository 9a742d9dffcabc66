' Reads a fixed-column PXY point file chosen in the form and adds each parsed line to the drawing
' as a point, filed in a point group named after its description. Points whose names step by 0.1,
' 0.01 or 0.001 form a numbered run. Points added while a description string is open join it when
' their description matches the string's first point. Each finished run or string with at least
' two vertices becomes a feature line, built from a temporary 3D polyline and given a style and
' layer named by its description. Run shows the form modally, the file button fills the path box,
' and OK drives the whole import in one handler whose flags carry state from line to line.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.IO
Imports System.Text
Imports System.Data.Common
Imports system.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Threading.Thread

Partial Friend Class PXYImportForm_FeatureLines
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shows the form as an AutoCAD modal dialog and disposes it when the dialog closes.
    ''' </summary>
    Public Shared Sub Run()
        Using form As New PXYImportForm_FeatureLines
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(form)
        End Using
    End Sub

    Private Sub ButtonOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButtonOK.Click
        ' Every failing statement is skipped rather than thrown, so a bad line or COM call does
        ' not stop the import; the coordinate check further down reads Err, which this mode sets.
        On Error Resume Next
        If FileNameEdit.Text = "" Then Exit Sub

        Dim oStreamReader As StreamReader
        Dim aeccLandApp As Autodesk.AECC.Interop.Land.AeccDatabase
        Dim oAeccPointGroups As Autodesk.AECC.Interop.Land.AeccPointGroups
        Dim oAeccPointGroup As Autodesk.AECC.Interop.Land.AeccPointGroup
        Dim oAeccPoints As Autodesk.AECC.Interop.Land.AeccPoints
        Dim oAeccPoint As Autodesk.AECC.Interop.Land.AeccPoint
        Dim bLandDesktopInternationalization As Boolean
        Dim oLayers As Autodesk.AutoCAD.Interop.Common.QuadatorLayers
        Dim oLayer As Autodesk.AutoCAD.Interop.Common.QuadatorLayer
        Dim sNewPointDesc As String
        Dim bNewLine As Boolean
        Dim colVertexs As Collection
        Dim bCreatePolyLine As Boolean
        
        ' A missing file is reported and the form stays open so another file can be chosen.
        If Not File.Exists(FileNameEdit.Text) Then
            MessageBox.Show(Me, "File not found: " & FileNameEdit.Text, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Me.Hide()

        ' The Land COM database is bound to the active drawing, and points, groups, sites, styles,
        ' layers and model space all come from it.
        aeccLandApp = New Autodesk.AECC.Interop.Land.AeccDatabase
        aeccLandApp.Init(HostApplicationServices.WorkingDatabase.QuadatorDatabase)
        ' Comparing the text "1.1" with the number 1.1 converts the text under the current
        ' culture, so the flag is True when a period reads as the decimal separator; it then
        ' selects period-based parsing of coordinates and point names, and otherwise comma-based
        ' parsing.
        bLandDesktopInternationalization = "1.1" = 1.1

        'Get the PointGroups collection in the current AeccDatabase.
        oAeccPointGroups = aeccLandApp.PointGroups
        'Get the Points collection in the current AeccDatabaser.        
        oAeccPoints = aeccLandApp.Points

        oStreamReader = New StreamReader(FileNameEdit.Text, System.Text.Encoding.Default)
        oStreamReader.ReadLine() 'La lectura de la primera linea no la hacemos pq es una en blanco
        oStreamReader.ReadLine() 'La lectura de la primera linea no la hacemos pq es una en blanco
        
        sNewPointDesc = ""
        oLayers = aeccLandApp.Layers
        colVertexs = New Collection
        Dim colVertexs0 As New Collection
        Dim dDeltaH As Double
        
        Dim bEndOfString, bSkipPoint As Boolean
        Dim iCont As Integer
        Dim iIndex As Short
        Dim arrPoints() As Double
        Dim dPoint As Double
        Dim bExist As Boolean
        Dim A3dPolyline As Autodesk.AutoCAD.Interop.Common.Quadator3DPolyline
        Dim dCoord(0 To 2) As Double
        Dim aeccFeatureLines As Autodesk.AECC.Interop.Land.AeccLandFeatureLines
        Dim aeccFeatureLineStyles As Autodesk.AECC.Interop.Land.AeccFeatureLineStyles
        Dim aeccFeatureLineStyle As Autodesk.AECC.Interop.Land.AeccFeatureLineStyle
        Dim aeccSites As Autodesk.AECC.Interop.Land.AeccSites
        Dim aeccFeatureLine As Autodesk.AECC.Interop.Land.AeccLandFeatureLine

        Dim sPointName As String
        Dim sDesc As String = ""
        Dim sRunDesc As String = ""
        Dim sFL As String

        aeccFeatureLineStyles = aeccLandApp.FeatureLineStyles
        aeccSites = aeccLandApp.Sites

        ' Feature lines go into the first site, or into a new site named newSite when the drawing
        ' has none.
        If aeccSites.Count = 0 Then
            aeccFeatureLines = aeccSites.Add("newSite").FeatureLines
        Else
            aeccFeatureLines = aeccSites.Item(0).FeatureLines
        End If

        ' bNewLine True means no description string is open, and bCreatePolyLine True means a
        ' numbered run is open; both start closed.
        bNewLine = True
        bCreatePolyLine = False
        bEndOfString = False
        bSkipPoint = False
        Dim numPts As Integer

        ' Peek returns -1 at end of file, which ends the loop once no run or string is open.
        While oStreamReader.Peek() > 0 Or bCreatePolyLine Or Not bNewLine
            Dim readLine As String = oStreamReader.ReadLine()
            ' After the last line, the open run ends and a -10 line closes the open string.
            If readLine Is Nothing Then readLine = "-10" : bEndOfString = bCreatePolyLine : bCreatePolyLine = False
            Dim dVertex As Double

            ' Each line passes through this block once, or twice when it ends a run: the run is
            ' drawn after the first pass, and the block repeats with the same line so that this
            ' line can open the next run and join the description string.
            Do
                ' Commas before the last character become periods, so a decimal comma in the file
                ' is read the same way as a period in the steps below.
                For iIndex = 1 To Len(readLine) - 1
                    If Mid(readLine, iIndex, 1) = "," Then
                        Mid(readLine, iIndex, 1) = "."
                    End If

                Next

                If Trim(readLine) = "-10" Then
                    sFL = "-1"
                Else
                    ' Fixed columns: name 1-10, Y 11-26, X 27-38, elevation 40-50, description
                    ' 51-60 and flag 60-62, so the field at column 11 is stored in dCoord(1).
                    sPointName = Trim(Strings.Left(readLine, 10))
                    ' Clearing first ensures that only a failure in these conversions triggers the
                    ' skip below.
                    Err.Clear()
                    If bLandDesktopInternationalization = True Then
                        dCoord(1) = CDbl(Trim(Mid(readLine, 11, 16)))
                        dCoord(0) = CDbl(Trim(Mid(readLine, 27, 12)))
                        dCoord(2) = CDbl(Trim(Mid(readLine, 40, 11)))
                    Else
                        ' When the period is not the decimal separator, periods are turned into
                        ' commas before conversion.
                        dCoord(1) = CDbl(DeleteStartAndEndSpaces(Mid(readLine, 11, 16)))
                        dCoord(0) = CDbl(DeleteStartAndEndSpaces(Mid(readLine, 27, 12)))
                        dCoord(2) = CDbl(DeleteStartAndEndSpaces(Mid(readLine, 40, 11)))
                    End If
                    ' A line whose coordinates do not read is reported and adds no point.
                    If Err.Number <> 0 Then MessageBox.Show(Me, "Invalid coordinates, line skipped: " & readLine, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error) : Continue While

                    sDesc = Trim(Mid(readLine, 51, 10))
                    sFL = Trim(Mid(readLine, 60, 3))

                    ' bSkipPoint is set only after a run is drawn, so the repeated pass of the
                    ' same line does not add its point a second time.
                    If bSkipPoint = False Then
                        oAeccPoint = oAeccPoints.Add(dCoord)
                        oAeccPoint.Name = sPointName
                        oAeccPoint.RawDescription = sDesc
                    Else
                        bSkipPoint = False
                    End If

                    ' Names get the same separator swap as coordinates, so the separator search
                    ' and the numeric conversions below read them in the current culture.
                    If bLandDesktopInternationalization = False Then
                        sPointName = Replace(sPointName, ".", ",")
                    End If

                    'si existe coordenada redondo
                    If bLandDesktopInternationalization = True Then
                        iIndex = InStr(sPointName, ".")
                    Else
                        iIndex = InStr(sPointName, ",")
                    End If
                    ' A name with a decimal separator opens a run when none is open; its numeric
                    ' value and description are kept for the step test and for the later style and
                    ' layer lookup.
                    If iIndex <> 0 And bCreatePolyLine = False Then
                        bCreatePolyLine = True
                        dPoint = sPointName
                        sRunDesc = sDesc
                        colVertexs.Clear()

                        colVertexs.Add(dCoord(0))
                        colVertexs.Add(dCoord(1))
                        colVertexs.Add(dCoord(2))
                    ElseIf iIndex <> 0 And bCreatePolyLine = True Then 'si existe el punto y existe el relleno de puntos               
                        ' The step from the previous name decides the run: after 12.1, the name
                        ' 12.2 gives 0.1 and joins, while 12.5 gives 0.4 and ends the run, which
                        ' is drawn before this line is passed again.
                        dDeltaH = CDbl(sPointName) - dPoint
                        dPoint = sPointName 
                        'si la coordenada actual es mayor en un decimo o un centesimo o un milesimo, guarda
                        'el punto con el relleno de puntos
                        If (Math.Abs(dDeltaH - 0.1) < 0.00001) _
                            Or (Math.Abs(dDeltaH - 0.01) < 0.00001) _
                            Or (Math.Abs(dDeltaH - 0.001) < 0.00001) Then

                            colVertexs.Add(dCoord(0))
                            colVertexs.Add(dCoord(1))
                            colVertexs.Add(dCoord(2))
                        Else
                            bEndOfString = True
                            bCreatePolyLine = False
                        End If
                    ElseIf iIndex = 0 And bCreatePolyLine = True Then
                        bEndOfString = True
                        bCreatePolyLine = False
                    End If

                    ' The description names a point group, which is looked up by linear scan and
                    ' added when missing.
                    numPts = oAeccPointGroups.Count
                    If numPts = 0 Then
                        oAeccPointGroups.Add(sDesc)
                    Else
                        bExist = False
                        For iCont = 0 To numPts - 1
                            oAeccPointGroup = oAeccPointGroups.Item(iCont)
                            If oAeccPointGroup.Name = sDesc Then
                                bExist = True
                                Exit For
                            End If
                        Next
                        If bExist = False Then
                            oAeccPointGroups.Add(sDesc)
                        End If
                    End If

                    ' The group's raw-description filter is set to the group's own name, written
                    ' only when it differs, before Update is called.
                    If oAeccPointGroups.Item(sDesc).QueryBuilder.IncludeRawDescriptions <> sDesc Then
                        oAeccPointGroups.Item(sDesc).QueryBuilder.IncludeRawDescriptions = sDesc
                    End If
                    oAeccPointGroups.Item(sDesc).Update()
                End If


                If Trim(readLine) = "-10" Or bEndOfString = True Then
                    ' A -10 line holds no point, and a line read twice joins on its second pass.
                ElseIf bNewLine = True Then
                    ' With no string open, this point starts one, and its description becomes the
                    ' one that later points must match.
                    colVertexs0.Clear()
                    bNewLine = False
                    sNewPointDesc = sDesc
                    colVertexs0.Add(dCoord(0))
                    colVertexs0.Add(dCoord(1))
                    colVertexs0.Add(dCoord(2))
                Else 
                    ' A point with a different description is not added; the open string keeps its
                    ' vertices and its description.
                    If sNewPointDesc <> sDesc Then
                        sFL = "-10"
                    Else
                        colVertexs0.Add(dCoord(0))
                        colVertexs0.Add(dCoord(1))
                        colVertexs0.Add(dCoord(2))
                    End If

                End If

                'Check to see if we have reached the end of a string.
                If bEndOfString = True Then
                    ' The run's flat X,Y,Z list becomes the array for Add3DPoly; UBound above 2
                    ' requires at least two vertices, since one vertex gives UBound 2 and two
                    ' vertices give 5.
                    ReDim arrPoints(0 To colVertexs.Count - 1)
                    iIndex = 0
                    For Each dVertex In colVertexs
                        arrPoints(iIndex) = dVertex
                        iIndex = iIndex + 1
                    Next
                    If UBound(arrPoints) > 2 Then
                        'Create the AutoCAD generic polyline.
                        A3dPolyline = aeccLandApp.ModelSpace.Add3DPoly(arrPoints)
                        'Create the FeatureLine from the 3dPolyline.
                        numPts = aeccFeatureLineStyles.Count
                                         
                        ' A feature line style named after the run's first description is used
                        ' when one exists, otherwise Standard.
                        If numPts = 0 Then
                            aeccFeatureLine = aeccFeatureLines.AddFromPolyline(A3dPolyline.ObjectID, "Standard")
                        Else
                            bExist = False
                            For iCont = 0 To numPts - 1
                                aeccFeatureLineStyle = aeccFeatureLineStyles(iCont)
                                If aeccFeatureLineStyle.Name = sRunDesc Then
                                    bExist = True
                                    Exit For
                                End If
                            Next
                            If bExist = True Then
                                aeccFeatureLine = aeccFeatureLines.AddFromPolyline(A3dPolyline.ObjectID, sRunDesc)
                            Else
                                aeccFeatureLine = aeccFeatureLines.AddFromPolyline(A3dPolyline.ObjectID, "Standard")
                            End If
                        End If

                        ' The layer named after the run's first description is created only if no
                        ' layer has that name yet.
                        numPts = oLayers.Count
                        If numPts = 0 Then
                            oLayers.Add(sRunDesc)
                        Else
                            bExist = False
                            For iCont = 0 To numPts - 1
                                oLayer = oLayers.Item(iCont)
                                If oLayer.Name = sRunDesc Then
                                    bExist = True
                                    Exit For
                                End If
                            Next
                            If bExist = False Then
                                oLayers.Add(sRunDesc)
                            End If
                        End If

                        ' Looking the layer up by name after the add step gives the feature line a
                        ' layer that is present in the drawing.
                        oLayer = oLayers.Item(sRunDesc)
                        aeccFeatureLine.Layer = oLayer.Name

                        'Erase the temporary AutoCAD polyline.
                        A3dPolyline.Delete()
                    End If
                    
                    ' bSkipPoint guards the repeated pass, and staying in the Do loop sends the
                    ' same line through again with the run closed.
                    bEndOfString = False
                    bSkipPoint = True
                Else
                    Exit Do
                End If
            Loop

            ' Only a flag of -1, read from the flag columns or set for a -10 line, draws the open
            ' description string, using its first description for style and layer in the same way
            ' as a run.
            If sFL = "-1" Then
                ReDim arrPoints(0 To colVertexs0.Count - 1)
                iIndex = 0
                For Each dVertex In colVertexs0
                    arrPoints(iIndex) = dVertex
                    iIndex = iIndex + 1
                Next
                If UBound(arrPoints) > 2 Then
                    'Create the AutoCAD generic polyline.
                    A3dPolyline = aeccLandApp.ModelSpace.Add3DPoly(arrPoints)
                    'Create the FeatureLine from the 3dPolyline.
                    numPts = aeccFeatureLineStyles.Count

                    If numPts = 0 Then
                        aeccFeatureLine = aeccFeatureLines.AddFromPolyline(A3dPolyline.ObjectID, "Standard")
                    Else
                        bExist = False
                        For iCont = 0 To numPts - 1
                            aeccFeatureLineStyle = aeccFeatureLineStyles(iCont)
                            If aeccFeatureLineStyle.Name = sNewPointDesc Then
                                bExist = True
                                Exit For
                            End If
                        Next
                        If bExist = True Then
                            aeccFeatureLine = aeccFeatureLines.AddFromPolyline(A3dPolyline.ObjectID, sNewPointDesc)
                        Else
                            aeccFeatureLine = aeccFeatureLines.AddFromPolyline(A3dPolyline.ObjectID, "Standard")
                        End If
                    End If

                    numPts = oLayers.Count
                    If numPts = 0 Then
                        oLayers.Add(sNewPointDesc)
                    Else
                        bExist = False
                        For iCont = 0 To numPts - 1
                            oLayer = oLayers.Item(iCont)
                            If oLayer.Name = sNewPointDesc Then
                                bExist = True
                                Exit For
                            End If
                        Next
                        If bExist = False Then
                            oLayers.Add(sNewPointDesc)
                        End If
                    End If

                    oLayer = oLayers.Item(sNewPointDesc)
                    aeccFeatureLine.Layer = oLayer.Name
                    ' Unlike the run branch, this branch calls Update on the string's feature line
                    ' and then refreshes the screen.
                    aeccFeatureLine.Update()

                    'Erase the temporary AutoCAD polyline.
                    A3dPolyline.Delete()
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.UpdateScreen()
                End If
                ' The next point read starts a fresh description string; a closing line before it
                ' finds no vertices left to draw.
                bNewLine = True
                colVertexs0.Clear()
            End If
        End While

        oStreamReader.Close()

    End Sub

    ''' <summary>
    ''' Trims the text and turns each period into a comma, so " 1234.56 " becomes "1234,56"; the
    ''' argument is always a Mid result here, so the ByRef change reaches no caller variable.
    ''' </summary>
    Private Function DeleteStartAndEndSpaces(ByRef text As String) As String
        text = Replace(text, ".", "*")
        text = Trim(text)
        text = Replace(text, "*", ",")
        DeleteStartAndEndSpaces = text
    End Function

    ''' <summary>
    ''' Hiding the form ends the modal dialog opened by Run, whose Using block then disposes it.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButtonCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Limits the dialog to .pxy files and copies the chosen path into the box that OK reads; on
    ''' cancel, FileName keeps its earlier value, which is empty if nothing was picked, and OK then
    ''' does nothing.
    ''' </summary>
    Private Sub FileSelectionButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FileSelectionButton.Click
        OpenFileDialog1.Filter = "PXY files (*.pxy)|*.pxy"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.ShowDialog()
        FileNameEdit.Text = OpenFileDialog1.FileName.ToString()
    End Sub
End Class
