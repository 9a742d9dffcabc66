' Holds one side of a coordinate-geometry traverse as editor-grid text, parses it into an angle
' type, a radian angle and a length, and places the side end to end after the previous side in the
' host Traverse. The SetRaw methods parse only changed text and mark or clear error cells in the
' host dialog. Calculate joins the previous leg's end point and outgoing direction with this leg's
' angle to get dDirection and ePt. Draw then shows the side as transient lines with an arrowhead
' and may move vertices of a selected polyline. The Print methods and FileOut turn the same values
' into HTML rows, padded text and comma-separated records.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface

Public Class TraverseLeg
  ''' <summary>
  ''' One-based side number. Grid cells for this leg are addressed by row iSide − 1, and side 1
  ''' starts at the host's POB while every later side starts where the leg at cLegs(iSide − 1) ends.
  ''' </summary>
  Public iSide As Integer

  ''' <summary>
  ''' The trailing numbers match the grid columns this class marks errors on: angle problems go to
  ''' column 1 and distance problems to column 2.
  ''' </summary>
  Public sCode As String = "" '0
  Public sRawAngle As String = "" '1
  Public sRawDistance As String = "" '2
  Public sRawRadius As String = " "
  Public sRawDelta As String = " "
  Public sDesc As String = " "
  ''' <summary>
  ''' Written out as 0 or 1 by FileOut.
  ''' </summary>
  Public bHoldSide As Boolean = False
  ''' <summary>
  ''' Set by ProcessDistance; it holds the sentinel -99999.9 while the distance is unknown, which is
  ''' why Draw skips legs with bUnknownD.
  ''' </summary>
  Public dLength As Double = 0
  ''' <summary>
  ''' Absolute direction in radians. Calculate rotates the vector (dLength, 0, 0) by it about Z, so
  ''' 0 points along +X and positive values turn counterclockwise.
  ''' </summary>
  Public dDirection As Double = 0
  Public eSideType As SideType = SideType.eLine

  ''' <summary>
  ''' bUnknownD follows distance text starting with U; bUnknownA follows angle text starting with U
  ''' or the localized U prefix. Draw skips such legs and PrintCABD brackets their values.
  ''' </summary>
  Public bUnknownD As Boolean = False
  Public bUnknownA As Boolean = False

  ''' <summary>
  ''' Set by SetAngle: for a deflection entry it is the entered angle, for a bearing the course
  ''' angle that would give the same direction.
  ''' </summary>
  Protected dDeflectionAngle As Double = 0
  ''' <summary>
  ''' Parsed angle in radians from GetAngleFromString, read by SetAngle according to eAngleType.
  ''' </summary>
  Protected dAngle As Double = 0
  ''' <summary>
  ''' World XY plane, used by PrintAdjustedLeg to measure the adjusted leg's angle on the same
  ''' counterclockwise-from-X scale as dDirection.
  ''' </summary>
  Protected xyz As Plane = New Plane(New Point3d(0, 0, 0), Vector3d.ZAxis)
  ''' <summary>
  ''' sPt and ePt are the computed ends before any m3 transform; sPtA and ePtA are adjusted ends
  ''' that DrawAdjusted1, DrawAdjusted2 and PrintAdjustedLeg read as they stand.
  ''' </summary>
  Public sPt As Point3d, ePt As Point3d
  Public sPtA As Point3d, ePtA As Point3d
  Public vecA As Vector3d, deltaVec As Vector3d

  Protected vec As Vector3d
  Protected eAngleType As AngleType

  ''' <summary>
  ''' Transient graphics owned by this leg: the leg line, two arrowhead barbs and two lines for
  ''' adjusted solutions. ic is passed as the viewport list to every transient-manager call.
  ''' </summary>
  Public oLine As Line
  Protected oArrow1 As Line
  Protected oArrow2 As Line
  Public oLineAdjusted1 As Line
  Protected oLineAdjusted2 As Line
  Protected gHost As Traverse
  Protected ic As IntegerCollection

  Public Sub New(ByVal i As Integer, ByVal code As String, ByVal rawAngle As String, _
                 ByVal rawDistance As String, ByVal rawRadius As String, _
                  ByVal rawDelta As String, ByVal description As String, ByVal holdSide As Boolean, _
                  ByRef host As Traverse)

    Dim tm As TransientManager

    Try


      ' The host must be set first, because SetRawAngle and SetRawDistance report errors through
      ' gHost.g_Dialog.
      gHost = host

      iSide = i
      sCode = code

      ' Parses the angle text, setting eAngleType, the unknown flag and dAngle; for side 1 a
      ' non-bearing entry already raises a message box here.
      SetRawAngle(rawAngle)

      SetRawDistance(rawDistance)
      sRawRadius = rawRadius
      sRawDelta = rawDelta
      sDesc = description
      bHoldSide = holdSide


      ' Codes are compared with localized resource strings; a code matching none leaves eSideType
      ' at its eLine default.
      Select Case code
        Case My.Resources.AECCTRT_STR_LINE
          eSideType = SideType.eLine
        Case My.Resources.AECCTRT_STR_TANGENT_CURVE
          eSideType = SideType.eTangentCurve
        Case My.Resources.AECCTRT_STR_CHORD_CURVE
          eSideType = SideType.eChordCurve
        Case My.Resources.AECCTRT_STR_RADIAL_CURVE
          eSideType = SideType.eRadialCurve
        Case My.Resources.AECCTRT_STR_SIDE_SHOT
          eSideType = SideType.eSideShot
      End Select

      tm = TransientManager.CurrentTransientManager
      ic = New IntegerCollection

      ' Registering the drawables now matters because Draw only calls UpdateTransient, which
      ' changes drawables the manager already holds. The lines have no geometry until Draw runs.
      oLine = New Line
      gHost.g_tm.AddTransient(oLine.Drawable, TransientDrawingMode.DirectTopmost, 0, ic)
      oLine.LineWeight = LineWeight.LineWeight035

      oArrow1 = New Line
      oArrow1.LineWeight = LineWeight.LineWeight035
      gHost.g_tm.AddTransient(oArrow1.Drawable, TransientDrawingMode.DirectTopmost, 0, ic)
      oArrow2 = New Line
      oArrow2.LineWeight = LineWeight.LineWeight035
      gHost.g_tm.AddTransient(oArrow2.Drawable, TransientDrawingMode.DirectTopmost, 0, ic)

      oLineAdjusted1 = New Line
      oLineAdjusted1.LineWeight = LineWeight.LineWeight035
      oLineAdjusted1.ColorIndex = My.Settings.TempGraphicsSolution1
      gHost.g_tm.AddTransient(oLineAdjusted1.Drawable, TransientDrawingMode.DirectTopmost, 0, ic)

      ' The second adjusted line is not registered here; DrawAdjusted2 adds it when a second
      ' solution is shown.
      oLineAdjusted2 = New Line
      oLineAdjusted2.LineWeight = LineWeight.LineWeight035
      oLineAdjusted2.ColorIndex = My.Settings.TempGraphicsSolution2

    Catch ex As Exception
      ' Errors are reported and swallowed, so a leg can come back with only some of its fields and
      ' graphics set.
      PrintError("new leg")
    End Try

  End Sub

  Public Function Length() As Double
    Return dLength
  End Function

  ''' <summary>
  ''' Places the leg: it starts where the previous leg ends (the POB for side 1), takes its
  ''' direction from its angle and the previous direction, and runs dLength along it.
  ''' </summary>
  Public Overridable Sub Calculate()
    Try
      Dim lastAng As Double = 0
      Dim bLastAngleUnknown As Boolean = False
      ' StartFromLastLeg must run first, since SetAngle needs the previous leg's outgoing
      ' direction and unknown flag. Legs have to be calculated in side order, because sPt is read
      ' from the previous leg's ePt.
      StartFromLastLeg(lastAng, bLastAngleUnknown)
      SetAngle(lastAng, bLastAngleUnknown)
      ' Example: dLength 100 and dDirection π/2 give vec (0, 100, 0), so ePt is sPt moved 100
      ' units along +Y.
      vec = New Vector3d(dLength, 0, 0).RotateBy(dDirection, Vector3d.ZAxis)
      ePt = sPt + vec
      Draw()
    Catch
      PrintError("error Calculate " + iSide.ToString)
    End Try
  End Sub

  ''' <summary>
  ''' sPt becomes the end of the previous leg, lastAng its outgoing direction (a curve's end
  ''' tangent), bLastAngleUnknown whether its direction is still unknown.
  ''' </summary>
  Protected Sub StartFromLastLeg(ByRef lastAng As Double, ByRef bLastAngleUnknown As Boolean)
    sPt = gHost.pPOB.pt
    If iSide > 1 Then
      ' The previous leg is taken from cLegs at index iSide − 1 and must be a TraverseLeg or a
      ' subclass.
      Dim lastLeg As TraverseLeg = DirectCast(gHost.cLegs(iSide - 1), TraverseLeg)
      sPt = lastLeg.ePt
      lastAng = lastLeg.dDirection
      ' For a curve the outgoing direction is the tangent at the curve's end, not its dDirection.
      If TypeOf lastLeg Is TraverseLegCurve Then lastAng = CType(lastLeg, TraverseLegCurve).endDirection
      bLastAngleUnknown = lastLeg.bUnknownA
    End If
  End Sub

  Public Function Vector() As Vector3d
    Return vec
  End Function

  Public Sub SetRawAngle(ByVal str As String)

    Try

      ' Unchanged text returns at once, so neither the parsed values nor the cell's error mark are
      ' refreshed.
      If sRawAngle = str Then Exit Sub
      sRawAngle = str


      ' Invalid text stops here with dAngle unchanged; SetAngleType has already marked the cell.
      If Not SetAngleType() Then Exit Sub


      ' An unknown angle keeps bUnknownA True from SetAngleType and leaves dAngle as it was. Any
      ' other type clears the flag before parsing, so it stays False even if ProcessAngle then
      ' rejects the text.
      If eAngleType <> AngleType.eUnknown Then
        bUnknownA = False
        If Not ProcessAngle() Then
          Exit Sub
        End If
      End If


    Catch

    End Try

  End Sub

  Public Sub SetRawDistance(ByVal str As String)

    Try
      If sRawDistance = str Then Exit Sub
      sRawDistance = str
      ' Fills dLength and bUnknownD and marks or clears the distance cell; any exception is
      ' dropped by the empty Catch.
      ProcessDistance()
    Catch

    End Try

  End Sub

  ''' <summary>
  ''' Only stores the text; nothing in this class parses radius or delta.
  ''' </summary>
  Public Sub SetRawRadius(ByVal str As String)
    If sRawRadius = str Then Exit Sub
    sRawRadius = str
  End Sub

  Public Sub SetRawDelta(ByVal str As String)
    If sRawDelta = str Then Exit Sub
    sRawDelta = str
  End Sub


  ''' <summary>
  ''' bAdj True removes both adjusted-solution lines; otherwise the leg line and its two arrowhead
  ''' barbs are removed.
  ''' </summary>
  Public Overridable Sub EraseGraphics(Optional ByVal bAdj As Boolean = False)

    Try

      If bAdj Then

        gHost.g_tm.EraseTransient(oLineAdjusted1.Drawable, ic)
        gHost.g_tm.EraseTransient(oLineAdjusted2.Drawable, ic)

      Else

        gHost.g_tm.EraseTransient(oLine.Drawable, ic)
        gHost.g_tm.EraseTransient(oArrow1.Drawable, ic)
        gHost.g_tm.EraseTransient(oArrow2.Drawable, ic)

      End If

    Catch
      PrintError("error EraseGraphics")

    End Try
  End Sub

  ''' <summary>
  ''' Removes only the second adjusted line, leaving the first solution visible.
  ''' </summary>
  Public Sub EraseSolution2()
    gHost.g_tm.EraseTransient(oLineAdjusted2.Drawable, ic)
  End Sub


  Public Overridable Sub Draw()

    Try
      ' A leg with an unknown angle or distance has no determined end point, so nothing is
      ' redrawn, the polyline is left alone and the old graphics stay on screen.
      If bUnknownA OrElse bUnknownD Then Exit Sub

      oLine.StartPoint = sPt
      oLine.EndPoint = ePt

      ' The transform goes only on the displayed line; sPt and ePt keep untransformed values. m3
      ' acts on points freshly set above, so it is not applied twice.
      If gHost.bScaleRotate Then oLine.TransformBy(gHost.m3)

      oLine.ColorIndex = My.Settings.TempGraphicsTraverse
      oArrow1.ColorIndex = My.Settings.TempGraphicsTraverse
      oArrow2.ColorIndex = My.Settings.TempGraphicsTraverse
      ' The side the host marks as current is drawn in the highlight colour instead of the
      ' traverse colour.
      If gHost.iCurrentSide = iSide Then
        oLine.ColorIndex = My.Settings.TempGraphicsCurrentSide
        oArrow1.ColorIndex = My.Settings.TempGraphicsCurrentSide
        oArrow2.ColorIndex = My.Settings.TempGraphicsCurrentSide
      End If


      gHost.g_tm.UpdateTransient(oLine.Drawable, ic)

      ' The arrowhead sits at the end point, and adding π makes its barbs point back along the
      ' line.
      DrawArrow(oLine.EndPoint, oLine.Angle + Math.PI)

      ' Only straight sides write to the selected polyline, and only while polyline updating is
      ' switched on.
      If DialogBase.g_bUpdatePolyline = True AndAlso _
        DialogBase.g_oidPolyline <> Nothing AndAlso _
        eSideType = SideType.eLine Then

        Dim oPline As Autodesk.AutoCAD.DatabaseServices.Polyline = Nothing
        Dim oPlineGen As Entity = Nothing
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tmCurrent As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Using tr As Transaction = tmCurrent.StartTransaction()


          Dim nVerts As Integer
          Try
            oPlineGen = tr.GetObject(DialogBase.g_oidPolyline, OpenMode.ForWrite)
            If TypeOf oPlineGen Is Polyline2d Then
              oPline = New Autodesk.AutoCAD.DatabaseServices.Polyline()
              ' Passing True hands the old entity's object id to the new lightweight polyline, so
              ' g_oidPolyline then names the converted entity.
              oPline.ConvertFrom(oPlineGen, True)
              tr.AddNewlyCreatedDBObject(oPline, True)
            ElseIf TypeOf oPlineGen Is Polyline3d Then
              ' A 3D polyline cannot become a lightweight one, so side n moves its vertices n−1
              ' and n in place, keeping their Z.
              For Each vId As ObjectId In DirectCast(oPlineGen, Polyline3d)
                ' nVerts counts vertices in order from 0, so side 3 moves vertices 2 and 3. oPline
                ' stays Nothing on this path, so the 2D update below is skipped.
                If nVerts = iSide - 1 OrElse nVerts = iSide Then
                  Dim v3d As PolylineVertex3d = DirectCast(tr.GetObject(vId, OpenMode.ForWrite), PolylineVertex3d)
                  Dim pt As Point3d = If(nVerts = iSide, Me.oLine.EndPoint, Me.oLine.StartPoint)
                  v3d.Position = New Point3d(pt.X, pt.Y, v3d.Position.Z)
                End If
                nVerts += 1
              Next
            Else
              ' Any other entity is used as a lightweight polyline directly; if it is not one, the
              ' conversion throws, the Catch rethrows it and Draw's outer handler reports it.
              oPline = oPlineGen
            End If

            ' Side n moves vertices n−1 and n, so valid sides run from 1 to the vertex count −1.
            ' The points come from oLine after the m3 transform, and Z is dropped.
            If oPline IsNot Nothing AndAlso iSide > 0 AndAlso iSide < oPline.NumberOfVertices Then
              oPline.SetPointAt(iSide - 1, New Point2d(Me.oLine.StartPoint.X, Me.oLine.StartPoint.Y))
              oPline.SetPointAt(iSide, New Point2d(Me.oLine.EndPoint.X, Me.oLine.EndPoint.Y))

            End If

          Catch
            ' Rethrowing skips Commit, so the Using block disposes the transaction uncommitted and
            ' none of its changes are kept.
            Throw

          End Try
          tr.Commit()
          tr.Dispose()

        End Using

      End If

    Catch
      PrintError("error Draw" + iSide.ToString)

    End Try

  End Sub


  Public Sub DrawArrow(ByVal pt As Point3d, ByVal dir As Double)


    Try


      oArrow1.StartPoint = pt
      oArrow2.StartPoint = pt

      ' VIEWSIZE is the height of the current view in drawing units, so the arrowhead keeps about
      ' the same screen size at any zoom.
      Dim sz As Double = Application.GetSystemVariable("VIEWSIZE")

      ' Example: VIEWSIZE 500 gives sz 5, so each barb starts as the vector (10, ±5), about 11.2
      ' units long.
      sz *= 0.01

      Dim v As New Vector3d(sz * 2, sz, 0)
      ' Rotating by dir aims the barbs. For a line along +X, dir is π and the barbs become (−10,
      ' ∓5), trailing behind the tip.
      v = v.RotateBy(dir, Vector3d.ZAxis)
      oArrow1.EndPoint = pt + v
      gHost.g_tm.UpdateTransient(oArrow1.Drawable, ic)

      v = New Vector3d(sz * 2, -sz, 0)
      v = v.RotateBy(dir, Vector3d.ZAxis)
      oArrow2.EndPoint = pt + v
      gHost.g_tm.UpdateTransient(oArrow2.Drawable, ic)

    Catch
      PrintError("error DrawArrow" + iSide.ToString)

    End Try


  End Sub


  Public Overridable Sub DrawAdjusted1()

    Try
      ' Erasing and adding again, rather than UpdateTransient, works whether or not the line is
      ' currently registered, for example after EraseGraphics(True).
      gHost.g_tm.EraseTransient(oLineAdjusted1.Drawable, ic)
      oLineAdjusted1.StartPoint = sPtA
      oLineAdjusted1.EndPoint = ePtA
      If gHost.bScaleRotate Then oLineAdjusted1.TransformBy(gHost.m3)
      gHost.g_tm.AddTransient(oLineAdjusted1.Drawable, TransientDrawingMode.DirectTopmost, 0, ic)
    Catch
      PrintError("error DrawAdjusted1 " + iSide.ToString)
    End Try

  End Sub

  Public Overridable Sub DrawAdjusted2(Optional ByVal iColor As Integer = 0)

    Try
      ' Same erase-and-add pattern; the first call registers oLineAdjusted2, which the constructor
      ' does not add. It keeps the colour set in the constructor.
      gHost.g_tm.EraseTransient(oLineAdjusted2.Drawable, ic)
      oLineAdjusted2.StartPoint = sPtA
      oLineAdjusted2.EndPoint = ePtA
      If gHost.bScaleRotate Then oLineAdjusted2.TransformBy(gHost.m3)
      gHost.g_tm.AddTransient(oLineAdjusted2.Drawable, TransientDrawingMode.DirectTopmost, 0, ic)
    Catch
      PrintError("error DrawAdjusted2 " + iSide.ToString)
    End Try


  End Sub

  Public Function SetAngleType() As Boolean

    Try

      ' Numeric text is tested first, so a plain number such as 90 is taken as a course angle.
      If (IsNumeric(sRawAngle)) Then
        eAngleType = AngleType.eCourseAngle
        gHost.g_Dialog.ClearErrorOnCell(1, iSide - 1)
        Return True
      End If

      Dim sUpper As String = UCase(sRawAngle)

      ' Bearing patterns are tested before deflection ones, so text like R45E, which starts with R
      ' but ends with E, counts as a bearing. In a Like pattern # is one digit and a period is
      ' literal, so #..* means a digit followed by two periods.
      If sUpper Like "N*" OrElse sUpper Like "S*" OrElse sUpper Like "#..*" OrElse _
         sUpper Like "*TO*" OrElse sUpper Like "*E" OrElse sUpper Like "*W" OrElse _
         sUpper Like (AeccCoGoEditor.Utilities.sLN + "*") OrElse _
         sUpper Like (AeccCoGoEditor.Utilities.sLS + "*") OrElse _
         sUpper Like ("*" + My.Resources.AECCTRT_STR_TO + "*") OrElse _
         sUpper Like ("*" + AeccCoGoEditor.Utilities.sLE) OrElse _
         sUpper Like ("*" + AeccCoGoEditor.Utilities.sLW) Then

        eAngleType = AngleType.eBearing

      ElseIf sUpper Like "L*" OrElse sUpper Like "R*" OrElse _
             sUpper Like (AeccCoGoEditor.Utilities.sLL + "*") OrElse _
             sUpper Like (AeccCoGoEditor.Utilities.sLR + "*") Then

        eAngleType = AngleType.eDeflectionAngle

      ElseIf sUpper Like "U*" Or sUpper = "U" Or _
             sUpper Like (AeccCoGoEditor.Utilities.sLU + "*") Or _
             sUpper = AeccCoGoEditor.Utilities.sLU Then

        eAngleType = AngleType.eUnknown
        bUnknownA = True

      Else
        ' Text fitting no pattern marks the angle cell and returns False with eAngleType
        ' unchanged.
        gHost.g_Dialog.SetErrorOnCell(1, iSide - 1, My.Resources.AECCTRT_STR_INVALID_ANGLE_DIRECTION_VALUE)
        Return False

      End If

      gHost.g_Dialog.ClearErrorOnCell(1, iSide - 1)
      Return True

    Catch
      ' After an exception the function falls off its end and returns False.
      PrintError("error SetAngleType " + iSide.ToString)

    End Try
  End Function

  Public Function ProcessDistance() As Boolean

    Try

      ' Any distance text starting with U, in either case, makes the distance unknown and stores
      ' the sentinel in dLength.
      If UCase(sRawDistance) Like "U*" Then
        dLength = (-99999.9)
        bUnknownD = True
        gHost.g_Dialog.ClearErrorOnCell(2, iSide - 1)
        Return True
      End If

      If IsNumeric(sRawDistance) Then
        ' The numeric text converts implicitly to Double.
        dLength = sRawDistance
        bUnknownD = False
        gHost.g_Dialog.ClearErrorOnCell(2, iSide - 1)
        Return True
      End If

      ' GetDistance handles other formats and writes the result into dLength through its ByRef
      ' argument.
      If GetDistance(sRawDistance, dLength) Then
        bUnknownD = False
        gHost.g_Dialog.ClearErrorOnCell(2, iSide - 1)
        Return True
      End If

      ' On failure the cell is marked and bUnknownD keeps its previous value.
      gHost.g_Dialog.SetErrorOnCell(2, iSide - 1, My.Resources.AECCTRT_STR_INVALID_DISTANCE_VALUE)

      Return False

    Catch
      PrintError("error process distance")
    End Try

  End Function

  Public Function ProcessAngle() As Boolean


    ' Side 1 has no previous leg to measure from, so only a bearing is accepted for it.
    If iSide = 1 AndAlso Me.eAngleType <> AngleType.eBearing Then
      MsgBox(My.Resources.AECCTRT_STR_ANGLE_CANNOT_BE_SPECIFIED_FOR_FIRST_SIDE + vbCrLf + My.Resources.AECCTRT_STR_ENTER_DIRECTION_AT_ROW1, MsgBoxStyle.Critical, My.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR)
      ' The refused angle is not taken: the side keeps its bearing.
      eAngleType = AngleType.eBearing
      Return False
    End If


    ' GetAngleFromString writes the parsed radians into dAngle; on success the angle cell's error
    ' mark is cleared.
    If GetAngleFromString(sRawAngle, dAngle) Then
      gHost.g_Dialog.ClearErrorOnCell(1, iSide - 1)
      Return True
    Else
      gHost.g_Dialog.SetErrorOnCell(1, iSide - 1, My.Resources.AECCTRT_STR_INVALID_ANGLE_DIRECTION_VALUE)
      Return False
    End If


  End Function

  Public Overridable Sub SetAngle(ByVal lastAng As Double, ByVal bLastAngleUnknown As Boolean)


    Try

      ' An angle type ordered below eBearing would be measured from the previous leg's direction,
      ' which is unknown; after the message dDirection and dDeflectionAngle keep their old values.
      If bLastAngleUnknown AndAlso eAngleType < AngleType.eBearing Then
        MsgBox(My.Resources.AECCTRT_STR_ANGLE_CANNOT_BE_SPECIFIED_AFTER_UNKNOWN + vbCrLf + _
               String.Format(My.Resources.AECCTRT_STR_ENTER_DIRECTION_AT_ROW, iSide), _
                MsgBoxStyle.Critical, My.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR)
        Exit Sub
      End If


      Select Case eAngleType

        Case AngleType.eCourseAngle
          ' Turns clockwise by dAngle from the back direction of the previous leg, lastAng + π.
          ' Example: lastAng 0 with dAngle π/2 gives π/2, and dAngle π gives 0, straight on.
          dDirection = lastAng + Math.PI - dAngle

        Case AngleType.eDeflectionAngle
          ' Adds the angle to the previous direction, so positive values turn counterclockwise:
          ' lastAng 0 with dAngle 0.5 gives 0.5.
          dDirection = lastAng + dAngle
          dDeflectionAngle = dAngle

        Case AngleType.eBearing
          dDirection = dAngle

          If iSide = 1 Then
            dDeflectionAngle = 0
          Else
            ' Stores the angle the course-angle formula above would need for this direction:
            ' lastAng 0 with dDirection π/2 gives π/2, and continuing straight gives π.
            dDeflectionAngle = Math.PI - (dDirection - lastAng)
          End If

      End Select

    Catch
      PrintError("error SetAngle " + iSide.ToString)

    End Try

  End Sub

  Public Function PrintRawLeg(ByRef sTextOut As String) As String

    sTextOut = ""

    ' side print

    Dim ts As String = "<tr>"
    Dim tb() As String

    ' inputOrder is a comma-separated list of codes 1 to 6 choosing which raw fields appear and in
    ' what order. The same loop builds the HTML row and a text line with each field right-aligned
    ' in 24 characters.
    tb = Split(My.Settings.inputOrder, ",")
    For Each s As String In tb
      Select Case s
        Case "1"
          ts &= "<td>" & iSide.ToString()
          sTextOut &= iSide.ToString.PadLeft(24)
        Case "2"
          ts &= "<td>" & sRawAngle.ToString()
          sTextOut &= sRawAngle.ToString.PadLeft(24)
        Case "3"
          ts &= "<td>" & sRawDistance
          sTextOut &= sRawDistance.PadLeft(24)
        Case "4"
          ts &= "<td>" & sRawRadius
          sTextOut &= sRawRadius.PadLeft(24)
        Case "5"
          ts &= "<td>" & sRawDelta
          sTextOut &= sRawDelta.PadLeft(24)
        Case "6"
          ts &= "<td>" & sDesc
          sTextOut &= sDesc.PadLeft(24)
      End Select
      ts &= "</td>"
    Next

    ts &= "</tr>"

    ' Cells with an empty value get a non-breaking space so the table draws them; values holding a
    ' single space are not empty and stay as they are.
    ts = ts.Replace("<td></td>", "<td>&nbsp</td>")

    sTextOut &= vbCrLf
    Return ts

  End Function

  Public Function PrintADD(ByRef sTextOut As String, Optional ByVal bRotated As Boolean = False) As String

    ' angle and direction print
    sTextOut = ""

    Dim sAngle As String = ""
    Dim sDir As String = ""
    Dim dLen As Double = 0
    Dim dBearing As Double = 0

    ' Unrotated output uses the stored angles and dLength; rotated output subtracts the host's
    ' dRotation from both angles and takes the length of vec.
    If Not bRotated Then

      sAngle = RadianAngleToDegreeString(dDeflectionAngle, DialogBase.g_formatAnglePrec)
      sDir = AngleToBearing(dDirection, DialogBase.g_formatDirectionPrec)
      dLen = dLength

    Else

      dBearing = gHost.dRotation
      sAngle = RadianAngleToDegreeString(dDeflectionAngle - dBearing, DialogBase.g_formatAnglePrec)
      sDir = AngleToBearing(dDirection - dBearing, DialogBase.g_formatDirectionPrec)
      dLen = vec.Length

    End If


    Dim ts As String = "<tr>"
    Dim tb() As String

    tb = Split(My.Settings.traverseOrder, ",")

    For Each s As String In tb

      Select Case s
        Case "1"
          ts &= "<td>" & iSide.ToString()
          sTextOut &= iSide.ToString.PadLeft(24)
        Case "2"

          ' dBearing is 0 when not rotated, so this one expression serves both cases.
          Dim tempDir As String = AngleToBearing(dDirection - dBearing, DialogBase.g_iAngle)
          ts &= "<td>" & tempDir
          sTextOut &= tempDir.PadLeft(24)

        Case "3"

          ts &= "<td style=""text-align:right"">"
          Dim tempAngle As String = RadianAngleToDegreeString(dDeflectionAngle - dBearing, DialogBase.g_iAngle)
          ts &= tempAngle
          sTextOut &= tempAngle.PadLeft(24)

        Case "4"

          ts &= "<td style=""text-align:right"">"
          Dim tempDist As String = dLen.ToString(DialogBase.g_sDistFormat)
          ts &= tempDist
          sTextOut &= tempDist.PadLeft(24)

        Case "5"

          ts &= "<td style=""text-align:right"">"
          ' Northing is the Y coordinate and easting the X coordinate of ePt.
          Dim tempNorthing As String = ePt.Y.ToString(DialogBase.g_sCoordFormat)
          ts &= tempNorthing
          sTextOut &= tempNorthing.PadLeft(24)

        Case "6"

          ts &= "<td style=""text-align:right"">"
          Dim tempEasting As String = ePt.X.ToString(DialogBase.g_sCoordFormat)
          ts &= tempEasting
          sTextOut &= tempEasting.PadLeft(24)


      End Select

      ts &= "</td>"

    Next


    ts &= "</tr>"


    sTextOut &= vbCrLf

    Return ts

  End Function

  Public Function PrintCABD() As String

    Dim dAngle As Double = dDeflectionAngle

    Dim sAngle As String = RadianAngleToDegreeString(dAngle, DialogBase.g_formatAnglePrec)
    Dim sDirection As String = AngleToBearing(dDirection, DialogBase.g_formatDirectionPrec)

    ' Fixed-width line: code padded to 3, deflection angle to 13, then direction and distance,
    ' with unknown values shown in square brackets.
    Dim sTextOut As String = sCode.PadRight(3) & sAngle.PadRight(13)

    If bUnknownA Then
      sTextOut &= ("[" & sDirection & "]").PadRight(17)
    Else
      sTextOut &= " " & sDirection.PadRight(17)
    End If


    If bUnknownD Then
      sTextOut &= "[" & dLength.ToString(DialogBase.g_formatDist) & "]" & vbCrLf
    Else
      sTextOut &= dLength.ToString(DialogBase.g_formatDist) & vbCrLf
    End If


    Return sTextOut

  End Function

  Public Function PrintCoordinates(ByVal bRotated As Boolean) As String

    Dim sTextOut As String

    ' Eight blanks of indent, then the northing (Y) padded to 20, then the easting (X).
    sTextOut = "".PadRight(8)


    Dim dValue As Double = ePt.Y

    sTextOut &= dValue.ToString(DialogBase.g_formatCoordXY).PadRight(20)
    dValue = ePt.X
    sTextOut &= dValue.ToString(DialogBase.g_formatCoordXY) & vbCrLf


    Return sTextOut

  End Function

  Public Function PrintAdjustedLeg(ByRef sTextOut As String) As String

    sTextOut = ""

    Dim sBearing As String


    Dim dInverseBrg As Double
    Dim dInverseLen As Double
    Dim dDeltaBrg As Double
    Dim sDeltaBrg As String
    Dim sAdjVal As String

    Dim ts As String = "<tr>"


    Dim tb() As String
    Dim s As String

    ' Inverse of the adjusted leg: its angle on the XY plane and its length are compared with the
    ' computed dDirection and dLength.
    Dim vAdj As Vector3d = sPtA.GetVectorTo(ePtA)
    dInverseBrg = vAdj.AngleOnPlane(xyz)
    sBearing = AngleToBearing(dInverseBrg, DialogBase.g_formatDirectionPrec)
    ' Example: dLength 100 and an adjusted length 100.02 give 0.02; a shortened leg gives a
    ' negative value.
    dInverseLen = vAdj.Length - dLength

    ' Radian difference between the adjusted and computed directions; column 6 prints its absolute
    ' value.
    dDeltaBrg = dInverseBrg - dDirection

    sDeltaBrg = RadianAngleToDegreeString(Math.Abs(dDeltaBrg), 6)
    If dDeltaBrg < 0 Then
      sDeltaBrg = "-" & sDeltaBrg
    End If

    ' adjustmentOrder lists codes 1 to 9 in display order; deltaVec and the adjusted points are
    ' read as they stand.
    tb = Split(My.Settings.adjustmentOrder, ",")

    For Each s In tb

      Select Case s
        Case "1"
          ts &= "<td>" & iSide.ToString()
          sTextOut &= iSide.ToString.PadLeft(24)
        Case "2"
          sAdjVal = AngleToBearing(dInverseBrg, DialogBase.g_iAngle)
          ts &= "<td>" & sAdjVal
          sTextOut &= sAdjVal.PadLeft(24)
        Case "3"
          ts &= "<td style=""text-align:right"">"
          sAdjVal = vAdj.Length.ToString(DialogBase.g_sDistFormat)
          ts &= sAdjVal
          sTextOut &= sAdjVal.PadLeft(24)
        Case "4"
          ts &= "<td style=""text-align:right"">"
          sAdjVal = deltaVec.Y.ToString(DialogBase.g_sCoordFormat)
          ts &= sAdjVal
          sTextOut &= sAdjVal.PadLeft(24)
        Case "5"
          ts &= "<td style=""text-align:right"">"
          sAdjVal = deltaVec.X.ToString(DialogBase.g_sCoordFormat)
          ts &= sAdjVal
          sTextOut &= sAdjVal.PadLeft(24)
        Case "6"
          ts &= "<td style=""text-align:right"">"
          sAdjVal = RadianAngleToDegreeString(Math.Abs(dDeltaBrg), DialogBase.g_iAngle)
          ts &= sAdjVal
          sTextOut &= sAdjVal.PadLeft(24)
        Case "7"
          ts &= "<td style=""text-align:right"">"
          sAdjVal = dInverseLen.ToString(DialogBase.g_sDistFormat)
          ts &= sAdjVal
          sTextOut &= sAdjVal.PadLeft(24)
        Case "8"
          ts &= "<td style=""text-align:right"">"
          sAdjVal = ePtA.Y.ToString(DialogBase.g_sCoordFormat)
          ts &= sAdjVal
          sTextOut &= sAdjVal.PadLeft(24)
        Case "9"
          ts &= "<td style=""text-align:right"">"
          sAdjVal = ePtA.X.ToString(DialogBase.g_sCoordFormat)
          ts &= sAdjVal
          sTextOut &= sAdjVal.PadLeft(24)
      End Select

      ts &= "</td>"

    Next




    ts &= "</tr>"

    sTextOut &= vbCrLf
    Return ts

  End Function


  ''' <summary>
  ''' Maps the side type back to its one-letter resource code for FileOut; an unmatched type gives
  ''' an empty string.
  ''' </summary>
  Private Function TypeToString() As String
    Select Case eSideType
      Case SideType.eLine
        Return My.Resources.AECCTRT_STR_L
      Case SideType.eTangentCurve
        Return My.Resources.AECCTRT_STR_T
      Case SideType.eChordCurve
        Return My.Resources.AECCTRT_STR_C
      Case SideType.eRadialCurve
        Return My.Resources.AECCTRT_STR_R
      Case SideType.eSideShot
        Return My.Resources.AECCTRT_STR_S
      Case Else
        Return ""
    End Select
  End Function

  Public Function FileOut(Optional ByVal isOldStyle As Boolean = False) As String
    Dim strOutput As String
    ' The old layout writes four quoted fields, always with the line code, and its last field
    ' holds the description for lines and side shots or the radius for curves.
    If isOldStyle Then

      'old code made this a string field
      'new code makes it a enum so convert back to string

      strOutput = ""
      strOutput &= """" & My.Resources.AECCTRT_STR_L & ""","
      strOutput &= """" & Me.sRawAngle & ""","
      strOutput &= """" & Me.sRawDistance & ""","

      If Me.eSideType = SideType.eLine OrElse Me.eSideType = SideType.eSideShot Then
        strOutput &= """" & Me.sDesc & """"
      Else
        strOutput &= """" & Me.sRawRadius & """"
      End If

      Return strOutput

    Else

      ' Fields are joined with commas and not quoted. A held side writes its last field as 1,
      ' since CInt(True) is −1 and Math.Abs makes it 1; an unheld side writes 0.
      strOutput = TypeToString() & "," & _
                  Me.sRawAngle & "," & _
                  Me.sRawDistance & "," & _
                  Me.sRawRadius & "," & _
                  Me.sRawDelta & "," & _
                  Me.sDesc & "," & _
                  Math.Abs(CInt(Me.bHoldSide)).ToString

      Return strOutput

    End If

  End Function

End Class
