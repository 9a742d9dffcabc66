' Implements the interactive map operations for a MapGuide web viewer: measuring a distance to a
' point the user digitizes, asking for keywords or yes/no answers, and highlighting and zooming to
' features. Each operation builds JavaScript that opens the main browser window named after the
' application session id and takes its second frame as the map window. That script acts only when
' getViewerStatus(0) is true. The server then blocks in Interaction.Run until the browser returns
' a value tied to the interaction's Guid, and a reply containing "KeyPressing_Esc" counts as
' cancellation everywhere. MapGuide state (map, selection, session feature source) is reopened
' through the resource service after OpenSiteConnection(mSessionID) on each call. Highlighting
' runs ClearMapSelection, then CollectFeatures fills an MgSelection and a bounding cube, then
' ZoomGoTo and HighlightSelections.
Imports System.Text
Imports System.Xml
Imports Renritor.Collections.Generic
Imports Renritor.Forms
Imports Renritor.Forms.Web
Imports Renritor.Data
Imports Renritor.Graphic
Imports Renritor.Map.PromptResults
Imports Renritor.Map.CursorFeedback
Imports Renritor.Map
Imports Renritor.Map.Renderer
Imports Renritor.Services
Imports Renritor.CoordinateSystem.API
Imports System.Globalization


Imports OSGeo.MapGuide
Imports Renritor.Data.Tools

''' <summary>
''' This Class implements the Mapinterface for all calls from java - script functions
''' </summary>
''' <remarks></remarks>
Partial Public Class MapInterface
    Inherits Renritor.Map.MapInterface
    Implements Forms.WebClient.IMap


    ''' <summary>
    ''' Measures the distance from the given start point to a point the user digitizes, and returns
    ''' True with distance set on success. The start point is drawn as a temporary marker on a
    ''' session-only point layer so the user sees the origin, and the marker is removed again after
    ''' the prompt. The method returns False with distance 0 for a cancelled prompt, an unparsable
    ''' reply, a failed end-point conversion or any exception.
    ''' </summary>
    Public Overrides Function GetDistance(ByVal connectionHandle As Integer, _
                                          ByVal prompt As String, _
                                          ByVal dFromX As Double, _
                                          ByVal dFromY As Double, _
                                          ByRef distance As Double) As Boolean

        ' An unknown connection handle ends the call before any MapGuide service is created.
        Dim c As TBConnection = GetTBConnection(connectionHandle)
        If c Is Nothing Then
            Return False
        End If

        Dim featureService As MgFeatureService = Nothing
        Dim point_Layer As MgLayer = Nothing
        Dim res As Boolean
        Dim digitizationResParser As DigitizationResultParser
        Dim map As MgMap = Nothing
        Dim agfReaderWriter As MgAgfReaderWriter
        Dim g_Factory As MgGeometryFactory
        Dim point As MgPoint
        Dim propertiesColls As MgPropertyCollection
        Dim geomProperty As MgGeometryProperty
        Dim FCPropertie As MgStringProperty
        Dim FC As String
        Dim featureCommands As MgFeatureCommandCollection
        Dim insertCommand As MgInsertFeatures
        Dim resourceServ As MgResourceService = Nothing
        Dim v As MgLayerCollection
        Dim resStr As StringBuilder

        Try
            ' The site connection must be open before services can be created from
            ' mSiteConnection.
            If Not OpenSiteConnection(mSessionID) Then
                Return False
            End If
            resourceServ = mSiteConnection.CreateService(MgServiceType.ResourceService)
            featureService = mSiteConnection.CreateService(MgServiceType.FeatureService)

            map = New MgMap
            map.Open(resourceServ, MapName)

            v = map.GetLayers

            ' The marker layer name includes the session id so sessions do not share markers. The
            ' layer is created and inserted at the top on the first call, then reused on later
            ' calls; the same name is rebuilt later for the client refresh.
            Dim orientationLayerName = "COGO" & mSessionID & "Point"
            If Not v.Contains(orientationLayerName) Then
                point_Layer = CreateOrientationPointLayer(resourceServ, featureService, map, orientationLayerName)
                If Not point_Layer Is Nothing Then
                    v.Insert(0, point_Layer)
                    map.Save(resourceServ)
                End If
            Else
                point_Layer = v.GetItem(orientationLayerName)
            End If

            ' If layer creation returned nothing, there is nowhere to draw the origin, so the call
            ' fails with distance 0.
            If point_Layer Is Nothing Then
                distance = 0
                Return False
            End If

            ' Keeps the marker layer above all other layers even when it was found at another
            ' position.
            MoveLayerToFirst(v, point_Layer)

            featureCommands = New MgFeatureCommandCollection
            propertiesColls = New MgPropertyCollection() 'Holt die Informationen für alle FeldWerte

            ' The marker feature gets a Text property with the localized label and, below, a
            ' Location geometry in AGF form; both property names have to exist in the marker
            ' layer's feature class.
            FCPropertie = New MgStringProperty("Text", My.Resources.MapInterfaceFrom)
            propertiesColls.Add(FCPropertie)

            g_Factory = New MgGeometryFactory

            Using trans As New CsTransformation(Me, c, True, True)


                ' These copies keep the caller's start coordinates as passed in, before
                ' trans.Handle receives dFromX and dFromY; the distance is later computed from
                ' these copies.
                Dim Point1X As Double = dFromX
                Dim Point1Y As Double = dFromY

                trans.Context = GetResourceStringForPoint(My.Resources.msgConvertingDistanceOriginFailed, dFromX, dFromY)
                ' An invalid transformation or a failed conversion of the start point returns
                ' False before any marker is written.
                If Not trans.Valid OrElse Not trans.Handle(dFromX, dFromY) Then
                    Return False
                End If
                point = g_Factory.CreatePoint(g_Factory.CreateCoordinateXY(dFromX, dFromY))
                agfReaderWriter = New MgAgfReaderWriter
                geomProperty = New MgGeometryProperty("Location", agfReaderWriter.Write(point))
                propertiesColls.Add(geomProperty)

                FC = point_Layer.GetFeatureClassName()
                insertCommand = New MgInsertFeatures(FC, propertiesColls)
                featureCommands.Add(insertCommand)

                ' The collection holds the single insert command at this point, so the update
                ' runs. The feature source id follows Session:<session>//<layer
                ' name>.FeatureSource, so the layer name and its feature source name must stay
                ' aligned.
                If featureCommands.GetCount > 0 Then
                    Dim resourceID As New MgResourceIdentifier("Session:" & map.GetSessionId & "//" & point_Layer.GetName() & ".FeatureSource")
                    ReleaseReader(featureService.UpdateFeatures(resourceID, featureCommands, False), featureCommands)
                    point_Layer.SetVisible(True)
                    point_Layer.ForceRefresh()
                    map.Save(resourceServ)
                End If

                ' Has the client refresh the marker layer so the origin is visible before the
                ' prompt appears.
                ForceClientLayerFresh(orientationLayerName)

                ' Defaults for the cancel and no-interaction paths: without a digitized point the
                ' result is False with distance 0.
                res = False
                distance = 0.0
                resStr = New StringBuilder
                Dim interact As New Interaction()
                ' This redraw script is queued before Application.Refresh, ahead of the digitize
                ' script.
                resStr.AppendLine("var MainWindow=window.open('','Main" & Application.SessionId & "');")
                resStr.AppendLine("var MapWindow=MainWindow.frames[1];")
                resStr.AppendLine("if (MapWindow.getViewerStatus(0))")
                resStr.AppendLine("{")
                resStr.AppendLine("  MapWindow.TB_MGMapName='" & MapName.ToString() & "';")
                resStr.AppendLine("  MapWindow.focus();")
                resStr.AppendLine("  MapWindow.TBRefreshMap();")
                resStr.AppendLine("}")
                Application.Web.AddJavaScriptCode(resStr.ToString())

                Application.Refresh()

                ' Without an interaction channel no point can be digitized, so the method only
                ' removes the marker and returns False.
                If interact.IsAvailable Then
                    Dim javascript As New Stream
                    javascript.AppendLine("var MainWindow=window.open('','Main" & Application.SessionId & "');")
                    javascript.AppendLine("var MapWindow=MainWindow.frames[1];")
                    javascript.AppendLine("if (MapWindow.getViewerStatus(0))")
                    javascript.AppendLine("{")
                    javascript.AppendLine("  MapWindow.focus();")
                    javascript.AppendLine("  MapWindow.TB_MGSessionId='" & mSessionID.ToString() & "';")
                    javascript.AppendLine("  MapWindow.TB_MGMapName='" & MapName.ToString() & "';")
                    ' Snap settings are written as JavaScript literals: the boolean is lower-cased
                    ' to true or false, and the radius uses the invariant culture so a decimal
                    ' comma never appears in the script.
                    javascript.AppendFormatLine("MapWindow.TB_MapSnapEnabled={0};", snapEnableWhileDigitizing.ToString().ToLower())
                    javascript.AppendFormatLine("MapWindow.TB_MapSnapRadius={0};", mSnapRadius.ToString(CultureInfo.InvariantCulture))
                    ' TB_DigitizePoint receives the interaction Guid so the browser can hand the
                    ' clicked point back to the waiting interact.Run.
                    javascript.AppendLine("  MapWindow.TB_DigitizePoint('" & interact.Guid & "');")
                    javascript.AppendLine("}")
                    Application.Web.AddJavaScriptCode(javascript.ToString())

                    Me.WriteMessage(prompt)

                    ' Run blocks until the browser answers. A reply containing KeyPressing_Esc
                    ' means the user cancelled, which leaves res False.
                    If interact.Run() AndAlso Not interact.Value().Contains("KeyPressing_Esc") Then

                        digitizationResParser = New DigitizationResultParser(Me.MapName, mSiteConnection, Application)
                        ' A parse failure is thrown here and caught by this method's own Catch,
                        ' which turns it into False with distance 0.
                        If digitizationResParser.Parse(interact.Value) = False Then
                            Throw New System.Exception(My.Resources.MapInterfaceErrorOnParsingPoint)
                        End If

                        Dim result() As String
                        ' The parser text is split on "|" with X first and Y second; for example,
                        ' "100.5|200.25" gives dToX 100.5 and dToY 200.25. Val always reads a
                        ' period as the decimal separator and yields 0 for non-numeric text. If
                        ' there are fewer than two parts, res stays False.
                        result = Split(digitizationResParser.ToString, "|")
                        If result.GetLength(0) >= 2 Then
                            Dim dToX As Double = Val(result(0))
                            Dim dToY As Double = Val(result(1))

                            Using trans2 As New CsTransformation(Me, c, False, True)

                                trans2.Context = My.Resources.msgConvertingDistanceEndPointFailed
                                ' Only when the end point converts is the distance computed,
                                ' between the copied start coordinates and the converted end
                                ' point; otherwise the result is 0 and False.
                                If trans2.Valid AndAlso trans2.Handle(dToX, dToY) Then

                                    Dim v1 As New Coordinate(Point1X, Point1Y)
                                    Dim v2 As New Coordinate(dToX, dToY)
                                    distance = v1.CalculateDistance(v2)
                                    res = True
                                Else
                                    distance = 0.0
                                    res = False
                                End If

                            End Using


                        End If

                    End If

                End If


                ' The marker is removed on every path that reaches this point, whether the user
                ' picked a point, cancelled, or no interaction was available.
                RemoveAllFeaturesOnCogoLayer(map, point_Layer, resourceServ, featureService)


                Dim orientationFCName = "COGO" & mSessionID & "Point"
                ForceClientLayerFresh(orientationFCName)

                Dim jscode As New StringBuilder()
                jscode.AppendLine("var MainWindow=window.open('','Main" & Application.SessionId & "');")
                jscode.AppendLine("var MapWindow=MainWindow.frames[1];")
                jscode.AppendLine("if (MapWindow.getViewerStatus(0))")
                jscode.AppendLine("{")
                jscode.AppendLine("  MapWindow.TB_MGMapName='" & MapName.ToString() & "';")
                jscode.AppendLine("  MapWindow.TBRefreshMap();")

                ' In the Ajax viewer, the map document's ForceRefresh flag is reset after the
                ' redraw is requested.
                If Application.Web.WebViewerType = WebViewerType.Ajax Then
                    jscode.AppendLine("  var MGMap=MapWindow.getMap();")
                    jscode.AppendLine("  MGMap.Document.ForceRefresh=false;")
                End If

                jscode.AppendLine("}")
                Application.Web.AddJavaScriptCode(jscode.ToString())


                Return res

            End Using

        Catch
            ' Any exception, including a parse failure, gives False with distance 0 and disposes
            ' the services created so far.
            distance = 0.0

            If Not resourceServ Is Nothing Then
                resourceServ.Dispose()
                resourceServ = Nothing
            End If

            If Not featureService Is Nothing Then
                featureService.Dispose()
                featureService = Nothing
            End If

            Return False
        End Try

        Return False
    End Function


    ''' <summary>
    ''' Shows a command-line prompt with the given keywords in the viewer and returns the zero-based
    ''' index of the keyword the user typed, compared case-insensitively. It returns -1 when there
    ''' is no active document, no interaction channel, the user presses Esc, or the reply matches no
    ''' keyword. A null question or a null or empty list throws.
    ''' </summary>
    Public Overloads Overrides Function GetKeyword(ByVal question As String, ByVal keywordList() As String) As Integer

        If question Is Nothing Then
            Throw New ArgumentNullException("No question defined!")
        End If

        If keywordList Is Nothing OrElse keywordList.Length <= 0 Then
            Throw New ArgumentNullException("keyword is null or empty!")
        End If

        If Application.Documents.Active Is Nothing Then
            Return -1
        End If

        Dim interact As New Interaction()

        If Not interact.IsAvailable Then
            Application.MessageBox(My.Resources.MapInterfaceUseInteractionInfo)
            Return -1
        End If

        ApplyResources()

        Dim jsString As New StringBuilder()
        Dim keyString As New StringBuilder

        ' The first keyword is appended once on its own, and then every keyword follows with a "|"
        ' prefix; for {"Yes","No"} keyString becomes "Yes|Yes|No".
        For i As Integer = 0 To keywordList.Length - 1
            If (i = 0) Then keyString.Append(keywordList(i))
            keyString.Append("|" & keywordList(i))
        Next

        ' AppendFormat adds no line break, so this statement shares a line with the next one; the
        ' trailing semicolon keeps the script valid.
        jsString.AppendFormat("var MainWindow=window.open('','Main{0}');", Application.SessionId)
        jsString.AppendLine("var MapWindow=MainWindow.frames[1];")
        jsString.AppendLine("if (MapWindow.getViewerStatus(0))")
        jsString.AppendLine("{")
        ' TB_CmdLineExecute receives the interaction Guid, the prompt text, the "|"-joined keyword
        ' list and the first keyword as the default, each inside a double-quoted JavaScript
        ' string.
        jsString.AppendFormat(vbTab & "MapWindow.TB_CmdLineExecute(""{0}"",""{1}"",""{2}"",""{3}"");", interact.Guid, question, keyString.ToString(), keywordList(0))
        jsString.AppendLine("}")

        mApplication.Web.AddJavaScriptCode(jsString.ToString())

        If interact.Run() Then
            Dim keyw As String = interact.Value()

            If keyw.Contains("KeyPressing_Esc") Then Return -1

            ' For example, the reply "no" against {"Yes","No"} returns 1; a reply equal to no
            ' keyword falls through to -1.
            For i As Integer = 0 To keywordList.Length - 1
                If String.Compare(keyw, keywordList(i), True) = 0 Then
                    Return i
                End If
            Next
        End If

        Return -1

    End Function

    ''' <summary>
    ''' Runs the same prompt flow, driven by MapPromptKeywordOptions. Each keyword contributes its
    ''' display text, its local shortcut and its underscore-prefixed global shortcut to the accepted
    ''' list, and the trimmed reply is mapped back to a position through KeyWordList.IndexOf. The
    ''' early-exit cases return -1, as in the other overload.
    ''' </summary>
    Public Overloads Overrides Function GetKeyword(ByVal options As MapPromptKeywordOptions) As Integer

        If options.PromptMessage Is Nothing Then
            Throw New ArgumentNullException("No question defined!")
        End If

        If options.KeyWordList.Count <= 0 Then
            Throw New ArgumentNullException("keywordlist is empty!")
        End If

        If Application.Documents.Active Is Nothing Then
            Return -1
        End If

        Dim interact As New Interaction()

        If Not interact.IsAvailable Then
            Application.MessageBox(My.Resources.MapInterfaceUseInteractionInfo)
            Return -1
        End If

        ApplyResources()

        Dim keyString As String
        Dim jsString As StringBuilder
        Dim defaultKeyw As String
        Dim question As String

        ' For example, the message "Continue?" with display texts Yes and No becomes "Continue?
        ' [Yes/No]".
        If options.AppendKeywordsToMessage Then
            'add keywords here to the message
            question = options.PromptMessage & " [" & String.Join("/", options.KeyWordList.ToDisplayTextStringArray) & "]"
        Else
            question = options.PromptMessage
        End If

        'Add keywords to list
        'if we prompt the messages with their controlstring then
        'users are suprised and get hints for further searching
        Dim keywordList As New List(Of String)
        ' A keyword with display text "Yes", local shortcut "Y" and global shortcut "Yes" adds
        ' "Yes", "Y" and "_Yes". The local shortcut is skipped when an entry equal to it, ignoring
        ' case, is already in the list, for example when it matches its own display text.
        For Each keyword As MapPromptKeyWord In options.KeyWordList
            keywordList.Add(keyword.DisplayText)
            If Not keywordList.Contains(keyword.LocalNameShortCut, StringComparer.OrdinalIgnoreCase) Then
                keywordList.Add(keyword.LocalNameShortCut)
            End If
            keywordList.Add("_" & keyword.GlobalNameShortCut)
        Next

        keyString = String.Join("|", keywordList.ToArray)

        defaultKeyw = String.Empty

        ' Without an explicit default, the first keyword's display text is used, which is why an
        ' empty keyword list is rejected above.
        If options.Default Is Nothing Then
            'If no default keyword is set we use the first as default value
            defaultKeyw = options.KeyWordList.Item(0).DisplayText
        Else
            'default keywod value is available (checked in function defined)
            defaultKeyw = options.Default.DisplayText
        End If

        jsString = New StringBuilder()

        ' Unlike the other overload, AppendLine is chained here so each script statement gets its
        ' own line.
        jsString.AppendFormat("var MainWindow=window.open('','Main{0}');", Application.SessionId).AppendLine()
        jsString.AppendLine("var MapWindow=MainWindow.frames[1];")
        jsString.AppendLine("if (MapWindow.getViewerStatus(0))")
        jsString.AppendLine("{")
        jsString.AppendFormat(vbTab & "MapWindow.TB_CmdLineExecute(""{0}"",""{1}"",""{2}"",""{3}"");", interact.Guid, question, keyString, defaultKeyw).AppendLine()
        jsString.AppendLine("}")

        mApplication.Web.AddJavaScriptCode(jsString.ToString())

        If interact.Run() Then
            Dim keyw As String = interact.Value

            If keyw.Contains("KeyPressing_Esc") Then Return -1

            ' Leading and trailing blanks are removed before the lookup, so which accepted forms
            ' resolve to an index depends on how KeyWordList.IndexOf matches text.
            keyw = keyw.Trim
            Return options.KeyWordList.IndexOf(keyw)

        End If

        Return -1

    End Function

    ''' <summary>
    ''' This overload discards the abort flag, so a cancelled prompt and a "No" answer both return
    ''' False.
    ''' </summary>
    Public Overloads Overrides Function GetYesNo(ByVal question As String) As Boolean
        Dim noDummy As Boolean
        Return GetYesNo(question, noDummy)
    End Function

    ''' <summary>
    ''' Builds a two-keyword prompt with "Yes" at index 0 and "No" at index 1. It returns True only
    ''' for index 0, and sets aborted when GetKeyword reports -1, which covers Esc, no interaction
    ''' channel, no active document or no matching reply.
    ''' </summary>
    Public Overloads Overrides Function GetYesNo(ByVal question As String, ByRef aborted As Boolean) As Boolean
        Dim interact As New Interaction()

        Dim ko As New MapPromptKeywordOptions(question, Nothing)
        ko.KeyWordList.Add("Yes", My.Resources.KeyWordPrompt_Yes)
        ko.KeyWordList.Add("No", My.Resources.KeyWordPrompt_No)
        ko.DefaultKeyword = 0

        Dim res As Integer = GetKeyword(ko)
        If res = -1 Then
            'User aborted
            aborted = True
            'Result undefined - so we return simply false
            Return False
        End If

        'User has done his choice
        aborted = False

        Return (res = 0)

    End Function


    ''' <summary>
    ''' Highlights the given features in the viewer and zooms to them. Mode 0 only zooms to the
    ''' bounds of the features' geometries and sends an empty selection. Modes 1 and 2 also select
    ''' the features on the map layers through CollectFeatures. Values outside 0 to 2 throw, and the
    ''' method returns without zooming when no feature contributes bounds.
    ''' </summary>
    Public Overrides Sub HighlightFeaturesEx(ByVal connectionHandle As Integer, _
                                             ByVal fcFIDs As MapFeatureClassFIDs, _
                                             ByVal highlightMode As Integer, _
                                             ByVal zoomInfo As ZoomInformation)

        'Add all feature IDs to set to make the elements unique
        Dim allIDSet As New HashSet(Of Long)
        ' IDs are merged across feature classes without duplicates; for example, class A with
        ' {1,2} and class B with {2,3} give three IDs. From here on only the IDs are used, and the
        ' class keys are dropped.
        For Each fc As KeyValuePair(Of FeatureClass, ICollection(Of Long)) In fcFIDs
            For Each fid As Long In fc.Value
                allIDSet.Put(fid)
            Next
        Next

        Dim selecedFeatureCount As Integer = allIDSet.Count
        Dim fids() As Long = New Long(selecedFeatureCount - 1) {}

        Dim i As Integer = 0
        For Each fid As Long In allIDSet
            fids(i) = fid
            i += 1
        Next

        If highlightMode < 0 OrElse highlightMode > 2 Then
            Throw New ArgumentOutOfRangeException("highlightMode", highlightMode, "highlightMode must be 1 or 2")
        End If

        ' Empty input returns before the current viewer selection is cleared.
        If fids Is Nothing OrElse fids.Length < 1 Then
            Return
        End If

        ' The old selection is cleared before collecting, so if nothing is found afterwards the
        ' viewer is left with no selection.
        ClearMapSelection()

        Dim resourceService As MgResourceService = mSiteConnection.CreateService(MgServiceType.ResourceService)

        If Not OpenSiteConnection(mSessionID) Then
            Return
        End If

        Dim map As MgMap = New MgMap()
        map.Open(resourceService, MapName.ToString())

        Dim selectSet As New MgSelection(map)

        Dim BoundCube As New BoundingCube

        ' Only mode 0 uses this connection directly; CollectFeatures resolves the handle itself.
        Dim connection As TBConnection = GetTBConnection(connectionHandle)

        If highlightMode > 0 Then
            ' CollectFeatures adds to this count and rejects a negative start, so it is reset to 0
            ' after having held the number of unique IDs.
            selecedFeatureCount = 0
            CollectFeatures(connectionHandle, fids, selectSet, BoundCube, selecedFeatureCount)
            If selecedFeatureCount = 0 Then
                Return
            End If
        Else
            ' highlightMode == 0
            Dim foundFeatures As New FeatureList(connection, fids, True)
            Dim hasBounds As Boolean = False
            ' Features that are missing or have no geometry are skipped; the bounds grow only from
            ' real geometries.
            For Each currentFeature As Feature In foundFeatures
                If Not currentFeature Is Nothing AndAlso Not currentFeature.Geometry Is Nothing Then
                    BoundCube.UpdateBounds(currentFeature.Geometry.Bounds)
                    hasBounds = True
                End If
            Next
            If Not hasBounds Then
                Return
            End If
        End If

        ' The view is moved before the highlight script is queued.
        ZoomGoTo(connectionHandle, BoundCube, zoomInfo)

        HighlightSelections(selectSet, resourceService, MapName.ToString)

    End Sub

    ''' <summary>
    ''' Empties the viewer selection for the current map. In the Ajax viewer the browser clears it
    ''' itself. Otherwise an empty FeatureSet is saved into the stored session selection and the map
    ''' is redrawn. If the site connection cannot be opened on that path, the method returns without
    ''' queueing any script.
    ''' </summary>
    Private Sub ClearMapSelection()

        Dim jsRes As New StringBuilder
        jsRes.AppendFormat("var MainWindow=window.open('','Main{0}');", Application.SessionId)
        jsRes.AppendLine("var MapWindow=MainWindow.frames[1];")
        jsRes.AppendLine("if (MapWindow.getViewerStatus(0))")
        jsRes.AppendLine("{")
        jsRes.AppendFormat(vbTab & vbTab & "MapWindow.TB_MGMapName='{0}';", MapName.ToString())
        If Application.Web.WebViewerType = WebViewerType.Ajax Then
            jsRes.AppendLine(vbTab & vbTab & "MapWindow.TB_ClearSelection();")
        Else
            Dim resourceService As MgResourceService = mSiteConnection.CreateService(MgServiceType.ResourceService)

            If Not OpenSiteConnection(mSessionID) Then
                Return
            End If

            Dim map As MgMap = New MgMap()
            map.Open(resourceService, MapName)

            Dim selectSet As New MgSelection(map)
            If Not selectSet Is Nothing Then
                selectSet.Open(resourceService, MapName)
                ' A FeatureSet of size 0 with no layers is an empty selection, and saving it
                ' replaces the stored selection.
                Dim xml As String = "<FeatureSet size=""0""></FeatureSet>"
                selectSet.FromXml(xml)
                selectSet.Save(resourceService)
            End If
            jsRes.AppendLine(vbTab & vbTab & "MapWindow.TBRefreshMap();")
        End If
        jsRes.AppendLine("}")
        Application.Web.AddJavaScriptCode(jsRes.ToString())
    End Sub

    ''' <summary>
    ''' Sends the contents of an MgSelection to the viewer's TB_HighlightExecute as an XML string;
    ''' any null argument throws ArgumentNullException. Only the inner XML of the first FeatureSet
    ''' element is kept, then rewrapped with an XML declaration and a size attribute.
    ''' </summary>
    Private Sub HighlightSelections(ByVal selectSet As MgSelection, _
                                    ByVal resourceService As MgResourceService, _
                                    ByVal selectionMapName As String)

        If selectSet Is Nothing OrElse resourceService Is Nothing OrElse selectionMapName Is Nothing Then
            Throw New ArgumentNullException()
        End If

        Dim jsRes As New StringBuilder
        jsRes.AppendFormat("var MainWindow=window.open('','Main{0}');", Application.SessionId)
        jsRes.AppendLine("var MapWindow=MainWindow.frames[1];")
        jsRes.AppendLine("if (MapWindow.getViewerStatus(0))")
        jsRes.AppendLine("{")
        jsRes.AppendFormat(vbTab & vbTab & "MapWindow.TB_MGMapName='{0}';", MapName.ToString())

        Dim featuresets As String = ""
        Dim xmlDescriptor As XmlDocument = New XmlDocument()
        xmlDescriptor.LoadXml(selectSet.ToXml())

        ' The selection XML has to contain a FeatureSet element; otherwise featureSetNode is
        ' Nothing and reading InnerXml fails.
        Dim featureSetNode As XmlNode = xmlDescriptor.GetElementsByTagName("FeatureSet").Item(0)
        ' The size counts every ID element in the document; for example, two layers with three and
        ' two IDs give size 5.
        Dim featureSetSizeNode As Object = xmlDescriptor.GetElementsByTagName("ID").Count

        featuresets = featureSetNode.InnerXml
        ' Double quotes are backslash-escaped because the XML goes inside a double-quoted
        ' JavaScript string; for example, id="x" becomes id=\"x\". The wrapper below is written
        ' with its quotes already escaped for the same reason.
        featuresets = featuresets.Replace("""", "\""")

        featuresets = String.Format("<?xml version=\""1.0\"" encoding=\""UTF-8\""?>" & _
                                    "<FeatureSet size=\""{0}\"">{1}</FeatureSet>", Convert.ToString(featureSetSizeNode, CultureInfo.InvariantCulture), featuresets)
        jsRes.AppendFormat("  MapWindow.TB_HighlightExecute(""{0}"");", featuresets)
        jsRes.AppendLine("}")
        Application.Web.AddJavaScriptCode(jsRes.ToString())

    End Sub

    ''' <summary>
    ''' Adds the given features to the MgSelection on each map layer that shows their feature class,
    ''' widens bound by each feature's geometry bounds, and counts each feature with geometry once.
    ''' Layers belong to the document when their feature class name contains its data source name.
    ''' Features without geometry, and features whose class has no layer, are reported in message
    ''' boxes. If the site connection cannot be opened, all ByRef arguments are cleared.
    ''' </summary>
    Private Sub CollectFeatures(ByVal connectionHandle As Integer, _
                                ByRef fids() As Long, _
                                ByRef selection As MgSelection, _
                                ByRef bound As BoundingCube, _
                                ByRef selecedFeatureCount As Integer)

        ' Empty ID arrays and negative starting counts are rejected; HighlightFeaturesEx passes a
        ' count of 0.
        If fids.Length <= 0 OrElse selecedFeatureCount < 0 Then
            Throw New ArgumentException(My.Resources.ArgumentErrorAtSelectionFeatures)
        End If

        Dim dataSource As String = GetDocument(GetTBConnection(connectionHandle)).Name

        ' checkList starts with the unique IDs, and matched ones are removed below, so what
        ' remains are the features whose class has no map layer.
        Dim checkList As New List(Of Long)
        For Each fid As Long In fids
            If Not checkList.Contains(fid) Then
                checkList.Add(fid)
            End If
        Next

        Dim resourceService As MgResourceService = mSiteConnection.CreateService(MgServiceType.ResourceService)

        If Not OpenSiteConnection(mSessionID) Then
            fids = Nothing
            selection = Nothing
            bound = Nothing
            selecedFeatureCount = 0
            Return
        End If

        Dim map As MgMap = New MgMap()
        map.Open(resourceService, MapName)

        Dim layers As MgLayerCollection = map.GetLayers()
        ' Each entry pairs a layer index with an upper-cased table name, so one table can map to
        ' several layers, and a view layer adds one entry per table behind it.
        Dim triArray As New TripletArray(layers.Count)
        Dim tripleIdx As Integer = 0

        Dim olevw As Views = GetViews(connectionHandle)

        Dim dictExtendedNames As Dictionary(Of String, String) = GetExtendedFCs(map, dataSource)

        For i As Integer = 0 To layers.Count - 1
            Dim v As MgLayer = layers.Item(i)
            Dim olefc As String = ""
            Dim fcName As String = v.GetFeatureClassName()
            ' The data source match ignores case. StrSplit with ":" fills olefc, which is then
            ' resolved as a view, an extended name or a plain table name.
            If fcName.ToUpper.Contains(dataSource.ToUpper) Then
                Renritor.Forms.Tools.StrSplit(fcName, olefc, ":")

                If olevw.IsView(olefc.Trim.ToUpper) Then
                    Dim names() As String = olevw.GetTableNames(olefc.Trim.ToUpper)
                    For Each n As String In names
                        triArray.SetValue(tripleIdx, i, n.Trim.ToUpper)
                        tripleIdx = tripleIdx + 1
                    Next
                ElseIf dictExtendedNames.ContainsKey(olefc) Then
                    triArray.SetValue(tripleIdx, i, dictExtendedNames(olefc))
                    tripleIdx = tripleIdx + 1
                Else
                    triArray.SetValue(tripleIdx, i, olefc.Trim.ToUpper)
                    tripleIdx = tripleIdx + 1
                End If
            End If
        Next

        Dim foundFeatures As New FeatureList(GetTBConnection(connectionHandle), fids, True)
        Dim lstNoGeomFID As String = ""
        For Each currentFeature As Feature In foundFeatures
            ' All layer indices registered for the feature's upper-cased class name are returned;
            ' an empty list means no layer shows that class, so the FID stays in checkList.
            Dim index As List(Of Integer) = triArray.GetIntsViaStr(currentFeature.FeatureClass.Name.Trim.ToUpper)
            If index.Count <> 0 Then
                If Not currentFeature.Geometry Is Nothing Then
                    For Each i As Integer In index
                        Dim v As MgLayer = layers.Item(i)
                        ' The FID passes through its invariant string form to Int64 for
                        ' AddFeatureIdInt64. The feature is added once per matching layer but
                        ' counted only once.
                        selection.AddFeatureIdInt64(v, v.GetFeatureClassName(), CLng(currentFeature.FID.ToString(CultureInfo.InvariantCulture)))
                    Next
                    bound.UpdateBounds(currentFeature.Geometry.Bounds)
                    selecedFeatureCount = selecedFeatureCount + 1
                Else
                    ' One fixed message is kept no matter how many features lack geometry, and
                    ' those features go into neither the selection nor the bounds. Their FID is
                    ' still removed from checkList because a layer for their class exists.
                    lstNoGeomFID = My.Resources.MapinterfaceSomeFeatureToBeHighlighted
                End If
                checkList.Remove(currentFeature.FID)
            End If
        Next

        Dim normalFellowString As String = ""

        ' The remaining IDs are loaded again only to name their feature classes; each name is
        ' added upper-cased on its own line unless the text already contains it.
        If checkList.Count > 0 Then
            Dim fList As New FeatureList(GetTBConnection(connectionHandle), checkList.ToArray, True)
            For Each fe As Feature In fList
                If Not normalFellowString.Contains(fe.FeatureClass.Name.ToUpper) Then
                    normalFellowString = normalFellowString & fe.FeatureClass.Name.ToUpper & ControlChars.NewLine
                End If
            Next
        End If

        If lstNoGeomFID.Length > 0 Then
            Application.MessageBox(lstNoGeomFID)
        End If

        If normalFellowString.Length > 0 Then
            Application.MessageBox(My.Resources.MapInterfaceTheLayers & normalFellowString & My.Resources.MapInterfaceCannotBeFound, _
                                   My.Resources.MapInterfaceLayersNotFoundInMap)
        End If

        ' Only the resource service created here is disposed; the selection, bounds and count
        ' filled here stay with the caller.
        If Not resourceService Is Nothing Then
            resourceService.Dispose()
            resourceService = Nothing
        End If

    End Sub

End Class
