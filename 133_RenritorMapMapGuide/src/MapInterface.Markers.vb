Imports System.Collections.Generic
Imports System.Text

Imports Renritor.Config
Imports Renritor.Connection
Imports Renritor.Data
Imports Renritor.DataTools
Imports Renritor.Forms
Imports Renritor.Genuine
Imports Renritor.Graphic
Imports Renritor.Map.PromptResults
Imports Renritor.Services
Imports Renritor.Settings

Imports OSGeo.MapGuide
Imports System.IO
Imports System.Collections
Imports System.Xml
Imports System.Globalization

Partial Public Class MapInterface
  Inherits Map.MapInterface
  Implements Forms.WebClient.IMap

#Region " Fields "

#End Region ' Fields

#Region " Private Methods "

  ''' <summary>
  ''' Get a reformatted extended FC list from web's layer defination
  ''' </summary>
  ''' <param name="mgMap"></param>
  ''' <param name="dataStoreName"></param>
  ''' <returns></returns>
  ''' <remarks>
  ''' Organize the extended FC list as:
  ''' {key}--DataStoreName  {value}--Dictionary
  ''' dictionary{key}--associateName {value}--FeatureClassName
  ''' <example>{Point} {{Point}, {MarkInOut}} </example>
  ''' </remarks>
  Private Function GetExtendedFCs(ByVal mgMap As MgMap, _
                                  ByVal dataStoreName As String) As _
                  Dictionary(Of String, String)
      Dim dataStoreFCs As Dictionary(Of String, String) = Nothing
      Dim currentMapName As String
      Dim UnionFCkey2DataStoresValue As Dictionary( _
          Of String, Dictionary(Of String, String))
      'Get this map's name
      currentMapName = mgMap.GetName()
      'Get this map's related featureClasses
      If Not Me.extendedFCsList.ContainsKey(currentMapName) Then
          ' Data store keys ignore case, so later TryGetValue lookups ignore case as well. The
          ' first-call match below uses ToLower instead.
          UnionFCkey2DataStoresValue = New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.CurrentCultureIgnoreCase)
          Dim fcArray As ArrayList = New ArrayList()
          Dim layer As MgLayer
          For Each layer In mgMap.GetLayers()
              Dim layerSourceId As String = layer.GetFeatureSourceId()
              ' Layers sharing a feature source are read once. Contains on an ArrayList compares
              ' strings with case.
              If Not fcArray.Contains(layerSourceId) Then
                  fcArray.Add(layerSourceId)
              End If
          Next 'layer

          'these featureSources can be different data stores
          Dim svc As MgResourceService = mSiteConnection.CreateService(MgServiceType.ResourceService)
          Dim fcId As String
          For Each fcId In fcArray
              Dim fcByteReader As MgByteReader = svc.GetResourceContent(New MgResourceIdentifier(fcId))
              'Store to Temp file
              Dim tempFile As String = Path.GetTempFileName()
              'Write to file
              fcByteReader.ToFile(tempFile)
              fcByteReader.Dispose()
              'Load as XML
              Dim doc As XmlDocument = New XmlDocument()
              ' With no resolver, the loaded resource XML cannot pull in external DTDs or
              ' entities during Load.
              doc.XmlResolver = Nothing
              doc.Load(tempFile)
              Try
                  ' The temp file is already read into doc, so a failed delete is ignored and
                  ' only leaves the file behind.
                  File.Delete(tempFile)
              Catch exp As IOException
              End Try

              'Find the right node (FeatureSource)
              If doc.GetElementsByTagName("FeatureSource").Count > 0 Then
                  Dim source As XmlNode = doc.SelectSingleNode("descendant::Parameter[Name='DataStore']/Value")
                  'Find the associateTable Node
                  If Not source Is Nothing Then
                      Dim dataStoreName1 As String = source.InnerText

                      Dim key2FCvalue As Dictionary(Of String, String) = _
                      New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)

                      Dim extExtends As XmlNode
                      For Each extExtends In doc.GetElementsByTagName("Extension")
                          Dim associateFeatureTable As String = String.Empty
                          Dim featureClass As XmlNode = extExtends.SelectSingleNode("./FeatureClass")
                          Forms.Tools.StrSplit(featureClass.InnerText, associateFeatureTable, ":")
                          ' A missing FeatureClass or Name node throws NullReferenceException. A
                          ' duplicate extension name throws ArgumentException.
                          key2FCvalue.Add(extExtends.SelectSingleNode("./Name").InnerText, _
                              associateFeatureTable)
                      Next 'extExtends

                      ' A second feature source naming the same data store replaces the
                      ' earlier entry here, because the dictionary compares keys ignoring
                      ' case.
                      UnionFCkey2DataStoresValue(dataStoreName1) = key2FCvalue
                      ' The cache is filled for every data store in the map on this first call,
                      ' even when none matches dataStoreName; later calls only do a lookup.
                      If dataStoreName1.ToLower() = dataStoreName.ToLower() Then
                          dataStoreFCs = key2FCvalue
                      End If
                  End If
              End If
          Next 'fcId
          'Add them into extendedFCslist
          Me.extendedFCsList.Add(currentMapName, UnionFCkey2DataStoresValue)
      Else
          Me.extendedFCsList.Item(currentMapName).TryGetValue(dataStoreName, dataStoreFCs)
      End If
      Return dataStoreFCs
  End Function


#End Region ' Private Methods

#Region "Implement of IMap"

#Region " Marker "

  ''' <summary>
  ''' Draws a point symbol on the specified FIDs.
  ''' </summary>
  ''' <param name="connectionHandle">Connection handle.</param>
  ''' <param name="FIDs">The specified FIDs.</param>
  ''' <param name="symbolName">Name of symbol.</param>
  ''' <remarks></remarks>
  Public Overrides Sub MarkPoints(ByVal connectionHandle As Integer, ByVal FIDs() As Long, ByVal symbolName As String)
    Dim mapConnection As TBConnection = GetTBConnection(connectionHandle)
    'Bug 1513  
    Dim span As BoundingCube
    If mapConnection Is Nothing Then
      Return
    End If
    ' i indexes the collected values in the copy loop.
    Dim i As Integer
    Dim coordinates() As Double
    Dim tmplist As List(Of Double)
    Dim fList As New FeatureList(mapConnection, FIDs, True)

    span = Nothing

    If Not OpenSiteConnection(mSessionID) Then Exit Sub
    mMarkSymbol = symbolName
    tmplist = New List(Of Double)
    ' Each feature contributes the centre of its bounds as an x,y pair. For example, centres
    ' (10,20) and (30,40) give {10, 20, 30, 40}. Features without geometry are skipped.
    For Each feat As Feature In fList
      If Not feat.Geometry Is Nothing Then
        span = feat.Geometry.Bounds
        tmplist.Add((span.CenterPoint).X)
        tmplist.Add((span.CenterPoint).Y)
      End If
    Next
    ' When no feature had geometry this is ReDim (0 To -1), which gives an empty array; the
    ' message box below then runs instead of the overload.
    ReDim coordinates(0 To tmplist.Count - 1)
    For i = 0 To tmplist.Count - 1
      coordinates(i) = tmplist(i)
    Next
    If tmplist.Count = 0 Then
      'all elements are not in valid extent
      Application.MessageBox(My.Resources.MapInterfaceNoFeatureFound)
    Else
      MarkPoints(connectionHandle, coordinates, symbolName)
    End If
  End Sub

  ''' <summary>
  ''' Draws a point symbol on the specified coordinates.
  ''' </summary>
  ''' <param name="connectionHandle">Connection handle.</param>
  ''' <param name="coordinates">The specified coordinates.</param>
  ''' <param name="symbolName">Name of symbol.</param>
  ''' <remarks>If using a MG map, symbolName will not be used.</remarks>
  Public Overrides Sub MarkPoints(ByVal connectionHandle As Integer, ByVal coordinates() As Double, ByVal symbolName As String)
    Dim mapConnection As TBConnection = GetTBConnection(connectionHandle)
    Dim transformation As CsTransformation

    ' Return immediately if no document opened.
    If mapConnection Is Nothing Then
      Exit Sub
    End If

    If Not OpenSiteConnection(mSessionID) Then Exit Sub

    mMarkSymbol = symbolName

    Dim px As Double, py As Double
    Dim j As Integer
    Dim flag As Boolean
    'Bug 2712, correct the calling of symbol point layer
    flag = False
    transformation = New CsTransformation(Me, mapConnection, True, True)

    Try
      If transformation.Valid Then

        Try

          ' Construct a symbol point layer.
          If symbolPointLayer Is Nothing Then
            symbolPointLayer = New ClientSymbolLayer(mSessionID, "symbolMarker", mApplication, mSiteConnection)
          End If

          symbolPointLayer.SymbolLibrary = mApplication.Workspace.WebSymbolLibrary
          symbolPointLayer.SymbolName = mApplication.Workspace.WebSymbolName
          ' Create runs on every call, before any symbol is added.
          symbolPointLayer.Create(mSiteConnection)
          'bug 2175, create will force refresh
          'bug 2322, the create function will call apply resource which is very slow, type is changed to Mg(layer)

          ' Add the points.
          For j = 0 To Fix(coordinates.Length / 2) - 1

            px = coordinates(2 * j)
            py = coordinates(2 * j + 1)

            ' Only points the transformation accepts get a symbol; the rest are skipped
            ' silently.
            If transformation.Handle(px, py) Then
              ' Symbol names are mMarkSymbol plus a running counter, so they stay distinct until
              ' UnmarkPoints resets the counter to 1.
              symbolPointLayer.AddSymbol(mSiteConnection, _
                  mMarkSymbol + markingCounter.ToString(), _
                  px, py)
              markingCounter = markingCounter + 1
              ' The browser refresh below is queued only if at least one symbol was added.
              flag = True
            End If
          Next

        Catch ex As MgException
          Application.MessageBox(ex.Message)
        Catch ex As System.Exception
          ' Coordinate-system failures are recognised by message text, because they do not
          ' arrive here as MgException.
          If ex.Message.Contains("MgInvalidCoordinateSystemException") Then
            Dim coordMsg As String = String.Format(My.Resources.PleaseSpecifyCoordinateSystem, ex.Message)
            Application.MessageBox(coordMsg)
          Else
            Application.MessageBox(ex.Message)
          End If
        End Try
      End If
    Finally
      ' Disposed on every path, including an invalid transformation and caught exceptions.
      If Not transformation Is Nothing Then
        transformation.Dispose()
      End If
    End Try

    If flag Then
      'follow the ForceLayerFresh
      'if MapWindow is opened then execute a JS
      Dim sb As StringBuilder
      sb = New StringBuilder()
      ' Opening with an empty URL and a known window name returns the existing main window
      ' instead of loading a page; frames[1] is the map frame.
      sb.AppendLine("var MainWindow=window.open('','Main" + Application.SessionId + "');")
      sb.AppendLine("var MapWindow=MainWindow.frames[1];")
      sb.AppendLine("if (MapWindow.getViewerStatus(0))")
      sb.AppendLine("{")
      sb.AppendLine("  MapWindow.TB_MGMapName='" + MapName.ToString() + "';")
      sb.AppendLine("  MapWindow.TBRefreshMap();")
      sb.AppendLine("}")
      Me.mApplication.Web.AddJavaScriptCode(sb.ToString())
      'Bug 2063 end
    End If

  End Sub

  ''' <summary>
  ''' Deletes all point symbols from the map.
  ''' </summary>
  ''' <param name="connectionHandle">Connection handle.</param>
  ''' <remarks></remarks>
  Public Overrides Sub UnmarkPoints(ByVal connectionHandle As Integer)
    If Not OpenSiteConnection(mSessionID) Then Exit Sub
    Dim sb As StringBuilder
    sb = New StringBuilder()
    sb.AppendLine("var MainWindow=window.open('','Main" + Application.SessionId + "');")
    sb.AppendLine("var MapWindow=MainWindow.frames[1];")
    sb.AppendLine("if (MapWindow.getViewerStatus(0))")
    sb.AppendLine("{")
    sb.AppendLine("  MapWindow.TB_MGMapName='" + MapName.ToString() + "';")
    sb.AppendLine("  MapWindow.TB_ClearSelection();")
    'bug 2175, follow the ForceLayerFresh
    Try
      ' The "{" opened above must always be closed, so every exit path appends "}" before the
      ' script is queued, including this early exit and the Catch path.
      If symbolPointLayer Is Nothing Then
        sb.AppendLine("}")
        Me.mApplication.Web.AddJavaScriptCode(sb.ToString())
        Exit Sub
      End If
      symbolPointLayer.Create(mSiteConnection)
      symbolPointLayer.RemoveAllSymbol(mSiteConnection)
      ' Only this overload resets the counter. The coordinate overload keeps numbering from
      ' where it was.
      markingCounter = 1
      'remain bug 2006
      ForceClientLayerFresh("symbolMarker")
      'bug 1043, forceclientlayerFresh could affect the whole map, which is not good
      'bug 1480, deside to cancel the forcelayerFresh
      sb.AppendLine("  MapWindow.TBRefreshMap();")
      If Application.Web.WebViewerType = Renritor.Forms.WebViewerType.AJAX Then
        'local ajaxviewer can use web method
        sb.AppendLine("  var MGMap=MapWindow.getMap();")
        ' Clears the document-wide refresh flag after TBRefreshMap for the AJAX viewer.
        sb.AppendLine("  MGMap.Document.ForceRefresh=false;")
      End If
    Catch ex As System.Exception
      Application.MessageBox(String.Format(My.Resources.MapInterfaceCantAccess, ex.ToString()))
    End Try
    sb.AppendLine("}")
    Me.mApplication.Web.AddJavaScriptCode(sb.ToString())
  End Sub

  ''' <summary>
  ''' Deletes all point symbols from the map, where
  ''' the symbols are near to the specified coordinates.
  ''' </summary>
  ''' <param name="connectionHandle">Connection handle.</param>
  ''' <param name="coordinates">The coordinates.</param>
  ''' <param name="tolerance">The tolerance.</param>
  ''' <remarks></remarks>
  Public Overrides Sub UnmarkPoints(ByVal connectionHandle As Integer, ByVal coordinates() As Double, ByVal tolerance As Double)
    If Not OpenSiteConnection(mSessionID) Then Exit Sub
    Dim sb As StringBuilder
    sb = New StringBuilder()
    sb.AppendLine("var MainWindow=window.open('','Main" + Application.SessionId + "');")
    sb.AppendLine("var MapWindow=MainWindow.frames[1];")
    sb.AppendLine("if (MapWindow.getViewerStatus(0))")
    sb.AppendLine("{")
    sb.AppendLine("  MapWindow.TB_MGMapName='" + MapName.ToString() + "';")
    sb.AppendLine("  MapWindow.TB_ClearSelection();")
    Try
      If symbolPointLayer Is Nothing Then
        sb.AppendLine("}")
        Me.mApplication.Web.AddJavaScriptCode(sb.ToString())
        Exit Sub
      End If
      symbolPointLayer.Create(mSiteConnection)
      ' Symbols near the coordinates within tolerance are removed; markingCounter is left
      ' unchanged.
      symbolPointLayer.RemoveSymbol(mSiteConnection, coordinates, tolerance)
      ForceClientLayerFresh("symbolMarker")
      'bug 1480, deside to cancel the forcelayerFresh
      sb.AppendLine("  MapWindow.TBRefreshMap();")
      If Application.Web.WebViewerType = Renritor.Forms.WebViewerType.AJAX Then
        'local ajaxviewer can use web method
        sb.AppendLine("  var MGMap=MapWindow.getMap();")
        sb.AppendLine("  MGMap.Document.ForceRefresh=false;")
      End If
    Catch ex As System.Exception
      Application.MessageBox(String.Format(My.Resources.MapInterfaceCantAccess, ex.ToString()))
    End Try
    sb.AppendLine("}")
    Me.mApplication.Web.AddJavaScriptCode(sb.ToString())
  End Sub

  ''' <summary>
  ''' Writes a message in the status bar 
  ''' and raises the MessageReceived event.
  ''' </summary>
  ''' <param name="message">Message.</param>
  Public Overrides Sub WriteMessage(ByVal message As String)
    Dim cancelArgs As Forms.Events.CancelEventArgs

    ' A Nothing message is dropped without raising MessageReceived.
    If message Is Nothing Then
      Exit Sub
    End If

    ' Fire the MessageReceived event.
    cancelArgs = New Forms.Events.CancelEventArgs()
    cancelArgs.Cancel = False
    Me.OnMessageReceived(False, message, cancelArgs)

    ' A handler that sets Cancel stops the status-bar write completely.
    If Not cancelArgs.Cancel Then

      ' Format the message.
      message = message.Trim()
      ' The pattern tries \n before \r, so the "\n\r" alternative never matches on its own. A
      ' CRLF becomes two spaces.
      message = System.Text.RegularExpressions.Regex.Replace(message, "\n|\r|\n\r", " ")
      message = Forms.Tools.ToHtml(message)

      ' Write the message in the status bar.
      Dim sb As StringBuilder
      sb = New StringBuilder()
      sb.AppendLine("var MainWindow=window.open('','Main" + Me.mApplication.SessionId + "');")
      sb.AppendLine("var MapWindow=MainWindow.frames[1];")
      sb.AppendLine("MapWindow.SetWebStatusMsg(""" + message.ToString() + """);")
      Me.mApplication.Web.AddJavaScriptCode(sb.ToString())
    End If

  End Sub

  ''' <summary>
  ''' Writes a message in the status bar 
  ''' and, if hintImportant is true, shows a message box.
  ''' </summary>
  ''' <param name="message">Message.</param>
  ''' <param name="hintImportant">Specifies if it is an important message.</param>
  Public Overrides Sub WriteMessage(ByVal message As String, ByVal hintImportant As Boolean)

    ' An important message goes to a message box only, never to the status bar.
    If hintImportant Then
      Dim cancelArgs As Forms.Events.CancelEventArgs

      ' Fire the MessageReceived event.
      cancelArgs = New Forms.Events.CancelEventArgs()
      cancelArgs.Cancel = False
      Me.OnMessageReceived(True, message, cancelArgs)

      If Not cancelArgs.Cancel Then
        Application.MessageBox(message, ProductInfo.WebProductName)
      End If

    Else

      Me.WriteMessage(message)

    End If

  End Sub

  ''' <summary>
  ''' Waits for an user's selection of a feature
  ''' and handles the result.
  ''' </summary>
  ''' <param name="prompt">Prompt.</param>
  ''' <param name="arrHandles">Handles of the connections to the affected databases will be returned here.</param>
  ''' <param name="arrFIDs">The selected FIDs will be returned here.</param>
  ''' <param name="arrTabIDs">The numbers of the affected tables will be returned here.</param>
  ''' <returns>1 if successful.</returns>
  Public Overrides Function GetLinkInfo(ByVal prompt As String, _
                                        ByRef arrHandles() As Integer, _
                                        ByRef arrFIDs() As Long, _
                                        ByRef arrTabIDs() As Long) As PromptResults.MapPromptStatus
    Dim status As Renritor.Map.PromptResults.MapPromptStatus
    status = GetLinkInfoInner(prompt, arrHandles, arrFIDs, arrTabIDs, False)
    Return status
  End Function

  ''' <summary>
  ''' returnViews is only passed through to SelectionToFid; the public GetLinkInfo always passes
  ''' False.
  ''' </summary>
  Friend Shadows Function GetLinkInfoInner(ByVal prompt As String, _
                                        ByRef arrHandles() As Integer, _
                                        ByRef arrFIDs() As Long, _
                                        ByRef arrTabIDs() As Long, ByVal returnViews As Boolean) As PromptResults.MapPromptStatus
    ' Initialization.
    Dim javaScript As New StringBuilder
    Dim selectionGuid As String
    Dim interact As New Forms.Web.Interaction()

    If Not interact.IsAvailable() Then

      Application.MessageBox(My.Resources.MapInterfaceUseInteractionInfo)
      Return MapPromptStatus.ExError

    Else
      ApplyResources()
      selectionGuid = interact.Guid

      javaScript.AppendLine("var MainWindow=window.open('','Main" + Application.SessionId + "');")
      javaScript.AppendLine("var MapWindow=MainWindow.frames[1];")
      javaScript.AppendLine("if (MapWindow.getViewerStatus(0))")
      javaScript.AppendLine("{")
      javaScript.AppendLine("  MapWindow.TB_MGMapName='" + MapName.ToString() + "';")
      'selection choose and lock mode(when inactive always like this)
      javaScript.AppendLine("  MapWindow.TB_ChooseFeatureMode=false;")
      'selection start
      javaScript.AppendLine("  MapWindow.TB_StartSelection('" + selectionGuid + "');")
      javaScript.AppendLine("}")
      ' The selection script is queued before the prompt is written and before Run waits for the
      ' result.
      Me.mApplication.Web.AddJavaScriptCode(javaScript.ToString())

      ' Write the prompt in map (WEB ViewerAjax).
      If Not String.IsNullOrEmpty(prompt) Then
        Me.WriteMessage(prompt)
      End If

      If interact.Run() Then

        Dim res As String = interact.Value()

        ' Esc is checked before Return, so a value holding both counts as canceled.
        If res.Contains("KeyPressing_Esc") Then
          Return MapPromptStatus.ExCanceled
        End If

        If res.Contains("KeyPressing_Return") Then
          ' Return submits an empty selection string to SelectionToFid rather than canceling.
          res = String.Empty
        End If

        ' Query one feature per time.
        If Me.SelectionToFid(res, arrFIDs, arrHandles, arrTabIDs, returnViews) Then
          Return MapPromptStatus.ExOK
        Else
          Return MapPromptStatus.ExError
        End If
      Else
        Return MapPromptStatus.ExError
      End If
    End If

  End Function

  ''' <summary>
  ''' Waits for an user's selection of a feature,
  ''' writes the prompt in the status bar
  ''' and handles the result.
  ''' </summary>
  ''' <param name="arrHandles">Handles of the connections to the affected databases will be returned here.</param>
  ''' <param name="arrFIDs">The selected FIDs will be returned here.</param>
  ''' <param name="arrTabIDs">The numbers of the affected tables will be returned here.</param>
  ''' <returns>1 if successful.</returns>
  Public Overrides Function GetLinkInfo(ByRef arrHandles() As Integer, ByRef arrFIDs() As Long, ByRef arrTabIDs() As Long) As PromptResults.MapPromptStatus
    ' Forward the call.
    Return Me.GetLinkInfo(Nothing, arrHandles, arrFIDs, arrTabIDs)
  End Function

  ''' <summary>
  ''' Waits for an user's digitization and retrieves the result.
  ''' </summary>
  ''' <param name="connectionHandle">Connection handle.</param>
  ''' <param name="prompt">Prompt.</param>
  ''' <param name="featureTableName">Name of the feature class whose layer must be present in the map.</param>
  ''' <param name="noDimensions">Currently, it can only be 2.</param>
  ''' <param name="onlyOne">True if only one point should be digitized.</param>
  ''' <returns>1 if successful.</returns>
  ''' <remarks>
  ''' "MapDigitizationFilterFailure" is not supported
  ''' </remarks>
  Public Overrides Function DigitizePoint(ByVal connectionHandle As Integer, ByVal prompt As String, ByVal featureTableName As String, ByVal noDimensions As Integer, ByVal onlyOne As Boolean) As Double()
    Dim result As Double() = Nothing
    Dim interact As New Forms.Web.Interaction()


    'bug 952
    Dim jsStream As New Forms.Web.Stream()

    'modified API TBConnection for bug 1246
    Dim mapConnection As TBConnection = GetTBConnection(connectionHandle)

    ' The document is taken even when interaction is unavailable.
    mCurrentDocument = GetDocument(mapConnection)
    If interact.IsAvailable() Then

      ApplyResources()
      'bug 1519
      'bug 1954 refresh layer extents
      jsStream.AppendLine("var MainWindow=window.open('','Main" + Application.SessionId + "');")
      jsStream.AppendLine("var MapWindow=MainWindow.frames[1];")
      ' This runs before the viewer-status guard, so any pending digitization is canceled
      ' whenever the map frame exists.
      jsStream.AppendLine("  MapWindow.TB_CancelDigitization();")
      jsStream.AppendLine("if (MapWindow.getViewerStatus(0))")
      jsStream.AppendLine("{")
      jsStream.AppendLine("  MapWindow.TB_MGSessionId='" + mSessionID.ToString() + "';")
      jsStream.AppendLine("  MapWindow.TB_MGMapName='" + MapName.ToString() + "';")
      ' Boolean.ToString gives "True", so it is lower-cased to form a valid JavaScript literal.
      jsStream.AppendFormatLine("MapWindow.TB_MapSnapEnabled={0};", Me.snapEnableWhileDigitizing.ToString().ToLower())
      ' InvariantCulture keeps "." as the decimal separator; for example, 2.5 would otherwise
      ' become "2,5" under some cultures and break the script.
      jsStream.AppendFormatLine("MapWindow.TB_MapSnapRadius={0};", mSnapRadius.ToString(CultureInfo.InvariantCulture))
      jsStream.AppendLine("  MapWindow.focus();")
      jsStream.AppendLine("  MapWindow.TB_DigitizePoint('" + interact.Guid + "');")
      jsStream.AppendLine("}")
    Else

      'bug 952
      'bug 1079
      Application.MessageBox(My.Resources.MapInterfaceUseInteractionDigiPoint)

    End If

    'bug 952
    Me.Application.Web.AddJavaScriptCode(jsStream.ToString())


    If interact.IsAvailable() Then

      'bug 625
      'bug 952
      Me.WriteMessage(prompt)
      If interact.Run() Then
        ' Esc or Return ends digitizing with a Nothing result.
        If Not interact.Value().Contains("KeyPressing_Esc") AndAlso Not interact.Value().Contains("KeyPressing_Return") Then
          Dim destination As Double()
          ' Indexes 0 and 1 are written below, so noDimensions under 2 throws
          ' IndexOutOfRangeException, and above 2 leaves the extra entries at zero.
          destination = New Double(noDimensions - 1) {}

          Dim pointText As String = interact.Value()

          If Not OpenSiteConnection(Me.mSessionID) Then Return Nothing

          'Test whether the the corresponding point layer is present
          If Not ClientLayerExists(featureTableName, connectionHandle) Then
            Application.MessageBox(String.Format(My.Resources.NoLayerAvailable, featureTableName))
            'There isn't such feature class, no matter whether markin method is featureclass or datastore
            'Both are invalid, so there are no layer can be marked
            Return Nothing
          End If

          'Bug 956
          Dim digitizationParser As New DigitizationResultParser(Me.MapName, Me.mSiteConnection, Me.Application)
          'Store the result
          If Not digitizationParser.Parse(pointText) Then
            Application.MessageBox(My.Resources.MapInterfaceErrorInDigitiz)
            'Don't continue. Result is nothing.
            Return Nothing
          End If

          ' The parser's text form is what EnCodePoint turns into a point.
          pointText = digitizationParser.ToString()
          'Parse the result
          Dim mypoint As Graphic.Point = Forms.Tools.EnCodePoint(pointText)
          'Bug 957
          If Not mypoint Is Nothing Then


            'Pass the handle
            Dim csTrans As New CsTransformation(Me, mapConnection, False, True)

            Try
              'The user digitized exactly one point.
              If csTrans.Valid Then
                ' A point the transformation rejects leaves result as Nothing, as do every
                ' earlier early return.
                If csTrans.Handle(mypoint, False) Then
                  destination(0) = mypoint.X
                  destination(1) = mypoint.Y

                  'Store the result
                  result = destination
                End If
              End If
            Finally
              If csTrans IsNot Nothing Then
                csTrans.Dispose()
              End If
            End Try
          End If
        End If
      End If

    End If

    Return result
  End Function

#End Region

#End Region ' Implement IMap 

#Region " Private Methods "
  ''' <summary>
  ''' Marks the first layer whose feature class part matches layerName (trimmed, ignoring case)
  ''' for refresh and saves the map; with no match nothing is saved. layerName must not be
  ''' Nothing.
  ''' </summary>
  Private Sub ForceServerLayerFresh(ByVal layerName As String)
    If Not OpenSiteConnection(mSessionID) Then Exit Sub
    Dim msResource As MgResourceService
    msResource = mSiteConnection.CreateService(MgServiceType.ResourceService)
    ' Retrieve the MgLayer from the current map.
    Dim _mgMap As MgMap
    _mgMap = New MgMap()
    _mgMap.Open(msResource, MapName)
    Dim _mgLayer As MgLayer = Nothing

    Dim _layerName As String = Nothing
    Dim _layer As String = Nothing
    Dim _featureClass As String = Nothing

    Dim i As Integer

    For i = 0 To _mgMap.GetLayers().GetCount() - 1
      _mgLayer = DirectCast(_mgMap.GetLayers().GetItem(i), MgLayer)
      _layerName = _mgLayer.GetFeatureClassName()
      _featureClass = ""
      Forms.Tools.StrSplit(_layerName, _featureClass, ":")

      If layerName.Trim().ToUpper() = _featureClass.Trim().ToUpper() Then
        _mgLayer.ForceRefresh()
        _mgMap.Save(msResource)
        Exit For
      End If
    Next i

    If Not msResource Is Nothing Then
      msResource.Dispose()
      msResource = Nothing
    End If


  End Sub

  'end of bug 1940
  'api forcelayerfresh
  Private Overloads Sub ForceClientLayerFresh(ByVal layerName As String)
    ' Only the AJAX viewer gets a script; other viewer types do nothing.
    If Application.Web.WebViewerType = WebViewerType.AJAX Then
      Dim sb As StringBuilder

      'it is a better way to refresh client layer. But some times doesn't work
      'javascrpt api
      sb = New StringBuilder
      sb.AppendLine("var MainWindow=window.open('','Main" + Application.SessionId + "');")
      sb.AppendLine("var MapWindow=MainWindow.frames[1];")
      sb.AppendLine("if (MapWindow.getViewerStatus(0))")
      sb.AppendLine("{")
      sb.AppendLine("  var MGMap=MapWindow.getMap();")
      ' Nothing refreshes the whole map document instead of one named layer.
      If layerName Is Nothing Then
        sb.AppendLine("  MGMap.Document.ForceRefresh=true;")
      Else
        sb.AppendLine("  var layers=MGMap.Document.Layers;")
        ' The viewer's layer collection is indexed from 1 to Count.
        sb.AppendLine("  for(var i=1;i<=layers.Count;i++)")
        sb.AppendLine("  {")
        sb.AppendLine("    var layer=layers(i);")
        sb.AppendLine("    if(layer.Name.toUpperCase()=='" + layerName.ToUpper() + "')")
        sb.AppendLine("    {")
        sb.AppendLine("      layer.ForceRefresh=true;")
        sb.AppendLine("    }")
        sb.AppendLine("  }")
      End If
      sb.AppendLine("}")
      Me.Application.Web.AddJavaScriptCode(sb.ToString())
    End If
  End Sub

  ''' <summary>
  ''' List form of ForceClientLayerFresh. Notice that when the list be given null or have count 0, this function will return nothing
  ''' </summary>
  Private Overloads Sub ForceClientLayerFresh(ByRef layerNames As List(Of String))
    ' A Nothing or empty list queues no script. The list is passed ByRef but never changed.
    If layerNames IsNot Nothing Then
      If layerNames.Count = 0 Then
        Exit Sub
      End If
      If Me.Application.Web.WebViewerType = Renritor.Forms.WebViewerType.AJAX Then
        Dim sb As StringBuilder
        'it is a better way to refresh client layer. But some times doesn't work
        'javascrpt api
        sb = New StringBuilder
        sb.AppendLine("var MainWindow=window.open('','Main" + Application.SessionId + "');")
        sb.AppendLine("var MapWindow=MainWindow.frames[1];")
        sb.AppendLine("if (MapWindow.getViewerStatus(0))")
        sb.AppendLine("{")
        sb.AppendLine("  var MGMap=MapWindow.getMap();")
        sb.AppendLine("  var layers=MGMap.Document.Layers;")
        ' One scan of all layers is emitted per name, so duplicate names only repeat work.
        For Each layerName As String In layerNames
          sb.AppendLine("  for(var i=1;i<=layers.Count;i++)")
          sb.AppendLine("  {")
          sb.AppendLine("    var layer=layers(i);")
          sb.AppendLine("    if(layer.Name.toUpperCase()=='" + layerName.ToUpper() + "')")
          sb.AppendLine("    {")
          sb.AppendLine("      layer.ForceRefresh=true;")
          sb.AppendLine("    }")
          sb.AppendLine("  }")

        Next
        sb.AppendLine("}")
        Me.Application.Web.AddJavaScriptCode(sb.ToString())
      End If
    End If
  End Sub

  ''' <summary>
  ''' Sets or clears ForceRefresh on every client layer, on the AJAX viewer only.
  ''' </summary>
  Private Sub SetAllClientLayersRefresh(ByVal refresh As Boolean)
    If Application.Web.WebViewerType = WebViewerType.AJAX Then
      Dim sb As StringBuilder
      'it is a better way to refresh client layer. But some times doesn't work
      'javascrpt api
      sb = New StringBuilder
      sb.AppendLine("var MainWindow=window.open('','Main" + Application.SessionId + "');")
      sb.AppendLine("var MapWindow=MainWindow.frames[1];")
      sb.AppendLine("if (MapWindow.getViewerStatus(0))")
      sb.AppendLine("{")
      sb.AppendLine("  var MGMap=MapWindow.getMap();")
      sb.AppendLine("  var layers=MGMap.Document.Layers;")

      sb.AppendLine("  for(var i=1;i<=layers.Count;i++)")
      sb.AppendLine("  {")
      sb.AppendLine("    var layer=layers(i);")
      If refresh Then
        sb.AppendLine("    layer.ForceRefresh=true;")
      Else
        sb.AppendLine("    layer.ForceRefresh=false;")
      End If
      sb.AppendLine("  }")

      sb.AppendLine("}")
      Me.Application.Web.AddJavaScriptCode(sb.ToString())
    End If
  End Sub

#End Region ' Private Methods
End Class
