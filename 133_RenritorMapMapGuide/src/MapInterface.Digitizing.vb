Option Strict Off

Imports OSGeo.MapGuide
Imports MWEnums = OSGeo.MapGuide.MgFeaturePropertyType

Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text
Imports Renritor.Data
Imports Renritor.Data.Tools
Imports Renritor.Collections
Imports Renritor.Config

Imports Renritor.Forms

Imports Renritor.Graphic
Imports Renritor.Map
Imports Renritor.Map.MapGuide.General


Partial Public Class MapInterface
    Inherits Renritor.Map.MapInterface

#Region " Constants & Variables "

#End Region


#Region " Digitize Cogo "

    ''' <summary>
    ''' Gets the orientation relative to the horizontal of a point.
    ''' </summary>
    ''' <param name="connectionHandle">Connection handle of the point.</param>
    ''' <param name="prompt">Prompt of the digitization dialog.</param>
    ''' <param name="dFromX">X-Coordinate of the point.</param>
    ''' <param name="dFromY">Y-Coordinate of the point.</param>
    ''' <param name="orientationGon">The orientation of the point relative to the horizontal in gon.</param>
    ''' <returns>True, if reading point succeeded, False otherwise.</returns>
    Public Overrides Function GetOrientation(ByVal connectionHandle As Integer, ByVal prompt As String, ByVal dFromX As Double, ByVal dFromY As Double, ByVal defaultValue As Renritor.Map.MeasuringUnitOptions.MeasuringUnitDoubleOption, ByRef orientationGon As Double) As Boolean
        ' Connect the Application
        Dim connection As TBConnection = Me.GetTBConnection(connectionHandle)

        ' Without a connection, False is returned before orientationGon is set, so the
        ' caller's value stays unchanged.
        If connection Is Nothing Then
            Return False
        End If

        'The result value
        orientationGon = 0

        ' Declare variables
        Dim resourceService As MgResourceService = Nothing
        Dim featureService As MgFeatureService = Nothing
        Dim map As MgMap = Nothing
        Dim layer As MgLayer = Nothing
        Dim oLayers As MgLayerCollection
        ' The session id is part of the name, so each session gets its own temporary
        ' orientation layer in its session repository.
        Dim layerName As String = "Orientation" & Me.mSessionID & "Point"

        Try
            'Open Connection
            If Not Me.OpenSiteConnection(Me.mSessionID) Then
                Return False
            End If

            ' Create services
            resourceService = CType(Me.mSiteConnection.CreateService(MgServiceType.ResourceService), MgResourceService)
            featureService = CType(Me.mSiteConnection.CreateService(MgServiceType.FeatureService), MgFeatureService)

            ' Get map
            map = New MgMap
            map.Open(resourceService, Me.MapName)

            ' Get Layers
            oLayers = map.GetLayers

            'Feature-Klasse anlegen und dem Dokument zuordnen, falls noch nicht geschehen
            If Not oLayers.Contains(layerName) Then
                layer = Me.CreateOrientationPointLayer(resourceService, featureService, map, layerName)

                If layer IsNot Nothing Then
                    ' Index 0 puts the new layer on top of the draw order, and the map is
                    ' saved so the viewer sees it.
                    oLayers.Insert(0, layer)

                    map.Save(resourceService)
                End If
            Else
                ' Get the layer
                layer = CType(oLayers.GetItem(layerName), MgLayer)
            End If

            If layer Is Nothing Then
                orientationGon = 0
                Return False
            End If

            ' move the layer to 0-Level
            Me.MoveLayerToFirst(oLayers, layer)

            ' We have to transform the point to the coordinate system of the COGO layer
            Using cst As New CsTransformation(Me, connection, True, True)
                cst.Context = Me.GetResourceStringForPoint(My.Resources.msgConvertingPointOriginFailed, dFromX, dFromY)

                If cst.Valid AndAlso cst.Handle(dFromX, dFromY) Then

                    Dim featureCommands As MgFeatureCommandCollection = New MgFeatureCommandCollection
                    Dim properties As MgPropertyCollection = New MgPropertyCollection

                    ' Digitizing methode
                    properties.Add(New MgStringProperty("Text", My.Resources.MapInterfaceFrom))

                    Dim geomFac As MgGeometryFactory = New MgGeometryFactory
                    Dim fromPoint As MgPoint = geomFac.CreatePoint(geomFac.CreateCoordinateXY(dFromX, dFromY))
                    Dim rw As MgAgfReaderWriter = New MgAgfReaderWriter
                    properties.Add(New MgGeometryProperty("Location", rw.Write(fromPoint)))

                    ' create MgCommand for insert
                    Dim featclass As String = layer.GetFeatureClassName()
                    featureCommands.Add(New MgInsertFeatures(featclass, properties))

                    ' Any features to update?
                    If featureCommands.GetCount() > 0 Then
                        ' The feature source is addressed in the session repository by the
                        ' layer's name, so it has to be stored under that same name.
                        Dim resId As New MgResourceIdentifier("Session:" & map.GetSessionId() & "//" & layer.GetName() & ".FeatureSource")
                        ' The reader returned by UpdateFeatures is handed back to
                        ' ReleaseReader together with the commands.
                        Me.ReleaseReader(featureService.UpdateFeatures(resId, featureCommands, False), featureCommands)

                        ' Redraw
                        layer.SetVisible(True)
                        map.Save(resourceService)
                    End If

                    ' Refresh client's Layer Cache
                    ForceClientLayerFresh(layerName)
                End If
            End Using

            Dim stringBuilder As New Forms.Web.Stream
            Dim interaction As New Forms.Web.Interaction

            ' Pass the control
            If Not interaction.IsAvailable Then
                Application.MessageBox(My.Resources.MapInterfaceUseInteractionInCogo)
                RemoveAllFeaturesOnCogoLayer(map, layer, resourceService, featureService)
                ForceClientLayerFresh(layerName)
                Return False
            End If

            ' Opening an empty URL with the named target "Main" plus the session id returns
            ' the existing viewer window instead of loading a page. frames[1] is the frame the
            ' map functions are called on.
            stringBuilder.AppendFormat("var MainWindow=window.open('','Main{0}');", Application.SessionId)
            stringBuilder.AppendLine("var MapWindow=MainWindow.frames[1];")

            stringBuilder.AppendLine("if (MapWindow.getViewerStatus(0))")

            stringBuilder.AppendLine("{")
            stringBuilder.AppendFormat(vbTab & "MapWindow.TB_MGMapName='{0}';", Me.MapName.ToString)

            stringBuilder.AppendLine(vbTab & vbTab & "MapWindow.TBRefreshMap();")
            stringBuilder.AppendLine(vbTab & vbTab & "MapWindow.focus();")

            ' Set the MapGuideSessionId and the MapName
            stringBuilder.AppendFormat(vbTab & "MapWindow.TB_MGSessionId='{0}';", Me.mSessionID.ToString)

            stringBuilder.AppendFormat(vbTab & "MapWindow.TB_MGMapName='{0}';", Me.MapName.ToString)

            ' Set the snap properties
            stringBuilder.AppendFormatLine("MapWindow.TB_MapSnapEnabled={0};", Me.snapEnableWhileDigitizing.ToString.ToLower)
            ' InvariantCulture keeps a dot as the decimal separator. In a German culture 2.5
            ' would become "2,5" and break the script.
            stringBuilder.AppendFormatLine("MapWindow.TB_MapSnapRadius={0};", Me.mSnapRadius.ToString(CultureInfo.InvariantCulture))

            stringBuilder.AppendFormat(vbTab & "MapWindow.TB_DigitizePoint('{0}');", interaction.Guid)
            stringBuilder.AppendLine("}")

            ' Execute the script
            Me.Application.Web.AddJavaScriptCode(stringBuilder.ToString)

            ' Inform the user
            Me.WriteMessage(prompt)

            ' Assume no success
            GetOrientation = False

            ' Run blocks until the browser answers. A result containing "KeyPressing_Esc"
            ' means the user cancelled, and the function then returns False with orientation
            ' 0.
            If interaction.Run() AndAlso Not interaction.Value.Contains("KeyPressing_Esc") Then
                Dim x, y As Double

                Dim resultString As String = Me.MapName
                Dim parser As New DigitizationResultParser(resultString, Me.mSiteConnection, Application)
                If Not parser.Parse(interaction.Value) Then
                    ' A failed parse raises an exception, which the Catch turns into a False
                    ' result with orientation 0.
                    Throw New System.Exception(My.Resources.MapInterfaceErrorOnParsingPoint)
                End If

                'Zerteilte Koordinaten in x und y wert aufteilen!
                Dim stringarray() As String = Split(parser.ToString, "|")
                Dim count As Integer = stringarray.GetLength(0)
                If count >= 2 Then
                    x = Val(stringarray(0))
                    y = Val(stringarray(1))

                    'Calculate the orientatino in gon
                    orientationGon = CalculateOrientation(dFromX, dFromY, x, y)

                    ' Assume success
                    GetOrientation = True
                End If
            End If

            ' The temporary start point is removed after both success and cancel, so the layer
            ' only shows it during input.
            RemoveAllFeaturesOnCogoLayer(map, layer, resourceService, featureService)

            ' Refresh client's Layer Cache
            ForceClientLayerFresh(layerName)

            Dim refreshScript As New Text.StringBuilder

            refreshScript.AppendLine("var MainWindow=window.open('','Main" + Application.SessionId + "');")
            refreshScript.AppendLine("var MapWindow=MainWindow.frames[1];")
            refreshScript.AppendLine("if (MapWindow.getViewerStatus(0))")
            refreshScript.AppendLine("{")
            refreshScript.AppendLine("  MapWindow.TB_MGMapName='" + MapName.ToString + "';")

            refreshScript.AppendLine("  MapWindow.TBRefreshMap();")

            ' The ForceRefresh flag is only set for the WebLayout viewer type.
            If Me.Application.Web.WebViewerType = WebViewerType.Ajax Then
                refreshScript.AppendLine("  var MGMap=MapWindow.getMap();")
                refreshScript.AppendLine("  MGMap.Document.ForceRefresh=false;")
            End If

            refreshScript.AppendLine("}")
            Application.Web.AddJavaScriptCode(refreshScript.ToString)

            Return GetOrientation

        Catch e As System.Exception
            ' Any exception, including one from parsing or from the services, is reported only
            ' as False with orientation 0.
            orientationGon = 0
            Return False
        Finally
            ' The services are disposed on every path through the Try, including the early
            ' returns.
            If resourceService IsNot Nothing Then
                resourceService.Dispose()
                resourceService = Nothing
            End If

            If featureService IsNot Nothing Then
                featureService.Dispose()
                featureService = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Calculates the orientation from a point to a second point.
    ''' </summary>
    ''' <param name="fromX">X-Coordinate of the point to calculate the orientation from.</param>
    ''' <param name="fromY">Y-Coordinate of the point to calculate the orientation from.</param>
    ''' <param name="x">X-Coordinate of the point to calculate the orientation to.</param>
    ''' <param name="y">Y-Coordinate of the point to calculate the orientation to.</param>
    ''' <returns>The orientation in gon.</returns>
    Private Function CalculateOrientation(ByVal fromX As Double, ByVal fromY As Double, ByVal x As Double, ByVal y As Double) As Double
        ' Orientation is measured in gon clockwise from the positive Y axis: 0 is north (+Y),
        ' 100 is east (+X), 200 is south and 300 is west. Two identical points have no
        ' direction, so NaN is returned.
        If y = fromY Then
            If x = fromX Then
                Return Double.NaN
            ElseIf x > fromX Then
                Return 100
            Else
                Return 300
            End If
        ElseIf x = fromX Then
            If y = fromY Then
                Return Double.NaN
            ElseIf y > fromY Then
                Return 0
            Else
                Return 200
            End If
        Else
            Dim edgeLength As Double = Math.Sqrt((fromX - x) * (fromX - x) + (fromY - y) * (fromY - y))
            Dim relativeY As Double = y - fromY
            ' Acos of the Y share of the edge gives the angle from +Y in the range 0 to PI. It
            ' cannot tell east from west, which is why points left of the origin are mirrored
            ' below. For example, from (0,0) to (1,1) the edge is sqrt(2) and acos(1/sqrt(2))
            ' is PI/4, which is 50 gon.
            Dim angle As Double = Math.Acos(relativeY / edgeLength)
            If x < fromX Then
                ' Points with x < fromX lie on the western half, so the angle is reflected to
                ' 2*PI - angle. For example, from (0,0) to (-1,1) the result is 7*PI/4, which
                ' is 350 gon.
                angle = 2 * Math.PI - angle
            End If
            ' Return the angle in gon (angle from 0 to 400 gon instead of 0 to 2*PI radians)
            Return 200 * angle / Math.PI
        End If
    End Function

#End Region


#Region " Digitize Line String "

    ''' <summary>
    ''' Returns the map document, the connection belong to.
    ''' </summary>
    ''' <param name="connection">The connection.</param>
    ''' <returns>The map document. Or Nothing, when no map document belongs to the connection.</returns>
    Private Function GetDocument(ByVal connection As TBConnection) As Renritor.Forms.Document
        'Suche die zur connection gehörende Izmaps-Komponente
        For Each doc As Renritor.Forms.Document In Me.Application.Documents
            ' This compares by reference, so only the very same connection object matches, not
            ' an equal one.
            If doc.Connection Is connection Then
                'Document found
                Return doc
            End If
        Next

        'Document (view) not found
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing when the layer is missing, when the user cancels, when parsing fails or
    ''' when the transformation fails. noDimensions and onlyOne are not used here.
    ''' </summary>
    Private Overloads Function DigitizeLineString(ByVal connectionHandle As Integer, ByVal prompt As String, ByVal featureTableName As String, ByVal noDimensions As Integer, ByVal onlyOne As Boolean, ByVal asLineString As Boolean) As Renritor.Graphic.LineString
        Dim linestringErg As Renritor.Graphic.LineString = Nothing
        Dim jsStream As New Forms.Web.Stream
        Dim tbConnection As TBConnection

        Dim interactionHandled As String
        Dim fc As FeatureClass

        ' Create an object for client interaction
        Dim interaction As New Forms.Web.Interaction
        If Not interaction.IsAvailable Then
            Application.MessageBox(My.Resources.MapInterfaceUseInteractionDigiLinestr)
        Else

            tbConnection = Me.GetTBConnection(connectionHandle)

            'Das entsprechende Document holen
            mCurrentDocument = Me.GetDocument(tbConnection)

            fc = tbConnection.FeatureClasses(featureTableName)

            'Open Connection
            If Not Me.OpenSiteConnection(Me.mSessionID) Then
                Return Nothing
            End If

            'Check, if the layer exists.
            If Not Me.ClientLayerExists(featureTableName, connectionHandle) Then
                Application.MessageBox(String.Format(My.Resources.NoLayerAvailable, featureTableName))
                Return Nothing
            End If

            Me.ApplyResources()

            jsStream.AppendLine("var MainWindow=window.open('','Main" + Application.SessionId + "');")
            jsStream.AppendLine("var MapWindow=MainWindow.frames[1];")

            ' Cancel digitization in any case, because double-clicking on the map would start multiple digitizations
            jsStream.AppendLine("  MapWindow.TB_CancelDigitization();")

            jsStream.AppendLine("if (MapWindow.getViewerStatus(0))")
            jsStream.AppendLine("{")
            jsStream.AppendLine("  MapWindow.focus();")

            ' Set the MapGuideSessionId and the MapName
            jsStream.AppendLine("  MapWindow.TB_MGSessionId='" + mSessionID.ToString + "';")
            jsStream.AppendLine("  MapWindow.TB_MGMapName='" + MapName.ToString + "';")

            ' Set the snap properties
            jsStream.AppendFormatLine("MapWindow.TB_MapSnapEnabled={0};", Me.snapEnableWhileDigitizing.ToString.ToLower)
            jsStream.AppendFormatLine("MapWindow.TB_MapSnapRadius={0};", Me.mSnapRadius.ToString(CultureInfo.InvariantCulture))


            ' Guid for the interaction
            interactionHandled = interaction.Guid

            ' asLineString chooses the viewer's polyline tool; otherwise its polygon tool is
            ' started.
            If asLineString Then
                jsStream.AppendLine("  MapWindow.TB_DigitizePolyline('" + interactionHandled + "');")
            Else
                jsStream.AppendLine("  MapWindow.TB_DigitizePolygon('" + interactionHandled + "');")
            End If

            jsStream.AppendLine("}")

            ' Execute the script
            Application.Web.AddJavaScriptCode(jsStream.ToString)

            ' Inform the user
            Me.WriteMessage(prompt)

            ' Assume no success
            If interaction.Run AndAlso Not interaction.Value.Contains("KeyPressing_Esc") Then
                Dim resultString As String = interaction.Value
                If Not OpenSiteConnection(mSessionID) Then
                    Return Nothing
                End If
                Dim parser As DigitizationResultParser = New DigitizationResultParser(Me.MapName, Me.mSiteConnection, Application)
                If Not parser.Parse(resultString) Then
                    Application.MessageBox(My.Resources.MapInterfaceErrorInDigitiz)
                Else
                    Dim linestring As LineString = Nothing
                    resultString = parser.ToString()
                    ' EnCodeLineString may return Nothing for a result it cannot turn into a
                    ' line string.
                    linestring = Renritor.Forms.Tools.EnCodeLineString(resultString)
                    If linestring Is Nothing Then
                        Return Nothing
                    Else
                        ' Do coordinate transformations if necessary
                        Using trans As New CsTransformation(Me, tbConnection, False, True)
                            trans.Context = GetResourceStringForBounds(My.Resources.msgConvertingGeometryFailed, linestring.Bounds)
                            ' The line string is only returned when the transformation is
                            ' valid and succeeds; otherwise the result stays Nothing.
                            If trans.Valid AndAlso trans.Handle(linestring, False) Then
                                linestringErg = linestring
                            End If
                        End Using
                    End If
                End If
            End If
        End If
        Return linestringErg
    End Function

    ''' <summary>
    ''' Digitizes a line strings.
    ''' </summary>
    ''' <param name="connectionHandle">Connection handle of the line string.</param>
    ''' <param name="prompt">Prompt of the digitizer.</param>
    ''' <param name="featureTableName">Name of the feature table of the line string.</param>
    ''' <param name="noDimensions">Gets or sets the number of coordinate dimensions for the line string.</param>
    ''' <param name="ordinates">References an array of line string coordinate locations. Allocated by the product.</param>
    ''' <param name="interpretations">References a linestring point interpretation array. The length of the array corresponds to the array LineOrdinates plus 1. If no linestring interpretations relevant for a product, the argument will be set to Nothing_V in eGIS.NET environment. There the array will be allocated by the product.</param>
    ''' <param name="onlyOne">Not used. For future use.</param>
    ''' <param name="additionalOptions">Not used. For future use.</param>
    ''' <param name="asLineString">True, if the polyline should be imported as line string.</param>
    ''' <returns>True, if the line string was digitized and ordinates or interpretations have changed, otherwise False.</returns>
    Private Overloads Function DigitizeLineString(connectionHandle As Integer, prompt As String, featureTableName As String, noDimensions As Integer, ByRef ordinates() As Double, ByRef interpretations() As Short, onlyOne As Boolean, additionalOptions As String, asLineString As Boolean) As Boolean

        Dim ret As Boolean = False

        Dim jsStream As New Forms.Web.Stream
        Dim tbConnection As TBConnection

        Dim interactionHandled As String
        Dim fc As FeatureClass

        ' Create an object for client interaction
        Dim interaction As New Forms.Web.Interaction
        If Not interaction.IsAvailable Then
            Application.MessageBox(My.Resources.MapInterfaceUseInteractionDigiLinestr)
            Return False
        End If

        'Das entsprechende Document holen
        tbConnection = Me.GetTBConnection(connectionHandle)
        mCurrentDocument = Me.GetDocument(tbConnection)

        fc = tbConnection.FeatureClasses(featureTableName)

        'Open Connection
        If Not Me.OpenSiteConnection(Me.mSessionID) Then
            Return False
        End If

        'Check, if the layer exists.
        If Not Me.ClientLayerExists(featureTableName, connectionHandle) Then
            Application.MessageBox(String.Format(My.Resources.NoLayerAvailable, featureTableName))
            Return False
        End If

        Me.ApplyResources()

        jsStream.AppendLine("var MainWindow=window.open('','Main" + Application.SessionId + "');")
        jsStream.AppendLine("var MapWindow=MainWindow.frames[1];")

        ' Cancel the digitizing in any case, because double-click results on multiple digitizing
        jsStream.AppendLine("  MapWindow.TB_CancelDigitization();")

        jsStream.AppendLine("if (MapWindow.getViewerStatus(0))")
        jsStream.AppendLine("{")
        jsStream.AppendLine("  MapWindow.focus();")

        ' Set the MapGuideSessionId and the MapName
        jsStream.AppendLine("  MapWindow.TB_MGSessionId='" + mSessionID.ToString + "';")
        jsStream.AppendLine("  MapWindow.TB_MGMapName='" + MapName.ToString + "';")

        ' Set the snap properties
        jsStream.AppendFormatLine("MapWindow.TB_MapSnapEnabled={0};", Me.snapEnableWhileDigitizing.ToString.ToLower)
        jsStream.AppendFormatLine("MapWindow.TB_MapSnapRadius={0};", Me.mSnapRadius.ToString(CultureInfo.InvariantCulture))

        ' Guid for the interaction
        interactionHandled = interaction.Guid

        If asLineString Then
            jsStream.AppendLine("  MapWindow.TB_DigitizePolyline('" + interactionHandled + "');")
        Else
            jsStream.AppendLine("  MapWindow.TB_DigitizePolygon('" + interactionHandled + "');")
        End If

        jsStream.AppendLine("}")

        ' Execute the script
        Application.Web.AddJavaScriptCode(jsStream.ToString)

        ' Inform the user
        Me.WriteMessage(prompt)

        ' Assume no success
        If interaction.Run Then
            Dim result As String = interaction.Value

            ' An empty answer is treated the same as an Esc cancel.
            If result = "" OrElse result.Contains("KeyPressing_Esc") Then
                Return False
            End If

            If Not OpenSiteConnection(mSessionID) Then
                Return False
            End If

            Dim resultString As String = Me.MapName
            Dim parser As New DigitizationResultParser(resultString, Me.mSiteConnection, Application)
            If Not parser.Parse(result) Then
                Application.MessageBox(My.Resources.MapInterfaceErrorInDigitiz)
                Return False
            End If


            'Neuen Feature- Geometry-Member-Wert festlegen
            'Branch nach Typ
            Dim linestring As LineString = Nothing
            Dim countListLines As Integer = 0

            ' Store the parser result
            result = parser.ToString

            linestring = Renritor.Forms.Tools.EnCodeLineString(result)

            If linestring Is Nothing Then
                Return False
            End If

            ' Do coordinate transformations if necessary
            Using cst As New CsTransformation(Me, tbConnection, False, True)
                cst.Context = Me.GetResourceStringForBounds(My.Resources.msgConvertingGeometryFailed, linestring.Bounds)

                If Not (cst.Valid AndAlso cst.Handle(linestring, False)) Then
                    Return False
                End If

                ' The arrays are sized for noDimensions values per point, and the loop writes
                ' X, Y and, only when noDimensions is 3, a Z. Any other value of noDimensions
                ' leaves gaps or overruns the array. For example, 4 points in 3D give 12
                ' ordinates. The interpretations entries are never assigned here and stay 0.
                ReDim ordinates(linestring.Count * noDimensions - 1)
                ReDim interpretations(linestring.Count - 1)
                For Each pt As LinePoint In linestring
                    ordinates(countListLines) = pt.X
                    countListLines = countListLines + 1
                    ordinates(countListLines) = pt.Y
                    countListLines = countListLines + 1
                    If noDimensions = 3 Then
                        ' The digitized geometry carries no height, so Z is written as 0.
                        ordinates(countListLines) = 0  'Bad heuristic for a height
                        countListLines = countListLines + 1
                    End If

                Next

                ' For polygon feature classes the start point is always appended once more,
                ' even if the digitized ring is already closed. Preserve keeps the values
                ' written above. For example, 4 points in 2D grow to 10 ordinates and 5
                ' interpretations.
                If fc.Type = FeatureClassType.Polygon Then
                    'For a polygon, the start point is added once more to close the geometry.
                    ReDim Preserve ordinates((linestring.Count + 1) * noDimensions - 1)
                    ReDim Preserve interpretations((linestring.Count + 1) - 1)
                    ordinates(countListLines) = linestring.StartPoint.X
                    countListLines = countListLines + 1
                    ordinates(countListLines) = linestring.StartPoint.Y
                    countListLines = countListLines + 1
                    If noDimensions = 3 Then
                        ordinates(countListLines) = 0  'Bad heuristic for a height
                        countListLines = countListLines + 1
                    End If
                End If


                ret = True
            End Using
        Else
            ret = False
        End If

        Return ret

    End Function

    ''' <summary>
    ''' Digitizes a line string coordinates on the map.
    ''' </summary>
    ''' <param name="connectionHandle">Connection handle of the line string.</param>
    ''' <param name="prompt">Prompt of the digitizer.</param>
    ''' <param name="featureTableName">Name of the feature class the line string should be inserted.</param>
    ''' <param name="noDimensions">The dimension of the line string.</param>
    ''' <param name="onlyOne">Not used. For future use.</param>
    ''' <returns>The digitized linestring; the result can be empty.</returns>
    ''' <remarks>It should be called by Renritor.Graphic.Tools.DigitizeGeometry.</remarks>
    Public Overrides Function DigitizeLineString(ByVal connectionHandle As Integer, ByVal prompt As String, ByVal featureTableName As String, ByVal noDimensions As Integer, ByVal onlyOne As Boolean) As Renritor.Graphic.LineString

        Dim mgConnection = Me.GetTBConnection(connectionHandle)

        Dim fc As FeatureClass = mgConnection.FeatureClasses(featureTableName)

        ' Edge and Network classes use the polyline tool and Polygon uses the polygon tool.
        ' Any other type shows a message and returns Nothing.
        Select Case fc.Type
            Case FeatureClassType.Edge
                Return Me.DigitizeLineString(connectionHandle, prompt, featureTableName, noDimensions, onlyOne, True)
            Case FeatureClassType.Network
                Return Me.DigitizeLineString(connectionHandle, prompt, featureTableName, noDimensions, onlyOne, True)
                'Die Richtung der letzten Line, wird beim Speichern umgedreht, um ein durchgängige Richtung zu gewährleisten.
            Case FeatureClassType.Polygon
                Return Me.DigitizeLineString(connectionHandle, prompt, featureTableName, noDimensions, onlyOne, False)
            Case Else
                Application.MessageBox(My.Resources.MapInterfaceFeatureTypeNotAvai, My.Resources.MapInterfaceNoFeatureType)
                Return Nothing
        End Select


    End Function

    ''' <summary>
    ''' Checks if a layer with a concrete name is available.
    ''' </summary>
    ''' <param name="layerName">The name of the layer, that should be checked.</param>
    ''' <param name="connectionHandle">The connection handle of the layer.</param>
    ''' <returns>True, if the layer is available, False otherwise.</returns>
    Private Function ClientLayerExists(ByVal layerName As String, ByVal connectionHandle As Integer) As Boolean
        ' declare variables
        Dim resourceService As MgResourceService = Nothing
        Dim featureService As MgFeatureService = Nothing
        Dim map As MgMap = Nothing
        Dim layer As MgLayer = Nothing
        Dim oLayers As MgLayerCollection
        Dim mName As String
        Dim found As Boolean

        ' create services
        resourceService = CType(Me.mSiteConnection.CreateService(MgServiceType.ResourceService), MgResourceService)

        ' get map
        map = New MgMap
        map.Open(resourceService, MapName)
        found = False

        oLayers = map.GetLayers
        ' browse all layers
        Dim viewsComponent As Renritor.Data.Views = Me.GetViews(connectionHandle)

        For index As Integer = 0 To oLayers.GetCount - 1 Step 1 ' browse all layers
            layer = CType(oLayers.GetItem(index), MgLayer)
            'Check for is connected Layer
            mName = layer.GetFeatureClassName
            ' Feature class names are qualified, as in "Schema:Class". Only the part after the
            ' last colon is compared, case-insensitively. Layers whose class name has no colon
            ' are never matched.
            Dim pos As Integer = mName.LastIndexOf(":")
            If pos >= 0 Then
                mName = mName.Substring(pos + 1)
                'Check for direct layer
                If String.Compare(mName, layerName, True) = 0 Then
                    found = True
                    Exit For
                End If
                ' A view layer counts as found when any of its underlying tables matches. The
                ' Exit For below leaves only the inner loop, but found stays True.
                If viewsComponent.IsView(mName) Then
                    Dim tnames() As String = viewsComponent.GetTableNames(mName.Trim.ToUpper)
                    'Name-List of all features on the client
                    Dim tname As String
                    For Each tname In tnames
                        If String.Compare(tname, layerName, True) = 0 Then
                            found = True
                            Exit For
                        End If

                    Next
                End If
            End If
        Next

        'Check for layer in cogo table
        If Not found Then
            ' If no map layer matches, the name is looked up among the values of the extended
            ' feature classes of this map and document.
            Dim docName As String = GetDocument(GetTBConnection(connectionHandle)).Name
            Dim dic As Dictionary(Of String, String) = GetExtendedFCs(map, docName)

            If Not dic Is Nothing AndAlso dic.ContainsValue(layerName) Then
                found = True
            End If

        End If

        resourceService.Dispose()
        resourceService = Nothing

        Return found
    End Function

    ''' <summary>
    ''' Digitizes a polygon on the map.
    ''' </summary>
    ''' <param name="connectionHandle">Connection handle of the polygon.</param>
    ''' <param name="prompt">Prompt of the digitizer.</param>
    ''' <param name="featureTableName">Name of the feature class the polygon should be inserted.</param>
    ''' <param name="noDimensions">The dimension of the polygon.</param>
    ''' <param name="onlyOne">Not used. For future use.</param>
    ''' <returns>The digitized polygon; the result can be empty.</returns>
    ''' <remarks>It should be called by Renritor.Graphic.Tools.DigitizeGeometry.</remarks>
    Public Overrides Function DigitizePolygon(ByVal connectionHandle As Integer, ByVal prompt As String, ByVal featureTableName As String, ByVal noDimensions As Integer, ByVal onlyOne As Boolean) As Renritor.Graphic.Polygon

        Dim linestring As LineString = Nothing
        Dim poly As Polygon = Nothing

        linestring = Me.DigitizeLineString(connectionHandle, prompt, featureTableName, noDimensions, onlyOne, False)
        'Prüfe alles setzt ein linestring voraus da alles andere schon nicht digitalisiert wird
        If Not linestring Is Nothing AndAlso linestring.Count >= 3 Then
            'Schliessen der Polygons das bedeutet letzter Punkt = Erster Punkt aus den Punkten erzuegen
            'Eintragen des letzten Punktes auf den ersten wennd dies nicht gemacht wird
            If Not linestring.StartPoint.Equals(linestring.EndPoint) Then
                linestring.Add(linestring.StartPoint) 'if linestring is not closed then close it
            End If
            'Polygon aus der Linie erzeugen
            poly = New Renritor.Graphic.Polygon(linestring)
        End If
        Return poly
    End Function

#End Region

#Region " Feature Delete "

    ''' <summary>
    ''' Delete features.
    ''' </summary>
    ''' <param name="connectionHandle">Connection handle of the features.</param>
    ''' <param name="prompt">Prompt of the digitizer.</param>
    ''' <param name="arrFIDs">Array that consists of the feature-ids of the features to be deleted.</param>
    ''' <param name="arrTabIDs">Array that consists of the feature-layers of the features to be deleted.</param>
    ''' <returns>True, if deletion sessions was executed, False otherwise.</returns>
    Public Overrides Function Delete(ByVal connectionHandle As Integer, ByVal prompt As String, ByRef arrFIDs() As Long, ByRef arrTabIDs() As Long) As Boolean
        Dim jsStream As New System.Text.StringBuilder

        ' Inform the client
        Dim interaction As New Forms.Web.Interaction
        If Not interaction.IsAvailable Then
            Application.MessageBox(My.Resources.MapInterfaceUseInteractionCallDelete)
            Return False
        End If

        Dim value As String

        Me.ApplyResources()

        Dim interactionHandle = interaction.Guid

        jsStream.AppendLine("var MainWindow=window.open('','Main" + Application.SessionId + "');")
        jsStream.AppendLine("var MapWindow=MainWindow.frames[1];")
        jsStream.AppendLine("if (MapWindow.getViewerStatus(0))")
        jsStream.AppendLine("{")

        jsStream.AppendLine("  MapWindow.TB_MGMapName='" + MapName.ToString + "';")

        ' Selection is started with feature choosing turned off.
        jsStream.AppendLine("  MapWindow.TB_ChooseFeatureMode=false;")

        jsStream.AppendLine("  MapWindow.TB_StartSelection('" & interactionHandle & "');")

        jsStream.AppendLine("}")

        mApplication.Web.AddJavaScriptCode(jsStream.ToString)

        ' Inform the user
        Me.WriteMessage(prompt)

        If interaction.Run Then
            value = interaction.Value
            ' Esc cancels the whole deletion and returns False.
            If value.Contains("KeyPressing_Esc") Then
                Return False
            End If
            ' Return without a selection is passed on as an empty selection string.
            If value.Contains("KeyPressing_Return") Then
                value = String.Empty
            End If
            ' SelectionToFid needs a handle array, but the handles it fills are not used here.
            Dim intHandle(0) As Integer
            If Me.SelectionToFid(value, arrFIDs, intHandle, arrTabIDs) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Function SelectionToFid(ByVal selectioinXml As String, ByRef arrFIDs() As Long, ByRef arrHandles() As Integer, ByRef arrTabIDs() As Long) As Boolean
        Return Me.SelectionToFid(selectioinXml, arrFIDs, arrHandles, arrTabIDs, False)
    End Function

#End Region


End Class
