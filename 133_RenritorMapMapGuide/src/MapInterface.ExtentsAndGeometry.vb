' Reads the current map view, lets the user digitize or select on a MapGuide web viewer, reads
' stored point and line geometries, and zooms the viewer. The interactive calls all follow one
' pattern. JavaScript queued with Application.Web.AddJavaScriptCode finds the viewer frame through
' the session id and calls a viewer function tagged with an Interaction's Guid. Interaction.Run
' then waits for the reply, and a reply containing KeyPressing_Esc counts as a cancel. Coordinates
' crossing between the viewer and the caller pass through CsTransformation before they are used.
' Server-side map state is reached through mSiteConnection only after
' OpenSiteConnection(mSessionID) has returned True.
Imports OSGeo.MapGuide
Imports System.Globalization

Imports Renritor.Data
Imports Renritor.Data.Units
Imports Renritor.Forms
Imports Renritor.Forms.Web
Imports Renritor.Forms.WebClient
Imports Renritor.Forms.Tools
Imports Renritor.Data.Tools.DBConnection
Imports Renritor.Map
Imports Renritor.Graphic
Imports Tbg = Renritor.Graphic

Imports Renritor.Map.MapGuide.My.Resources
Imports System.Text
Imports Renritor.CoordinateSystem
Imports Renritor.CoordinateSystem.API


Partial Public Class MapInterface

    Inherits Renritor.Map.MapInterface
    Implements IMap

#Region "Members"

#End Region

#Region "GetDrawingExtrems"

    ''' <summary>
    ''' Returns the current view as {minX, minY, maxX, maxY} after coordinate conversion. It returns
    ''' Nothing if the handle has no connection, the user cancels, the site connection fails, or the
    ''' transformation is invalid or fails.
    ''' </summary>
    Public Overrides Function GetDrawingExtrems(ByVal connectionHandle As Integer) As Double()

        Dim connection As TBConnection
        Dim extrems As Double()
        Dim envelope As MgEnvelope


        'convert handle to connection
        connection = GetTBConnection(connectionHandle)

        'no connection?
        If connection Is Nothing Then

            Return Nothing

        End If

        Dim resourceService As MgResourceService = Nothing
        Dim currentMap As MgMap = Nothing
        Dim minY As Double, maxY As Double

        Dim minX As Double, maxX As Double

        extrems = Nothing

        envelope = Nothing


        ' Four fixed slots in the order minX, minY, maxX, maxY, filled only after a successful
        ' transformation.
        extrems = New Double(3) {}

        Try
            ' For the DWF viewer the view is asked from the browser. Every other viewer type reads
            ' it from the server-side MgMap for this session.
            If Application.Web.WebViewerType = WebViewerType.WebViewerDWF Then
                Dim javaScriptCodeStream As New Stream()
                Dim info As New Interaction()
                javaScriptCodeStream.AppendFormatLine("var MainWindow=window.open('','Main{0}');", Application.SessionId)
                javaScriptCodeStream.AppendLine("var MapWindow=MainWindow.frames[1];")
                javaScriptCodeStream.AppendLine("if (MapWindow.getViewerStatus(0))")
                javaScriptCodeStream.AppendLine("{")
                javaScriptCodeStream.AppendFormatLine("  MapWindow.TB_MGMapName='{0}';", MapName.ToString())
                ' The reply is "centreX|centreY|width|height". Until the box is built below,
                ' minX/minY therefore hold the centre and maxX/maxY hold the view size, not
                ' corners.
                javaScriptCodeStream.AppendLine("  var digiInfo=MapWindow.GetCenter().X+'|'+MapWindow.GetCenter().Y+'|'+MapWindow.GetMapWidth()+'|'+MapWindow.GetMapHeight();")
                javaScriptCodeStream.AppendFormatLine("  MapWindow.FireIndirect('{0}',digiInfo);", info.Guid)
                javaScriptCodeStream.AppendLine("}")
                Application.Web.AddJavaScriptCode(javaScriptCodeStream.ToString())
                ' A failed Run or Esc returns Nothing. Val always reads a period as the decimal
                ' separator and gives 0 for text that does not start with a number.
                If info.Run() AndAlso Not info.Value().Contains("KeyPressing_Esc") Then
                    Dim infos As String() = Split(info.Value(), "|")
                    minX = Val(infos(0))
                    minY = Val(infos(1))
                    maxX = Val(infos(2))
                    maxY = Val(infos(3))
                Else
                    Return Nothing
                End If
            Else
                If Not OpenSiteConnection(mSessionID) Then
                    Return Nothing
                End If

                resourceService = CType(mSiteConnection.CreateService(MgServiceType.ResourceService), MgResourceService)

                currentMap = New MgMap()
                currentMap.Open(resourceService, MapName)

                Dim scale As Double = currentMap.GetViewScale()
                Dim width As Double = currentMap.GetDisplayWidth()
                Dim height As Double = currentMap.GetDisplayHeight()
                ' Pixels divided by dpi give inches, and dividing by 39.37007874015748 inches per
                ' metre gives metres on screen; the view scale then turns that into ground size.
                ' Example: scale 1000, 800 px, 96 dpi gives 1000*800/(39.37*96) ≈ 211.67.
                Dim convertValue As Double = 1 / (39.37007874015748 * currentMap.GetDisplayDpi())

                maxX = scale * width * convertValue
                maxY = scale * height * convertValue

                ' The view centre goes into minX/minY, matching the layout of the DWF reply.
                Dim coord As MgCoordinate = currentMap.GetViewCenter().GetCoordinate()
                minX = coord.GetX()
                minY = coord.GetY()

            End If

            ' The box is centre ± half size. Example: centre X 5000 with width 211.67 gives X from
            ' 4894.17 to 5105.83.
            Dim dx As Double = maxX / 2
            Dim dy As Double = maxY / 2


            Dim area As New BoundingCube(minX - dx, minY - dy, minX + dx, minY + dy)


            ' The code reads area back after Handle returns True, so the converted bounds are
            ' expected in area itself.
            Using transformation As New CsTransformation(Me, connection, False, True)

                ' The context text includes the source system name, so it can only be built when a
                ' Transformation object exists.
                If Not transformation.Transformation Is Nothing Then

                    transformation.Context = Me.GetResourceStringForBounds(My.Resources.msgConvertingExtremsFailed, New String() {transformation.Transformation.From.Name}, area)

                End If

                If transformation.Valid Then

                    If transformation.Handle(area, False) Then

                        extrems(0) = area.MinX
                        extrems(1) = area.MinY
                        extrems(2) = area.MaxX
                        extrems(3) = area.MaxY

                        Return extrems

                    End If

                End If

            End Using

        Catch exp As System.Exception
            ' The exception is rethrown to the caller; the Finally block still disposes the
            ' resource service first.
            GetDrawingExtrems = Nothing
            Throw exp
        Finally
            If Not resourceService Is Nothing Then resourceService.Dispose()
            If Not envelope Is Nothing Then envelope.Dispose()
        End Try

        ' Reached when the transformation is not valid or Handle returns False.
        Return Nothing

    End Function

#End Region

    ''' <summary>
    ''' Lets the user digitize a polygon in the viewer, parses the reply into a Polygon and converts
    ''' it through CsTransformation. It returns Nothing on a missing connection, cancel, site or
    ''' parse failure, or a failed conversion.
    ''' </summary>
    Public Overrides Function GetPolygon(ByVal connectionHandle As Integer, ByVal prompt As String) As Tbg.Polygon

        'convert handle to connection

        Dim connection As TBConnection = GetTBConnection(connectionHandle)

        'no connection?
        If connection Is Nothing Then

            Return Nothing

        End If

        Dim resultPolygon As Polygon = Nothing

        Dim script As New Stream()
        Dim info As New Interaction()

        'in case we want to use an interactive interface
        script.AppendLine("var MainWindow=window.open('','Main" & Application.SessionId & "');")
        script.AppendLine("var MapWindow=MainWindow.frames[1];")
        script.AppendLine("if (MapWindow.getViewerStatus(0))")
        script.AppendLine("{")
        script.AppendLine("  MapWindow.focus();")
        script.AppendLine("  MapWindow.TB_MGSessionId='" & mSessionID.ToString() & "';")
        script.AppendLine("  MapWindow.TB_MGMapName='" & MapName.ToString() & "';")
        ' Boolean.ToString gives "True"/"False", so it is lowercased to form a JavaScript literal.
        ' The radius uses the invariant culture so the decimal separator is always a period.
        script.AppendFormatLine("MapWindow.TB_MapSnapEnabled={0};", snapEnableWhileDigitizing.ToString().ToLower())
        script.AppendFormatLine("MapWindow.TB_MapSnapRadius={0};", mSnapRadius.ToString(CultureInfo.InvariantCulture))
        script.AppendLine("  MapWindow.TB_DigitizePolygon('" & info.Guid & "');")
        script.AppendLine("}")

        Application.Web.AddJavaScriptCode(script.ToString())


        ' Output prompt
        WriteMessage(prompt)

        ' Run waits until the viewer fires back with the Guid. An Esc reply skips straight to
        ' Return Nothing.
        If info.Run() AndAlso Not info.Value().Contains("KeyPressing_Esc") Then

            ' The parser is built on mSiteConnection, so the site connection must be open before
            ' parsing.
            If Not OpenSiteConnection(mSessionID) Then

                Return Nothing

            End If

            Dim parser As DigitizationResultParser = New DigitizationResultParser(MapName, mSiteConnection, Application)

            ' An unparsable reply shows a message and returns Nothing rather than a partial
            ' polygon.
            If parser.Parse(info.Value()) = False Then
                Application.MessageBox(My.Resources.MapInterfaceErrorInDigitiz)
                Return Nothing
            End If

            Dim digitizedPolygon As Polygon = Nothing

            ' The parser's text form is what EnCodePolygon turns into a Polygon; Nothing from it
            ' skips conversion and Nothing is returned.
            Dim digitize As String = parser.ToString()

            'digitized polygon:
            digitizedPolygon = Renritor.Forms.Tools.EnCodePolygon(digitize)

            If Not digitizedPolygon Is Nothing Then

                'convert to external coordinate system
                Using transformation As New CsTransformation(Me, connection, False, True)

                    ' The bounds are taken before conversion, so the context describes the
                    ' digitized input.
                    transformation.Context = Me.GetResourceStringForBounds(My.Resources.msgConvertingPolygonGeometryFailed, digitizedPolygon.Bounds)

                    If transformation.Valid Then

                        ' resultPolygon is set only when Handle succeeds; otherwise it stays
                        ' Nothing for the return below.
                        If transformation.Handle(digitizedPolygon, False) Then

                            'handled
                            resultPolygon = digitizedPolygon
                        End If

                    End If

                End Using

            End If

            Return resultPolygon

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Lets the user drag a rectangle in the viewer and returns it as a closed, axis-aligned
    ''' Polygon in converted coordinates. Both prompts are shown joined as one message.
    ''' </summary>
    Public Overrides Function GetRectangle(ByVal connectionHandle As Integer, ByVal firstPrompt As String, ByVal secondPrompt As String) As Tbg.Polygon

        'convert handle to connection
        Dim connection As TBConnection = GetTBConnection(connectionHandle)

        'no connection?
        If connection Is Nothing Then

            Return Nothing

        End If

        Dim script As New Stream()
        Dim info As New Interaction()

        'in case we want to use an interactive interface

        script.AppendLine("var MainWindow=window.open('','Main" & Application.SessionId & "');")
        script.AppendLine("var MapWindow=MainWindow.frames[1];")
        script.AppendLine("if (MapWindow.getViewerStatus(0))")
        script.AppendLine("{")
        script.AppendLine("  MapWindow.focus();")
        script.AppendLine("  MapWindow.TB_MGSessionId='" & mSessionID.ToString() & "';")
        script.AppendLine("  MapWindow.TB_MGMapName='" & MapName.ToString() & "';")
        script.AppendFormatLine("MapWindow.TB_MapSnapEnabled={0};", snapEnableWhileDigitizing.ToString().ToLower())
        script.AppendFormatLine("MapWindow.TB_MapSnapRadius={0};", mSnapRadius.ToString(CultureInfo.InvariantCulture))
        script.AppendLine("  MapWindow.TB_DigitizeRect('" & info.Guid & "');")
        script.AppendLine("}")

        Application.Web.AddJavaScriptCode(script.ToString())

        ' Output prompt
        WriteMessage(firstPrompt & secondPrompt)
        ' Stays Nothing on cancel, a non-finite coordinate or a failed conversion, and that is
        ' what the function returns.
        Dim resultPolygon As Polygon = Nothing
        If info.Run() AndAlso Not info.Value().Contains("KeyPressing_Esc") Then
            If Not OpenSiteConnection(mSessionID) Then

                Return Nothing

            End If

            Dim parser As New DigitizationResultParser(MapName, mSiteConnection, Application)

            If parser.Parse(info.Value()) = False Then
                Application.MessageBox(My.Resources.MapInterfaceErrorInDigitiz)
                Return Nothing
            End If

            Dim line As LineString = Nothing


            Dim digitize As String = parser.ToString()

            'digitized Rectangle:
            line = Renritor.Forms.Tools.EnCodeLineString(digitize)


            If Not line Is Nothing Then

                ' Extreme seeds ensure the first point sets all four bounds.
                Dim minX As Double = Double.MaxValue
                Dim minY As Double = Double.MaxValue
                Dim maxX As Double = Double.MinValue
                Dim maxY As Double = Double.MinValue

                For Each p As LinePoint In line

                    Dim x As Double = p.X
                    Dim y As Double = p.Y

                    ' check for special
                    If Double.IsNaN(x) Or Double.IsInfinity(x) Or Double.IsNaN(y) Or _
                        Double.IsInfinity(y) Then

                        ' A single NaN or infinite coordinate aborts the whole rectangle.
                        Return Nothing

                    End If

                    If x < minX Then minX = x
                    If y < minY Then minY = y
                    If x > maxX Then maxX = x
                    If y > maxY Then maxY = y

                Next

                ' Corners from the bounds. Example: digitized points (5,2) and (1,7) give p0
                ' (1,2), p1 (5,2), p2 (1,7), p3 (5,7).
                Dim p0 As New LinePoint(minX, minY, 0)
                Dim p1 As New LinePoint(maxX, minY, 0)
                Dim p2 As New LinePoint(minX, maxY, 0)
                Dim p3 As New LinePoint(maxX, maxY, 0)

                ' The order p0, p1, p3, p2 walks the perimeter; p2 before p3 would cross the
                ' diagonals. Repeating p0 closes the ring.
                Dim res As New LineString()
                res.Add(p0)
                res.Add(p1)
                res.Add(p3)
                res.Add(p2)
                res.Add(p0)


                'convert to external coordinate system
                Using transformation As New CsTransformation(Me, connection, False, True)

                    transformation.Context = Me.GetResourceStringForBounds(My.Resources.msgConvertingRectangleGeometryFailed, res.Bounds)

                    If transformation.Valid Then

                        If transformation.Handle(res, False) Then

                            ' The ring becomes a Polygon only after a successful conversion.
                            resultPolygon = New Polygon(res)

                        End If

                    End If

                End Using

            End If

        End If
        Return resultPolygon

    End Function

    ''' <summary>
    ''' Starts a feature selection in the viewer and turns the reply into feature ids and table ids
    ''' through SelectionToFid. Both ByRef arrays are cleared first, so on every False path the
    ''' caller gets Nothing unless SelectionToFid has set them.
    ''' </summary>
    Public Overrides Function Update(ByVal connectionHandle As Integer, ByVal prompt As String, ByRef arrFIDs As Long(), ByRef arrTabIDs As Long()) As Boolean
        arrFIDs = Nothing
        arrTabIDs = Nothing

        Dim lstFIDs As New List(Of Long)
        Dim lstTabIDs As New List(Of Long)

        Dim resourceService As MgResourceService = Nothing

        Try
            ' Check resources
            ApplyResources()

            Dim info As New Interaction()

            ' When no interaction is available, control leaves the Try and the function ends with
            ' the default Boolean, False.
            If info.IsAvailable() Then
                Dim script As New StringBuilder()


                script.AppendLine("var MainWindow=window.open('','Main" & Application.SessionId & "');")
                script.AppendLine("var MapWindow=MainWindow.frames[1];")
                script.AppendLine("if (MapWindow.getViewerStatus(0))")
                script.AppendLine("{")
                script.AppendLine("  MapWindow.TB_MGMapName='" & MapName.ToString() & "';")
                script.AppendLine("  MapWindow.TB_ChooseFeatureMode=false;")
                script.AppendLine("  MapWindow.TB_StartSelection('" & info.Guid & "');")
                script.AppendLine("}")

                Application.Web.AddJavaScriptCode(script.ToString())

                ' Output prompt
                WriteMessage(prompt)

                If info.Run() Then

                    Dim selection As String = info.Value()

                    ' Esc cancels the selection and returns False without calling SelectionToFid.
                    If selection.Contains("KeyPressing_Esc") Then Return False

                    ' A Return key press is passed on as an empty selection, and SelectionToFid
                    ' decides the outcome.
                    If selection.Contains("KeyPressing_Return") Then selection = String.Empty

                    ' A one-element table id array is passed in; SelectionToFid supplies arrFIDs
                    ' and arrTabIDs through ByRef.
                    Dim tableIDs As Integer() = New Integer(0) {}

                    If Me.SelectionToFid(selection, arrFIDs, tableIDs, arrTabIDs) Then
                        Return True
                    Else
                        Return False

                    End If

                End If

                Return False

            End If

        Catch ex As System.Exception
            ' Show error message
            Dim str As String = String.Format(My.Resources.MapInterfaceErrorInMapInterfaceExecuteUpdate, ex.ToString())
            ' ex.ToString is used, so the message shows the exception type and stack trace, not
            ' only its text.
            Application.MessageBox(str)

            Return False

        Finally
            If Not resourceService Is Nothing Then
                resourceService.Dispose()
                resourceService = Nothing
            End If

        End Try


    End Function

#Region "Get Geometry"

    ''' <summary>
    ''' Fills arrX, arrY, arrZ and arrOri, index for index with arrFIDs, from stored point features
    ''' and their orientation attribute. Entries whose feature is not a Point, or that are not
    ''' reached, keep the value 0.
    ''' </summary>
    Public Overrides Sub GetPointGeometries(ByVal connectionHandle As Integer, ByVal arrFIDs As Long(), ByRef arrX As Double(), ByRef arrY As Double(), ByRef arrZ As Double(), ByRef arrOri As Double())

        Try

            ' Sizing the outputs to the input keeps index i paired with arrFIDs(i). An empty
            ' arrFIDs gives empty arrays.
            ReDim arrX(0 To arrFIDs.Length - 1)

            ReDim arrY(0 To arrFIDs.Length - 1)

            ReDim arrZ(0 To arrFIDs.Length - 1)

            ReDim arrOri(0 To arrFIDs.Length - 1)

            'convert handle to connection
            Dim connection As TBConnection = GetTBConnection(connectionHandle)

            If connection Is Nothing Then

                ' Without a connection the arrays are returned already sized but all zero.
                Exit Sub

            End If

            Dim arrGeoFIDs() As Long = New Long(0 To arrFIDs.Length) {}

            For i As Integer = 0 To arrFIDs.Length - 1

                Dim theFID As Long = arrFIDs(i)

                Dim lstFids As New List(Of Long)

                lstFids.Add(theFID)

                Dim pPC As FeatureClass = Nothing

                pPC = connection.FeatureClasses.GetFeatureClassWithFID(theFID)

                ' A FID without a feature class ends the whole loop, so that entry and every later
                ' one stay 0.
                If pPC Is Nothing Then Exit Sub

                Dim pInfo As Feature = pPC.GetFeature(theFID)

                Dim pGeometry As Geometry
                ' -1 marks "no orientation read". arrOri is written only for values greater than
                ' -1, so a missing or DBNull attribute leaves 0.
                Dim dOri As Double = -1

                If pInfo IsNot Nothing Then

                    ' The attribute name comes from sOrientation; a DBNull value is treated as
                    ' absent.
                    Dim attOri As Attribute = pInfo.Attributes(sOrientation)

                    If Not attOri Is Nothing AndAlso Not attOri.IsDBNull Then

                        dOri = attOri.ValueDouble

                    End If

                End If
                pGeometry = pInfo.Geometry

                ' Only Point geometries are copied; any other type leaves the entry's coordinates
                ' at 0.
                If TypeOf pGeometry Is Point Then

                    Dim pPoint As Point = CType(pGeometry, Point)

                    arrX.SetValue(pPoint.X, i)

                    arrY.SetValue(pPoint.Y, i)

                    arrZ.SetValue(pPoint.Z, i)

                    If dOri > -1 Then

                        arrOri.SetValue(dOri, i)

                    End If

                End If

            Next

        Catch exp As System.Exception
            ' Errors are shown to the user instead of thrown, and entries filled before the error
            ' are kept.
            Application.MessageBox(exp.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Returns the stored geometry of one FID when it is a LineString. It returns Nothing for a
    ''' missing connection or feature class, for other supported types, and after an unsupported
    ''' type's error has been shown.
    ''' </summary>
    Public Overrides Function GetLSGeometry(ByVal connectionHandle As Integer, ByVal FID As Long, ByVal noDimensions As Integer) As Renritor.Graphic.Geometry
        Dim LSGeometry As Geometry = Nothing

        Try
            Dim connection As TBConnection = GetTBConnection(connectionHandle)

            'no connection?
            If connection Is Nothing Then

                Return Nothing

            End If

            Dim pPC As FeatureClass = Nothing

            pPC = connection.FeatureClasses.GetFeatureClassWithFID(FID)
            If pPC Is Nothing Then

                Return Nothing

            End If

            Dim lstFids As New List(Of Long)

            lstFids.Add(FID)
            Dim inputGeometry As Geometry
            Dim ordinateList As New List(Of Double)
            Dim interpretaionList As New List(Of Short)

            Dim pInfo As Feature = pPC.GetFeature(FID)
            inputGeometry = pInfo.Geometry

            ' Nothing, multi-geometries and points throw NotSupportedException. The Catch below
            ' shows the message, and the function then returns Nothing.
            If inputGeometry Is Nothing OrElse TypeOf inputGeometry Is MultiLineString OrElse TypeOf inputGeometry Is MultiPolygon OrElse TypeOf inputGeometry Is Point OrElse TypeOf inputGeometry Is MultiPoint Then
                Throw New NotSupportedException(My.Resources.MapInterfaceTheGeometryTypeIsNotSuppor)
            Else
                ' A type that passes the check but is not a LineString, such as a Polygon, falls
                ' through to Return Nothing.
                If TypeOf inputGeometry Is LineString Then
                    LSGeometry = inputGeometry
                    Return LSGeometry
                End If
            End If

            Return Nothing

        Catch exp As System.Exception
            Application.MessageBox(exp.Message)
        End Try

        Return LSGeometry

    End Function

    ''' <summary>
    ''' Appends each point of line to ordinateList as X, Y and, when noDimensions exceeds 2, Z. It
    ''' also appends one interpretation code per point to interpretaionList. Both lists are only
    ''' added to, so one call can follow another to build a multi-ring result.
    ''' </summary>
    Private Sub FillOrdinatesAndInterpretation(ByRef line As LineString, ByRef ordinateList As List(Of Double), ByRef interpretaionList As List(Of Short), ByVal noDimensions As Integer, ByVal isHole As Boolean)

        Dim isFirst As Boolean = True

        For Each p As LinePoint In line

            ordinateList.Add(p.X)
            ordinateList.Add(p.Y)
            ' Example: three points with noDimensions 3 add 9 ordinates and 3 codes; with 2 they
            ' add 6 ordinates and 3 codes.
            If noDimensions > 2 Then
                ordinateList.Add(p.Z)
            End If

            Dim interpretation As Short = 0
            ' Only the first point of a hole ring uses the codes 10 (Line) and 11 (End). Every
            ' other point uses 0 and 1. Other interpretations stay 0 unless they are set below.
            If isFirst AndAlso isHole Then

                If p.Interpretation = Interpretations.Line Then
                    interpretation = 10
                ElseIf p.Interpretation = Interpretations.End Then
                    interpretation = 11
                End If

            Else

                If p.Interpretation = Interpretations.Line Then
                    interpretation = 0
                ElseIf p.Interpretation = Interpretations.End Then
                    interpretation = 1
                End If

            End If

            isFirst = False

            ' Arc codes are applied after the line/end choice, so ArcBegin gives 2 and Arc gives 3
            ' even on the first point of a hole.
            If p.Interpretation = Interpretations.ArcBegin Then
                interpretation = 2
            ElseIf p.Interpretation = Interpretations.Arc Then
                interpretation = 3
            End If

            interpretaionList.Add(interpretation)

        Next

    End Sub

#End Region

    ''' <summary>
    ''' Same selection flow as Update, except that it checks the connection first and treats an
    ''' empty reply as no selection. FIDs and table ids come back through SelectionToFid.
    ''' </summary>
    Public Overrides Function [Select](ByVal connectionHandle As Integer, ByVal prompt As String, ByRef arrFIDs As Long(), ByRef arrTabIDs As Long()) As Boolean

        Dim lstFids = New List(Of Long)
        Dim lstTabIDs = New List(Of Long)
        arrFIDs = Nothing
        arrTabIDs = Nothing

        ' Convert handle to connection
        Dim connection As TBConnection = GetTBConnection(connectionHandle)
        ' Check if connection exists
        If connection Is Nothing Then
            Return False
        End If

        Dim resourceService As MgResourceService = Nothing
        Try
            ' Check resources
            ApplyResources()

            Dim info As New Interaction()
            If info.IsAvailable() Then
                Dim script As New StringBuilder()
                script.AppendLine("var MainWindow=window.open('','Main" & Application.SessionId & "');")
                script.AppendLine("var MapWindow=MainWindow.frames[1];")
                script.AppendLine("if (MapWindow.getViewerStatus(0))")
                script.AppendLine("{")
                script.AppendLine("  MapWindow.TB_MGMapName='" & MapName.ToString() & "';")
                script.AppendLine("  MapWindow.TB_ChooseFeatureMode=false;")
                script.AppendLine("  MapWindow.TB_StartSelection('" & info.Guid & "');")
                script.AppendLine("}")
                Application.Web.AddJavaScriptCode(script.ToString())

                ' Output prompt
                WriteMessage(prompt)

                ' Get selection
                If info.Run() AndAlso Not info.Value().Contains("KeyPressing_Esc") Then

                    ' The reply is trimmed, so a whitespace-only reply also returns False before
                    ' the Return key check.
                    Dim selection As String = info.Value().Trim()

                    If String.IsNullOrEmpty(selection) Then
                        Return False
                    End If

                    ' A Return key press becomes an empty selection handed to SelectionToFid,
                    ' unlike a blank reply, which returns False.
                    If selection.Contains("KeyPressing_Return") Then selection = String.Empty
                    Dim tableIDs As Integer() = New Integer(0) {}
                    If Me.SelectionToFid(selection, arrFIDs, tableIDs, arrTabIDs) Then
                        Return True
                    Else
                        Return False
                    End If

                End If

                Return False

            End If

        Catch exp As System.Exception
            ' Show error message
            Application.MessageBox(exp.Message)
            Return False
        Finally
            If Not resourceService Is Nothing Then
                resourceService.Dispose()
                resourceService = Nothing
            End If
        End Try


    End Function

    ''' <summary>
    ''' Centres the viewer on a box given in the caller's coordinates and picks a scale so that the
    ''' whole box is visible. Nothing happens on a missing connection, a failed transformation or a
    ''' failed site connection.
    ''' </summary>
    Public Overrides Sub ZoomGoTo(ByVal connectionHandle As Integer, ByVal minX As Double, ByVal minY As Double, _
                                  ByVal maxX As Double, ByVal maxY As Double)

        'convert handle to connection
        Dim connection As TBConnection = GetTBConnection(connectionHandle)

        'no connection?
        If connection Is Nothing Then
            Exit Sub
        End If

        Dim javaScriptCodeStream As New Stream()

        ' Swapping corners lets the caller pass them in any order; the span maths below assumes
        ' min ≤ max.
        If minX > maxX Then
            Dim tmp As Double = minX
            minX = maxX
            maxX = tmp
        End If
        If minY > maxY Then
            Dim tmp As Double = minY
            minY = maxY
            maxY = tmp
        End If

        Try
            Using transformation As New CsTransformation(Me, connection, True, True)

                ' The context is built from the normalized but not yet converted values.
                transformation.Context = Me.GetResourceStringForBounds( _
                                                                        My.Resources.msgConvertingZoomFailed, _
                                                                        minX, minY, maxX, maxY)

                If transformation.Valid AndAlso transformation.Handle(minX, minY, maxX, maxY) Then

                    ' Centre and spans use the values after Handle returned True. Example: box
                    ' (100,200)-(300,260) gives centre (200,230) and spans 200 by 60.
                    Dim X As Double = minX + ((maxX - minX) / 2)
                    Dim Y As Double = minY + ((maxY - minY) / 2)
                    Dim spanX As Double = maxX - minX
                    Dim spanY As Double = maxY - minY
                    Dim scale As Double

                    ' A zero-size box, a single point, gets a 30 by 30 span so that the scale is
                    ' not zero.
                    If spanX = 0 And spanY = 0 Then
                        spanX = 30
                        spanY = 30
                    End If
                    javaScriptCodeStream.AppendFormatLine("var MainWindow=window.open('','Main{0}');", Application.SessionId)
                    javaScriptCodeStream.AppendLine("var MapWindow=MainWindow.frames[1];")
                    javaScriptCodeStream.AppendLine("if (MapWindow.getViewerStatus(0))")
                    javaScriptCodeStream.AppendLine("{")
                    javaScriptCodeStream.AppendFormatLine("MapWindow.TB_MGMapName='{0}';", MapName.ToString())
                    '   Bug 32867: 20120712 Scale for Safe Web Client

                    Dim culture As CultureInfo = CultureInfo.InvariantCulture

                    ' For DWF the scale is computed in the browser from the live viewer size. The
                    ' larger of newW/mcsW and newH/mcsH wins so both sides fit. Example: view
                    ' 200x100 at scale 1000 and box 400x100 give ratios 2 and 1, so the scale is
                    ' 2000.
                    If Application.Web.WebViewerType = WebViewerType.WebViewerDWF Then
                        javaScriptCodeStream.AppendLine(vbTab & "var mcsW=MapWindow.GetMapWidth();")
                        javaScriptCodeStream.AppendLine(vbTab & "var mcsH=MapWindow.GetMapHeight();")
                        javaScriptCodeStream.AppendLine(vbTab & "var curScale=MapWindow.GetScale();")

                        javaScriptCodeStream.AppendFormatLine(vbTab & "var newW = {0};", (spanX).ToString(culture))
                        javaScriptCodeStream.AppendFormatLine(vbTab & "var newH = {0};", (spanY).ToString(culture))

                        javaScriptCodeStream.AppendLine(vbTab & "var scale=0;" _
                                                        & "if((newW/mcsW)>=(newH/mcsH))" _
                                                        & "scale=curScale*newW/mcsW;" _
                                                        & "else scale=curScale*newH/mcsH;")
                    Else
                        Dim resourceService As MgResourceService = Nothing
                        Dim currentMap As MgMap = Nothing


                        ' Exit Sub here leaves the Using block, so the transformation is still
                        ' disposed.
                        If Not OpenSiteConnection(mSessionID) Then
                            Exit Sub
                        End If

                        resourceService = CType(mSiteConnection.CreateService(MgServiceType.ResourceService), MgResourceService)

                        currentMap = New MgMap()
                        currentMap.Open(resourceService, MapName)

                        Dim mapScale As Double = currentMap.GetViewScale()
                        Dim width As Double = currentMap.GetDisplayWidth()
                        Dim height As Double = currentMap.GetDisplayHeight()
                        ' Same pixel-to-ground conversion as in GetDrawingExtrems, giving the
                        ' current view's ground width and height.
                        Dim convrtValue As Double = 1 / (39.37007874015748 * currentMap.GetDisplayDpi())

                        Dim corWidth As Double = mapScale * width * convrtValue
                        Dim corHeight As Double = mapScale * height * convrtValue


                        ' Example: mapScale 1000, corWidth 211.67 and corHeight 158.75 with spans
                        ' 100 by 200 give ratios 0.47 and 1.26. The height wins, so the scale is
                        ' 1000*200/158.75 ≈ 1259.8.
                        scale = mapScale * spanX / corWidth

                        If (spanY / corHeight) > (spanX / corWidth) Then

                            scale = mapScale * spanY / corHeight

                        End If


                        javaScriptCodeStream.AppendFormatLine(vbTab & "var scale={0};", (scale).ToString(culture))

                    End If

                    ' Both branches define a JavaScript variable named scale, and the call below
                    ' refers to it by that name, not by the server-side value.
                    javaScriptCodeStream.AppendLine(vbTab & "var refresh=true;")
                    ' The centre uses the invariant culture so JavaScript always receives a period
                    ' as the decimal separator.
                    javaScriptCodeStream.AppendFormatLine("  MapWindow.TB_ZoomToView({0},{1},scale,refresh);", X.ToString(culture), Y.ToString(culture))
                    javaScriptCodeStream.AppendLine("}")

                    Application.Web.AddJavaScriptCode(javaScriptCodeStream.ToString())

                End If

            End Using
        Catch exp As System.Exception
            ' Errors are reported to the user, and the viewer call is queued only if every step
            ' before it succeeded.
            Application.MsgBox(exp.Message)
        End Try

    End Sub

End Class
