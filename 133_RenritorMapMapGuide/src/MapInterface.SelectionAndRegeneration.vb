' This partial MapInterface links the application's data connections to a MapGuide web viewer and
' is compiled only when DEBUG is False. It reads the server-side selection and turns it into
' parallel arrays of FIDs, connection handles and table IDs, computes the visible extent, and
' drives the browser viewer by queuing JavaScript into the page. The interactive prompts
' (ChooseFeatureInner, GetPoint) inject script that starts a selection or digitize mode tagged
' with an Interaction Guid, then wait on Interaction.Run for the reply, parse its XML and pass the
' coordinates through CsTransformation. The map server session comes from the shared value
' MgSessionId. SelectionToFid opens and disposes its own site connection, while the other map
' calls use mSiteConnection after OpenSiteConnection.
Imports Renritor.Forms
Imports Renritor.Map.PromptResults
Imports Renritor.Data
Imports Renritor.Forms.WebClient
Imports Renritor.Graphic
Imports das = System.Data

Imports OSGeo.MapGuide
Imports System.Text
Imports System.Xml
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Xml.XPath
Imports System.IO

#If DEBUG = False Then
Partial Public Class MapInterface
    Inherits Renritor.Map.MapInterface
    Implements IMap

    ''' <summary>The web session's map server session: the shared value MgSessionId that the main page sets.</summary>
    Private ReadOnly Property mSessionID As String
        Get
            ' Without an application there is no session, so an empty id is returned rather than
            ' reading SharedValues.
            If mApplication Is Nothing Then Return String.Empty
            Return mApplication.SharedValues.GetValue("MgSessionId")
        End Get
    End Property
    ''' <summary>
    ''' Shared server connection used by CurrentViewBound, Regenerate, RefreshGraphics,
    ''' GetPrimaryFeatureClassName and the digitize parser in GetPoint; those members that check it
    ''' call OpenSiteConnection first.
    ''' </summary>
    Private mSiteConnection As MgSiteConnection
    ''' <summary>
    ''' Sent to the viewer by GetPoint as TB_MapSnapEnabled; it is lower-cased there so the script
    ''' receives the JavaScript literal true or false.
    ''' </summary>
    Private snapEnableWhileDigitizing As Boolean
    ''' <summary>
    ''' Sent to the viewer by GetPoint as TB_MapSnapRadius, formatted with the invariant culture so
    ''' the script always gets a dot as decimal separator.
    ''' </summary>
    Private mSnapRadius As Double

    ''' <summary>
    ''' Converts the selection xml to arrays of FIDs, handles and tabIDs 
    ''' </summary>
    ''' <param name="selectioinXml">Selection Xml, if empty, than current selection is returned</param>
    Private Function SelectionToFid(ByVal selectioinXml As String, _
        ByRef arrFIDs() As Long, ByRef arrHandles() As Integer, ByRef arrTabIDs() As Long, _
        ByVal returnViews As Boolean) As Boolean

        ' Outputs are reset first so that every early exit leaves them Nothing unless features
        ' were actually collected.
        arrFIDs = Nothing
        arrHandles = Nothing
        arrTabIDs = Nothing

        ' With the HTML5 viewer an empty selection XML means nothing was selected, so True is
        ' returned with Nothing arrays; ChooseFeatureInner treats Nothing FIDs as an error. Other
        ' viewers fall through and read the selection stored on the server.
        If Application.Web.WebViewerType = WebViewerType.GeosynHtml5 Then
            If String.IsNullOrEmpty(selectioinXml) Then
                Return True
            End If
        End If

        Dim u As MgUserInformation = Nothing
        Dim siteConnection As MgSiteConnection = Nothing
        Dim resourceService As MgResourceService
        Dim selection As MgSelection
        Try
            ' The user information carries the viewer's session id, so the connection sees the map
            ' and selection stored in that session.
            u = New MgUserInformation(mSessionID)
            siteConnection = New MgSiteConnection()
            'Open the connection
            siteConnection.Open(u)

            'Create the resource service
            resourceService = siteConnection.CreateService(MgServiceType.ResourceService)

            'Open the map
            Dim currentMap As New MgMap()
            ' The map is opened by name from the session repository; the selection object needs it
            ' to resolve its layers.
            currentMap.Open(resourceService, MapName)
            selection = New MgSelection(currentMap)

            ' Empty XML reads the selection saved on the server for this map; otherwise the given
            ' XML, such as the SelectedFeatureInfo sent back by the viewer, is parsed.
            If String.IsNullOrEmpty(selectioinXml) Then
                selection.Open(resourceService, MapName)
            Else
                selection.FromXml(selectioinXml)
            End If

            Dim iFeatureCount As Integer = 0
            Dim mgLayerCollection As MgReadOnlyLayerCollection = selection.GetLayers()
            Dim ClsName As String
            Dim DefHandle As Integer
            ' Exit Function returns the default False with Nothing arrays; the Finally block still
            ' disposes the user information and connection.
            If mgLayerCollection Is Nothing Then
                Exit Function
            End If
            Dim selectionFilter As String = ""
            For idx As Integer = 0 To mgLayerCollection.GetCount() - 1
                Dim layer As MgLayer
                layer = mgLayerCollection.GetItem(idx)

                ' Layers whose name contains the session id are skipped, so their features never
                ' reach the output arrays.
                If layer.Name.Contains(mSessionID) Then
                    Continue For
                End If

                Dim fcName As String
                fcName = layer.GetFeatureClassName()

                'Parse String using Tools.StrSplit
                ClsName = ""
                Dim return_views As Boolean = returnViews
                ' StrSplit fills ClsName from the schema-qualified name; ClsName is later the key
                ' into Connection.FeatureClasses.
                StrSplit(fcName, ClsName, ":")


                ' If the feature source XML maps this class to a primary class, that class
                ' replaces ClsName; fcName stays unchanged so the handle lookup below still uses
                ' the layer's own class name.
                Dim primaryFcName As String = GetPrimaryFeatureClassName(ClsName, layer.FeatureSourceId)
                If Not String.IsNullOrEmpty(primaryFcName) Then
                    StrSplit(primaryFcName, ClsName, ":")
                End If

                ' GetHandleId returns -1 when no connection definition matches, and then the layer
                ' contributes nothing.
                DefHandle = GetHandleId(fcName)

                If DefHandle <> -1 Then    'for Definitions not in Project Manager
                    Dim Connection As TBConnection = GetTBConnection(DefHandle)
                    Dim fc As FeatureClass = Connection.FeatureClasses(ClsName)

                    ' Every run of digits in the generated filter is taken as an FID; a filter
                    ' such as FID = 12 OR FID = 345 yields 12 and 345.
                    selectionFilter = selection.GenerateFilter(layer, layer.GetFeatureClassName())
                    Dim exp As New System.Text.RegularExpressions.Regex("(\d+)")
                    Dim mm As System.Text.RegularExpressions.MatchCollection = exp.Matches(selectionFilter)
                    For Each ma As System.Text.RegularExpressions.Match In mm
                        ' The three arrays grow by one together for each match, so index i refers
                        ' to the same feature in all of them.
                        ReDim Preserve arrFIDs(0 To iFeatureCount)
                        ReDim Preserve arrHandles(0 To iFeatureCount)
                        ReDim Preserve arrTabIDs(0 To iFeatureCount)
                        ' Val reads the matched digits as a Double; CLng then stores it as the
                        ' FID.
                        Dim fid As Double = Val(ma.Value)

                        Dim feature_class_parent As FeatureClass = Nothing
                        arrFIDs(iFeatureCount) = CLng(fid)
                        arrHandles(iFeatureCount) = DefHandle
                        Dim feature_fc As FeatureClass = fc
                        ' When views are not wanted and the layer's class is a view, the table ID
                        ' of the feature class that really holds this FID is stored; otherwise the
                        ' layer class's own ID is kept.
                        If Not return_views AndAlso GetFeatureClassFromView(DefHandle, fc, fid, feature_class_parent) Then
                            feature_fc = feature_class_parent
                        End If
                        ' Each FID of this layer is looked up through the view on its own.
                        ' return_views is reset for each layer.
                        arrTabIDs(iFeatureCount) = feature_fc.ID
                        iFeatureCount += 1
                    Next
                End If
            Next
        Catch ex As MgException
            ' On a map server error all outputs are cleared and False is returned; the Finally
            ' block disposes both objects on every path.
            arrFIDs = Nothing
            arrHandles = Nothing
            arrTabIDs = Nothing
            Return False
        Finally
            If Not u Is Nothing Then
                u.Dispose()
            End If
            If Not siteConnection Is Nothing Then
                siteConnection.Dispose()
            End If
        End Try

        ' True with Nothing arrays is also possible when no layer had a known connection handle.
        Return True
    End Function

    ''' <summary>
    ''' Gets the primary featureClassName
    ''' </summary>
    Private Function GetPrimaryFeatureClassName(ByVal featureClassName As String, ByVal featureSourceId As String) As String
        ' Reads the feature source resource XML and returns the FeatureClass text of the Extension
        ' whose Name equals featureClassName, or an empty string when nothing matches or the
        ' content is empty.
        Dim resourceService As MgResourceService
        resourceService = mSiteConnection.CreateService(MgServiceType.ResourceService)
        ' Let's look into the feature source for additional information (XML document)
        Dim feid As New MgResourceIdentifier(featureSourceId)
        ' The resource content is the feature source definition document; only its Extension
        ' entries are used here.
        Dim br As MgByteReader = resourceService.GetResourceContent(feid)
        ' Get content XML      
        Dim readerContentXmlContent As String = br.ToString()
        Dim result As String = ""
        If Not String.IsNullOrEmpty(readerContentXmlContent) Then

            Dim sr As StringReader = New StringReader(readerContentXmlContent)
            Dim xpathDoc As New XPathDocument(sr)
            Dim fs As XPathNavigator = xpathDoc.CreateNavigator()

            ' Names and classes are walked in parallel, so the nth Name is paired with the nth
            ' FeatureClass by position.
            Dim names As XPathNodeIterator = fs.Select("/FeatureSource/Extension/Name")
            Dim classes As XPathNodeIterator = fs.Select("/FeatureSource/Extension/FeatureClass")

            Do While names.MoveNext()
                classes.MoveNext()
                ' The first equal name wins; later Extensions with the same name are never read.
                If String.Equals(names.Current.Value.ToString, featureClassName) Then
                    result = classes.Current.Value
                    Return result
                End If
            Loop

        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns True with fc set only when the connection has views, the given class is one of them,
    ''' and some feature class of the connection holds the FID; in every other case fc is Nothing
    ''' and False is returned.
    ''' </summary>
    Private Function GetFeatureClassFromView(ByVal connectionHandle As Integer, ByVal view As FeatureClass, ByVal fid As Integer, ByRef fc As FeatureClass) As Boolean
        Dim res As Boolean = False
        fc = Nothing
        Dim connectionViews As Views = GetViews(connectionHandle)
        If connectionViews IsNot Nothing Then
            Dim Connection As TBConnection = GetTBConnection(connectionHandle)
            If connectionViews.IsView(view.Name) Then
                Dim fcs As FeatureClasses = Connection.FeatureClasses
                If fcs IsNot Nothing Then
                    fc = fcs.GetFeatureClassWithFID(fid)
                    res = Not fc Is Nothing
                End If
            End If
        End If

        Return res
    End Function

    Private Function GetViews(ByVal connectionHandle As Integer) As Views
        ' Handles are 1-based while viewsList is 0-based: handle 1 reads index 0, and any handle
        ' below 1 or above the count gives Nothing.
        If connectionHandle > viewsList.Count Or connectionHandle < 1 Then Return Nothing

        ' TryCast yields Nothing when the list entry is not a Views object.
        Dim foundViews As Views = TryCast(viewsList.Item(connectionHandle - 1), Views)

        Return foundViews
    End Function

    ''' <summary>
    ''' Extent of the viewer's current view, built from the view centre, scale and display size in
    ''' pixels; Nothing when the connection cannot be opened, no map name is set or the map has no
    ''' view centre.
    ''' </summary>
    Private ReadOnly Property CurrentViewBound() As Renritor.Graphic.BoundingCube
        Get
            ' Or evaluates both sides, so OpenSiteConnection is attempted even when MapName is
            ' empty.
            If Not OpenSiteConnection(mSessionID) Or String.IsNullOrEmpty(MapName) Then
                Return Nothing
            End If

            Dim centerPoint As MgPoint
            Dim currentMap As MgMap
            Dim mapWidthInCoordSys As Double
            Dim mapHeightInCoordSys As Double
            Dim csKeyName As String
            Dim resourceService As MgResourceService = mSiteConnection.CreateService(MgServiceType.ResourceService)

            'Open the map
            currentMap = New MgMap()
            currentMap.Open(resourceService, MapName)

            centerPoint = currentMap.ViewCenter
            If centerPoint Is Nothing Then
                Return Nothing
            End If

            csKeyName = currentMap.MapSRS
            If Not String.IsNullOrEmpty(csKeyName) Then
                Dim csFactory As New MgCoordinateSystemFactory()
                Dim cs As MgCoordinateSystem = csFactory.Create(csKeyName)
                ' 0.0254 is meters per inch: pixels divided by DPI give inches on screen, and
                ' multiplying by the scale gives ground size.
                Dim unit_convert As Double = 0.0254

                ' Example: 1000 px wide at 96 DPI and scale 5000 gives 1000 / 96 * 5000 * 0.0254 ≈
                ' 1322.9 m, then converted into the map's coordinate system units.
                mapWidthInCoordSys = cs.ConvertMetersToCoordinateSystemUnits(currentMap.DisplayWidth() / currentMap.DisplayDpi() * currentMap.ViewScale() * unit_convert)
                mapHeightInCoordSys = cs.ConvertMetersToCoordinateSystemUnits(currentMap.DisplayHeight() / currentMap.DisplayDpi() * currentMap.ViewScale() * unit_convert)
            Else
                ' meters per inch
                Dim unit_convert As Double = 0.0254
                ' Without a coordinate system key the same meter value is used directly as
                ' coordinate units.
                mapWidthInCoordSys = currentMap.DisplayWidth() * currentMap.ViewScale() * unit_convert / currentMap.DisplayDpi()
                mapHeightInCoordSys = currentMap.DisplayHeight() * currentMap.ViewScale() * unit_convert / currentMap.DisplayDpi()
            End If

            ' The box is centred on the view centre, half the width and height to each side.
            Return New Renritor.Graphic.BoundingCube(centerPoint.Coordinate.X - mapWidthInCoordSys / 2, centerPoint.Coordinate.Y - mapHeightInCoordSys / 2, _
                centerPoint.Coordinate.X + mapWidthInCoordSys / 2, centerPoint.Coordinate.Y + mapHeightInCoordSys / 2)
        End Get
    End Property

    ''' <summary>
    ''' Finds every map layer whose class part equals the name of one of the given feature classes
    ''' and asks the viewer to refresh; only the dictionary keys are used, the FID collections are
    ''' not read.
    ''' </summary>
    Public Overrides Sub Regenerate(ByVal connectionHandle As Integer, ByVal featureClassFIDs As MapFeatureClassFIDs)
        Dim sb As New StringBuilder
        Dim Connection As TBConnection
        Dim layers_list As New List(Of String)

        ' Without an open site connection nothing is refreshed and no script is queued.
        If Not OpenSiteConnection(mSessionID) Then
            Return
        End If

        Dim resourceService As MgResourceService = mSiteConnection.CreateService(MgServiceType.ResourceService)
        Dim currentMap As New MgMap()
        currentMap.Open(resourceService, MapName)

        Dim mgLayers As MgLayerCollection = currentMap.GetLayers()

        ' The connection is looked up but the layer match below depends only on the feature class
        ' names.
        Connection = GetTBConnection(connectionHandle)

        For Each pair As System.Collections.Generic.KeyValuePair(Of FeatureClass, System.Collections.Generic.ICollection(Of Long)) In featureClassFIDs
            Dim fc As FeatureClass

            fc = pair.Key

            For i As Integer = 0 To mgLayers.GetCount() - 1
                Dim layer As MgLayer = CType(mgLayers.GetItem(i), MgLayer)
                Dim fcname, className, layer_name As String

                layer_name = layer.GetName()
                'get associated feature class name
                fcname = layer.GetFeatureClassName()
                className = ""
                StrSplit(fcname, className, ":")

                ' layers_list keeps each layer name once, even when several feature classes or
                ' layers point at the same name.
                If className = fc.Name Then
                    If layers_list.Contains(layer_name) Then
                        Continue For
                    Else
                        layers_list.Add(layer_name)
                    End If
                End If

            Next
        Next

        ' No script is queued when no layer matched.
        If layers_list.Count > 0 Then

            ' The matched layer names are passed to ForceClientLayerFresh before the refresh
            ' script is built.
            ForceClientLayerFresh(layers_list)

            ' window.open with an empty URL and the name Main plus the session id returns the
            ' already open main window without navigating it; frames[1] is the map frame.
            sb.AppendLine( _
            "var MainWindow=window.open('','Main" + Application.SessionId + "');")
            sb.AppendLine( _
                "var MapWindow=MainWindow.frames[1];")
            ' The script body runs only when the viewer's getViewerStatus(0) returns true.
            sb.AppendLine( _
                "if (MapWindow.getViewerStatus(0))")
            sb.AppendLine( _
                "{")
            sb.AppendLine( _
            "  MapWindow.TB_MGMapName='" + MapName.ToString + "';")
            ' For the HTML5 viewer ForceClientLayerFresh is called again and the document's
            ' ForceRefresh flag is set back to false after TBRefreshMap.
            If Application.Web.WebViewerType = WebViewerType.GeosynHtml5 Then
                ForceClientLayerFresh(layers_list)
                sb.AppendLine( _
                    "  MapWindow.TBRefreshMap();")
                sb.AppendLine( _
                "  var MGMap=MapWindow.getMap();")
                sb.AppendLine( _
                "  MGMap.Document.ForceRefresh=false;")
            Else
                sb.AppendLine( _
                    "  MapWindow.TBRefreshMap();")
            End If
            sb.AppendLine( _
                "}")

            ' JavaScriptCodeAdded stops an identical script from being queued twice for the same
            ' response.
            If Not Application.Web.JavaScriptCodeAdded(sb.ToString) Then
                Application.Web.AddJavaScriptCode(sb.ToString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the whole viewer; the map is opened only to check that it has layers, and nothing
    ''' is queued for an empty map.
    ''' </summary>
    Public Overrides Sub RefreshGraphics()
        Dim sb As New StringBuilder()

        If Not OpenSiteConnection(mSessionID) Then
            Return
        End If

        Dim resourceService As MgResourceService = mSiteConnection.CreateService(MgServiceType.ResourceService)
        Dim currentMap As New MgMap()
        currentMap.Open(resourceService, MapName)

        Dim mgLayers As MgLayerCollection = currentMap.GetLayers()

        ' The script matches Regenerate's non-HTML5 branch but refreshes without naming layers.
        If mgLayers.Count > 0 Then
            sb.AppendLine( _
                "var MainWindow=window.open('','Main" + Application.SessionId + "');")
            sb.AppendLine( _
                "var MapWindow=MainWindow.frames[1];")
            sb.AppendLine( _
                "if (MapWindow.getViewerStatus(0))")
            sb.AppendLine( _
                "{")
            sb.AppendLine( _
                "  MapWindow.TB_MGMapName='" + MapName.ToString + "';")
            sb.AppendLine( _
                "  MapWindow.TBRefreshMap();")
            sb.AppendLine( _
                "}")

            If Not Application.Web.JavaScriptCodeAdded(sb.ToString) Then
                Application.Web.AddJavaScriptCode(sb.ToString)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unhighlights all map features.
    ''' </summary>
    Public Overrides Sub UnhighlightFeatures(ByVal connectionHandle As Integer)

        ' Queues TB_ClearSelection on each call without the duplicate check used by Regenerate;
        ' connectionHandle is not read.
        Dim sb As New StringBuilder
        sb.AppendLine( _
            "var MainWindow=window.open('','Main" + Application.SessionId + "');")
        sb.AppendLine( _
            "var MapWindow=MainWindow.frames[1];")
        sb.AppendLine( _
            "if (MapWindow.getViewerStatus(0))")
        sb.AppendLine( _
            "{")
        sb.AppendLine( _
        "  MapWindow.TB_MGMapName='" + MapName.ToString + "';")
        sb.AppendLine( _
            "  MapWindow.TB_ClearSelection();")
        sb.AppendLine( _
            "}")

        Application.Web.AddJavaScriptCode(sb.ToString)
    End Sub

    ''' <summary>
    ''' Prompts the user to pick a feature on the map
    ''' </summary>
    ''' <param name="connectionHandle">Handle of the specific data connection FID comes from.  Returned. Can not be null.</param>
    ''' <param name="prompt">Prompt message for the user</param>
    ''' <param name="FID">Returned FID of feature selected by user.</param>
    ''' <param name="TID">Returned TableID of selected feature.</param>
    ''' <param name="firstPointIndex">If a polyline or polygon is selected, the index of the first point selected.</param>
    ''' <param name="secondPointIndex">If a polyline or polygon is selected, the index of the second point selected.</param>
    ''' <returns>OK if the pick succeeded, otherwise the failure status.</returns>
    ''' <remarks>
    ''' For a linestring, firstPointIndex is the vertex closest to the picked point and secondPointIndex the neighbouring vertex of the picked segment.
    ''' For other geometries they are set to 0 and 1.
    ''' </remarks>
    Public Overrides Function ChooseFeature(ByVal connectionHandle As Integer, ByVal prompt As String, ByRef FID As Long, ByRef TID As Long, _
        ByRef firstPointIndex As Integer, ByRef secondPointIndex As Integer) As MapPromptStatus

        ' A missing connection is an error here, and views are not returned, so TID is the ID of
        ' the class that holds the FID.
        Dim res As MapPromptStatus = ChooseFeatureInner(connectionHandle, prompt, FID, TID, firstPointIndex, secondPointIndex, True, False)


        Return res
    End Function

    ''' <summary>
    ''' Prompts the user to pick a feature on the map
    ''' </summary>
    ''' <param name="connectionHandle">Handle of the specific data connection FID comes from.  Returned. Can not be null.</param>
    ''' <param name="prompt">Prompt message for the user</param>
    ''' <param name="FID">Returned FID of feature selected by user.</param>
    ''' <param name="TID">Returned TableID of selected feature.</param>
    ''' <param name="firstPointIndex">If a polyline or polygon is selected, the index of the first point selected.</param>
    ''' <param name="secondPointIndex">If a polyline or polygon is selected, the index of the second point selected.</param>
    ''' <returns>OK if the pick succeeded, otherwise the failure status.</returns>
    ''' <remarks>
    ''' For a linestring, firstPointIndex is the vertex closest to the picked point and secondPointIndex the neighbouring vertex of the picked segment.
    ''' For other geometries they are set to 0 and 1.
    ''' </remarks>
    Friend Function ChooseFeatureInner(ByRef connectionHandle As Integer, ByVal prompt As String, ByRef FID As Long, ByRef TID As Long, _
        ByRef firstPointIndex As Integer, ByRef secondPointIndex As Integer, ByVal errorWhenNoConnection As Boolean, ByVal returnViews As Boolean) As MapPromptStatus


        ' An incoming TID of -1 forces FID to -1, and an incoming secondPointIndex of -1 forces
        ' firstPointIndex to -1, before anything else runs.
        FID = IIf(TID = -1, -1, FID)
        firstPointIndex = IIf(secondPointIndex = -1, -1, firstPointIndex)

        'Initialize the result
        Dim res As MapPromptStatus

        Dim Connection As TBConnection = GetTBConnection(connectionHandle)

        ' When errorWhenNoConnection is False a missing connection is allowed, and the handle is
        ' later taken from the picked feature.
        If Connection Is Nothing And errorWhenNoConnection Then
            Return MapPromptStatus.Error
        End If

        ApplyResources()

        Dim sb As New StringBuilder
        ' The Interaction's Guid is passed to TB_StartSelection so the viewer's reply reaches this
        ' wait.
        Dim it As New Renritor.Forms.Web.Interaction
        Try
            sb.AppendLine( _
                "var MainWindow=window.open('','Main" + Application.SessionId + "');")
            sb.AppendLine( _
                "var MapWindow=MainWindow.frames[1];")
            sb.AppendLine( _
                "if (MapWindow.getViewerStatus(0))")
            sb.AppendLine( _
                "{")
            sb.AppendLine( _
                "  MapWindow.focus();")
            sb.AppendLine( _
                "  MapWindow.TB_MGMapName='" + MapName.ToString + "';")
            ' TB_ChooseFeatureMode tells the viewer script that the selection comes from a pick
            ' rather than an ordinary selection.
            sb.AppendLine( _
                "  MapWindow.TB_ChooseFeatureMode=true;")

            sb.AppendLine( _
                "  MapWindow.TB_StartSelection('" + it.Guid + "');")
            sb.AppendLine( _
                "}")

            Application.Web.AddJavaScriptCode(sb.ToString)

            WriteMessage(prompt)

            ' If Run returns False the pick ends with Error in the outer Else.
            If it.Run Then
                Dim response As String = it.Value

                ' Esc cancels; Return ends with OK while FID and TID keep their entry values.
                If response.Contains("KeyPressing_Esc") Then
                    Return MapPromptStatus.Cancel
                End If

                If response.Contains("KeyPressing_Return") Then
                    Return MapPromptStatus.OK
                End If

                Dim xmlDoc As New XmlDocument
                ' With no resolver, the reply's XML cannot load external DTDs or entities.
                xmlDoc.XmlResolver = Nothing

                xmlDoc.LoadXml(response)

                ' A reply without ClickPointX or ClickPointY fails on Item(0); the general Catch
                ' shows the message and returns Error.
                Dim tmpx1 As String = xmlDoc.GetElementsByTagName("ClickPointX").Item(0).InnerText
                Dim tmpy1 As String = xmlDoc.GetElementsByTagName("ClickPointY").Item(0).InnerText


                Dim x As Double
                Dim y As Double
                ' Invariant culture parsing means a value such as 123.45 reads the same regardless
                ' of the server's regional settings.
                If Double.TryParse(tmpx1, Globalization.NumberStyles.Float, _
                        Globalization.CultureInfo.InvariantCulture, x) AndAlso Double.TryParse(tmpy1, Globalization.NumberStyles.Float, _
                        Globalization.CultureInfo.InvariantCulture, y) Then

                    'Getting selected Fid
                    Dim selected_feature_xml As String = xmlDoc.GetElementsByTagName("SelectedFeatureInfo").Item(0).InnerXml
                    ' These one-element arrays are replaced by SelectionToFid, which sets them to
                    ' Nothing or to arrays it builds.
                    Dim featureIds(0) As Long
                    Dim connectionHandles(0) As Integer
                    Dim tableIDs(0) As Long

                    If SelectionToFid(selected_feature_xml, featureIds, connectionHandles, tableIDs, returnViews) Then
                        ' Nothing arrays mean no feature of a known connection was picked.
                        If featureIds Is Nothing Then
                            Return MapPromptStatus.Error
                        End If
                        ' More than one picked feature raises an exception that the Catch below
                        ' turns into a message box and Error.
                        If featureIds.Length <> 1 Then
                            Throw New System.Exception(My.Resources.MapInterfaceTooManyFeaturesSelected)
                        End If
                        ' The FID is still checked against tb_ufid below before it counts as a
                        ' hit.
                        FID = Val(featureIds(0))

                        ' connectionHandle is ByRef, so when the caller had no connection it
                        ' receives the handle of the picked feature's connection.
                        If Connection Is Nothing Then
                            connectionHandle = connectionHandles(0)
                            Connection = GetTBConnection(connectionHandle)
                            If Connection Is Nothing Then
                                Return MapPromptStatus.NotConnected
                            End If
                        End If
                    Else
                        Return MapPromptStatus.Error
                    End If

                Else
                    Throw New FormatException(My.Resources.MapInterfaceFailToParse)
                End If

                'Initialize the result
                res = MapPromptStatus.Error

                ' Indices stay -1 unless the feature and its geometry are found.
                firstPointIndex = -1
                secondPointIndex = -1

                If FID > 0 Then

                    ' The pick point goes through CsTransformation; if the transformation is not
                    ' valid or Handle returns False, the result stays Error.
                    Using trans As New CsTransformation(Me, Connection, False, True)

                        ' Context holds the text built from the resource string and the pick
                        ' coordinates for a failed conversion.
                        trans.Context = GetResourceStringForPoint(My.Resources.msgConvertingPickPointFailed, x, y)

                        If trans.Valid Then

                            If trans.Handle(x, y) Then

                                Dim tools As New Renritor.Data.Tools.ConnectionTools(Connection)

                                ' The FID must exist in tb_ufid before its feature class and
                                ' feature are read.
                                If tools.LngValue("select fid from tb_ufid where fid=" & FID) > 0 Then

                                    Dim fc As Renritor.Data.FeatureClass = Connection.FeatureClasses.GetFeatureClassWithFID(FID)
                                    ' TID comes from the class found by FID, not from the layer,
                                    ' so a view layer still reports the real table.
                                    TID = fc.ID

                                    'Get the selected feature and determine the first/second point index using the point XY
                                    Dim feat As Renritor.Data.Feature = fc.GetFeature(FID)

                                    If feat IsNot Nothing AndAlso feat.Geometry IsNot Nothing Then

                                        'Set the first and second point indices
                                        firstPointIndex = 0
                                        secondPointIndex = 1

                                        If TypeOf feat.Geometry Is LineString Then

                                            Dim ls As LineString = CType(feat.Geometry, LineString)

                                            'Find the closest vertex to the clicked point
                                            Dim i As Integer = 0
                                            firstPointIndex = 0
                                            Dim dist, diffX, diffY As Double
                                            Dim minDist As Double = Double.MaxValue

                                            Dim lp As LinePoint
                                            For Each lp In ls
                                                'Calculate the distance between cursor point and the point
                                                diffX = lp.X - x
                                                diffY = lp.Y - y
                                                dist = Math.Sqrt(diffX * diffX + diffY * diffY)
                                                'Save the min distance
                                                If dist < minDist Then
                                                    minDist = dist
                                                    firstPointIndex = i
                                                End If
                                                i += 1
                                            Next

                                            'the code for finding the correct line segment on which the referenced point lies
                                            If firstPointIndex = 0 Then
                                                secondPointIndex = 1
                                            ElseIf firstPointIndex = ls.Count - 1 Then
                                                secondPointIndex = firstPointIndex - 1
                                            Else
                                                ' In the middle, the direction from the vertex to
                                                ' the click is compared with the directions to the
                                                ' next and the previous vertex, and the closer one
                                                ' picks the segment.
                                                Dim a As Double
                                                Dim nP As Double
                                                Dim nN As Double
                                                Dim rA As Double
                                                Dim rP As Double
                                                Dim lp0 As LinePoint = ls.GetVertexAt(firstPointIndex)
                                                Dim lpN As LinePoint = ls.GetVertexAt(firstPointIndex + 1)
                                                Dim lpP As LinePoint = ls.GetVertexAt(firstPointIndex - 1)
                                                diffX = lpN.X - lp0.X
                                                diffY = lpN.Y - lp0.Y
                                                ' RecPol returns the direction into its third
                                                ' argument in gon, 400 to a full turn; the distance
                                                ' output is not used.
                                                RecPol(diffY, diffX, nN, a)
                                                diffX = lpP.X - lp0.X
                                                diffY = lpP.Y - lp0.Y
                                                RecPol(diffY, diffX, nP, a)

                                                diffX = x - lp0.X
                                                diffY = y - lp0.Y
                                                RecPol(diffY, diffX, rP, rA)

                                                'Compute the minimum differences between nearest points before/after lp0

                                                Dim diffExact As Double = Math.Abs(rP - nN)
                                                Dim diffBefore As Double = Math.Abs(rP - nP)
                                                ' Taking the minimum with 400 minus the difference
                                                ' handles the wrap at zero, so 395 and 5 are 10
                                                ' apart, not 390.
                                                diffExact = Math.Min(diffExact, 400 - diffExact)
                                                diffBefore = Math.Min(diffBefore, 400 - diffBefore)
                                                'Confirm which is the correct point
                                                If diffExact < diffBefore Then
                                                    secondPointIndex = firstPointIndex + 1
                                                Else
                                                    secondPointIndex = firstPointIndex - 1
                                                End If
                                            End If
                                        End If

                                        ' OK is returned only here, after TID and both indices are
                                        ' set.
                                        Return MapPromptStatus.OK 'user clicked successfully

                                    End If

                                End If

                            End If

                        End If

                    End Using

                End If

            Else
                Return MapPromptStatus.Error
            End If


        Catch ex As MgException
            ' Map server errors and all other exceptions are shown to the user and reported as
            ' Error instead of propagating.
            Application.MessageBox(ex.GetExceptionMessage)
            Return MapPromptStatus.Error
        Catch ex As System.Exception
            Application.MessageBox(ex.Message)
            Return MapPromptStatus.Error
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Prompts the user to point the feature on the map
    ''' </summary>
    ''' <param name="connectionHandle">Handle of the specific data connection FID comes from</param>
    ''' <param name="prompt">Prompt message for the user</param>
    Public Overrides Function GetPoint(ByVal connectionHandle As Integer, ByVal prompt As String) As MapPromptPointResult
        ' Digitizes one point in the viewer and returns it, transformed, as a
        ' MapPromptPointResult; a missing connection gives Error with no point.
        Dim sb As New Renritor.Forms.Web.Stream
        Dim errorStatus As MapPromptStatus = MapPromptStatus.Error
        Dim p As Point = Nothing

        Dim Connection As TBConnection = GetTBConnection(connectionHandle)
        If Connection Is Nothing Then Return New MapPromptPointResult(errorStatus, p)

        Dim it As New Renritor.Forms.Web.Interaction

        sb.AppendLine( _
            "var MainWindow=window.open('','Main" + Application.SessionId + "');")
        sb.AppendLine( _
            "var MapWindow=MainWindow.frames[1];")
        sb.AppendLine( _
            "if (MapWindow.getViewerStatus(0))")
        sb.AppendLine( _
            "{")
        ' The session id and snap settings are pushed to the viewer before TB_DigitizePoint
        ' starts.
        sb.AppendLine( _
            "  MapWindow.TB_MGSessionId='" + mSessionID.ToString + "';")
        sb.AppendLine( _
           "  MapWindow.TB_MGMapName='" + MapName.ToString + "';")
        sb.AppendFormatLine("  MapWindow.TB_MapSnapEnabled={0};", snapEnableWhileDigitizing.ToString.ToLower())
        sb.AppendFormatLine("  MapWindow.TB_MapSnapRadius={0};", mSnapRadius.ToString(Globalization.CultureInfo.InvariantCulture))
        sb.AppendLine( _
            "  MapWindow.focus();")

        ' The Interaction Guid links the viewer's digitize reply to this wait.
        sb.AppendLine( _
            "  MapWindow.TB_DigitizePoint('" + it.Guid + "');")
        sb.AppendLine( _
            "}")

        Application.Web.AddJavaScriptCode(sb.ToString)

        WriteMessage(prompt)
        ' Error is the result unless parsing and the transformation below both succeed.
        Dim res As New MapPromptPointResult(errorStatus, p)
        If it.Run Then
            Dim response As String = it.Value

            ' Esc gives Cancel and Return gives OK, both with a Nothing point, so an OK result can
            ' still have no point.
            If response.Contains("KeyPressing_Esc") Then
                Return New MapPromptPointResult(MapPromptStatus.Cancel, Nothing)
            End If

            If response.Contains("KeyPressing_Return") Then
                Return New MapPromptPointResult(MapPromptStatus.OK, Nothing)
            End If

            Dim z As Double = 0
            ' For a connection with dimension 3 the height is asked for through
            ' MapGuideEditorService; without that service or without an OK answer, z stays 0.
            If Connection.DefaultDimension = 3 Then
                Dim mapINputServuce As MapGuideEditorService = Application.Services.GetService(GetType(MapGuideEditorService))
                If mapINputServuce IsNot Nothing Then
                    Dim options As New Renritor.Map.PromptResults.MapPromptDoubleOptions(My.Resources.InputHeight)
                    options.DefaultValue = z
                    Dim xyzResult As Renritor.Map.PromptResults.MapPromptDoubleResult = mapINputServuce.GetNumber(options)
                    If xyzResult.Status = MapPromptStatus.OK Then
                        z = xyzResult.Value
                    End If
                End If
            End If

            ' The parser reads the raw reply using the map name and the shared site connection; a
            ' parse failure is shown to the user and returns Error.
            Dim results As New DigitizationResultParser(MapName, mSiteConnection, Application)
            If Not results.Parse(response) Then
                Application.MessageBox(My.Resources.MapInterfaceErrorInDigitiz)
                Return New MapPromptPointResult(MapPromptStatus.Error, p)
            End If

            ' The reply is replaced by the parser's text form, which EnCodePoint turns into a
            ' Point.
            response = results.ToString

            p = EnCodePoint(response)
            If p IsNot Nothing Then
                ' The point goes through CsTransformation; Z is set and OK returned only when
                ' Handle succeeds.
                Using trans As New CsTransformation(Me, Connection, False, True)
                    trans.Context = GetResourceStringForPoint(My.Resources.msgConvertingSelectedPointFailed, p.X, p.Y)
                    If trans.Valid Then
                        If trans.Handle(p, False) Then
                            p.Z = z
                            res = New MapPromptPointResult(MapPromptStatus.OK, p)
                        End If
                    End If
                End Using
            End If
        End If

        Return res
    End Function

    ''' <summary>
    ''' Converts a vector (x, y) to its length s and direction t in gon, counted counterclockwise
    ''' from the positive x axis over 0 to 400: (10,0) gives 0, (0,10) gives 100, (-10,0) gives 200
    ''' and (10,-10) gives 350.
    ''' </summary>
    Private Sub RecPol(ByVal y As Double, ByVal x As Double, ByRef t As Double, ByRef s As Double)

        s = Math.Sqrt(x * x + y * y)
        ' A zero x skips the arctangent; the quadrant term then gives 100 for positive y and 300
        ' for negative y.
        If x = 0 Then
            t = 0
        Else
            t = Math.Atan(y / x)
            t = t * 200 / (Math.Atan(1.0#) * 4)
        End If
        ' Adding 0.0001 to y makes a zero y count as positive, so (10,0) gives 0 and not 200.
        t = t + 200 - 100 * (Math.Sign(x) + 1) * Math.Sign(y + 0.0001)

    End Sub

    ''' <summary>
    ''' Converts a length s and a direction t in gon back to x and y; for example s = 10 and t = 100
    ''' give about (0, 10).
    ''' </summary>
    Private Sub PolRec(ByVal s As Double, ByVal t As Double, ByRef x As Double, ByRef y As Double)
        t = t * (Math.Atan(1.0#) * 4) / 200.0#
        x = s * Math.Cos(t)
        y = s * Math.Sin(t)
    End Sub

End Class
#End If    
