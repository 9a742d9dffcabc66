' Connects the application's database connections to a MapGuide web viewer. Two hashtables map
' integer handles to connections and back, and a parallel list holds one Views object per handle.
' A MapGuide site connection is opened for the current session and must be open before
' GetMapResource runs. GetMapResource finds the map definition through the workspace's web layout
' or application definition, and MapName caches the result in the application's shared values.
' Selecting a job or a historical view sets long transactions on matching feature sources and
' queues JavaScript that refreshes the map frame.
Imports OSGeo.MapGuide
Imports Renritor.Data
Imports Renritor.Forms
Imports Renritor.Forms.Web
Imports Renritor.Forms.Events
Imports Renritor.Data.Tools.DatabaseTools
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports Renritor.Forms.Controls
Imports Renritor.Map.MapServices
Imports System.Text
Imports System.Globalization
Imports System.Xml.XPath
Imports System.IO
Imports Renritor.Genuine.GenuineProvider
Imports Renritor.Services
Imports Renritor.Settings
Imports System.Security.Permissions
Imports Renritor.Collections
Imports Renritor.Settings.Kernel
Imports Renritor.Forms.WebClient

Imports Renritor.Map.MapGuide.Tools

Imports Renritor.CoordinateSystem.API
Imports Renritor.CoordinateSystem.Factory

''' <exclude />
<EditorBrowsable(EditorBrowsableState.Never)> _
Partial Public Class MapInterface
    Inherits Renritor.Map.MapInterface
    Implements WebClient.IMap

#Region "Constants"

    Private Const SymbolDimInPercent As Double = 1.5
    Private Const RenritorFdoProviderName As String = "Renritor.Oracle.3.0"
    Private Const ParameterNameOfDataStore As String = "DataStore"
    Private Const ParameterNameOfService As String = "Service"
    Private Const ParameterNameOfJob As String = "Job"
    Private Const sOrientation As String = "ORIENTATION"
    ''' <summary>
    ''' Settings theme read together with the JobRegenerateGraphicAfterJobSelect key in
    ''' SetSelectedJobId.
    ''' </summary>
    Private Const SettingsThema As String = "Renritor.Jobs.Options"

#End Region

#Region "Member Variables"

    ''' <summary>
    ''' Maps each connection to its handle, the reverse of mListHandleConnect; AddConnection and
    ''' CloseConnection keep the two tables in step.
    ''' </summary>
    Private mListConnectHandle As New Hashtable()

    ''' <summary>
    ''' Maps each handle to its connection; its keys are what Connections returns.
    ''' </summary>
    Private mListHandleConnect As New Hashtable()

    ''' <summary>
    ''' Last handle issued. It only ever increments, so handles start at 1 and are never reused.
    ''' </summary>
    Private mNextHandle As Integer

    Private WithEvents mApplication As Forms.Application

    Private mCurrentDocument As Document

    ''' <summary>
    ''' Cached map name, mirrored into the shared value "MgMapName".
    ''' </summary>
    Private mMapName As String

    Private symbolPointLayer As ClientSymbolLayer

    Private mMarkSymbol As String

    Private markingCounter As Integer

    ''' <summary>
    ''' Set once ApplyResources has queued its script, so the script is queued at most once per
    ''' instance.
    ''' </summary>
    Private isResourceStringLoaded As Boolean

    ''' <summary>
    ''' Selected job of the first connection added; 0 means no connection has set it yet.
    ''' </summary>
    Private mJobId As Long

#End Region

#Region "Constructors"

    Private csLock As Object = New Object()

    Private mapsResourceIdsToCs As New Dictionary(Of MgResourceIdentifier, ICoordinateSystem)

    Private drawingsDisposeLocks As New Dictionary(Of MgResourceIdentifier, SafeDispose)

#Region "Coordinate System Members"
    Private csSystems As ICoordinateSystems = Nothing

    Private csTransformables As ITransformations = Nothing

    Private csFactory As CoordinateSystemFactory = Nothing
#End Region


    ''' <summary>
    ''' Matches "XY-" followed by one to four word characters, ignoring case. With IsCompleteMatch
    ''' the whole string must match: "XY-M" passes, but "XY-METER" matches only "XY-METE" (7 of 8
    ''' characters) and fails.
    ''' </summary>
    Private defCsCode As New Regex("XY-(\w){1,4}", RegexOptions.Compiled Or RegexOptions.IgnoreCase)

    ''' <summary>
    ''' Holds one Views per AddConnection call, appended in handle order, so handle n sits at index
    ''' n-1.
    ''' </summary>
    Private viewsList As ArrayList = New ArrayList()

    ''' <summary>
    ''' The outer dictionary ignores case under the current culture; the inner dictionaries are
    ''' created elsewhere with their own comparers.
    ''' </summary>
    Private extendedFCsList As New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))(System.StringComparer.CurrentCultureIgnoreCase)

    Private mapifaceservice As MgInterfaceService

    Public Event MessageReceived As MessageReceivedEventHandler

    ''' <summary>
    ''' Well-known-text for a local, non-earth coordinate system measured in meters, with X east and
    ''' Y north.
    ''' </summary>
    Private DEFAULT_MAP_SRS As String = "LOCAL_CS[""Non-Earth (Meter)"",LOCAL_DATUM[""Local Datum"",0],UNIT[""Meter"", 1],AXIS[""X"",EAST],AXIS[""Y"",NORTH]]"

    ''' <summary>
    ''' Returns True only when the regex's first match covers the whole input. Match returns the
    ''' leftmost match, so a match as long as the input must start at index 0. Throws on a null
    ''' regex or on null or empty input.
    ''' </summary>
    Private Shared Function IsCompleteMatch(ByVal expression As Regex, ByVal toTest As String) As Boolean
        If expression Is Nothing Then
            Throw New ArgumentNullException(My.Resources.Resources.MapInterfaceExpressionIsNothing)
        End If
        If String.IsNullOrEmpty(toTest) Then
            Throw New ArgumentException(My.Resources.Resources.MapInterfaceTotestMustNeither)
        End If
        Dim ret As Boolean = False
        If expression.IsMatch(toTest) Then
            Dim match As Match = expression.Match(toTest)
            If match.Length = toTest.Length Then
                ret = True
            Else
                ret = False
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Order matters here: mapifaceservice must exist before Application is assigned, because the
    ''' setter registers it. mApplication is cleared first so the setter's ReferenceEquals check
    ''' only skips registration when app is Nothing.
    ''' </summary>
    Public Sub New(ByVal app As Forms.Application)
        mMapName = ""
        mSiteConnection = Nothing
        mCurrentDocument = Nothing
        mMarkSymbol = ""
        mApplication = Nothing
        symbolPointLayer = Nothing
        markingCounter = 1
        mJobId = 0
        snapEnableWhileDigitizing = True
        isResourceStringLoaded = False
        mSnapRadius = 2.5
        csFactory = New CoordinateSystemFactory()
        csSystems = csFactory.CoordinateSystems()
        csTransformables = csFactory.Transformations()
        mapifaceservice = New MgInterfaceService(Me)
        Application = app
    End Sub

    ''' <summary>
    ''' Queues script that finds the window named "Main" plus the session id, takes its second frame
    ''' as the map frame, and sets the viewer's localized strings only if getViewerStatus(0) is true
    ''' there. The flag is set once the script is queued, whatever happens in the browser. Resource
    ''' text is inserted as-is between quotes, so it must not contain the enclosing quote character.
    ''' </summary>
    Friend Sub ApplyResources()
        If Not isResourceStringLoaded Then
            Dim sb As Forms.Web.Stream = New Forms.Web.Stream()
            sb.AppendLine("var MainWindow=window.open('','Main" & Application.SessionId & "');")
            sb.AppendLine("var MapWindow=MainWindow.frames[1];")
            sb.AppendLine("if (MapWindow.getViewerStatus(0))")
            sb.AppendLine("{")
            sb.AppendFormatLine(" MapWindow.TB_ResNoFeatureSelected='{0}';", My.Resources.Resources.MapInterfaceNoFeatureSelected)
            sb.AppendFormatLine(" MapWindow.TB_ResTooManyFeatureSelected='{0}';", My.Resources.Resources.MapInterfaceTooManyFeaturesSelected)
            sb.AppendFormatLine(" MapWindow.TB_ResUseShiftToSelect='{0}';", My.Resources.Resources.MapInterfaceUseShiftToSelectMore)
            sb.AppendFormatLine(" MapWindow.TB_ResSelectFeature='{0}';", My.Resources.Resources.MapInterfaceSelectFeature)

            sb.AppendFormatLine(" MapWindow.TB_ResOperationCancelled='{0}';", My.Resources.Resources.MapinterfaceOperationCancelled)

            sb.AppendFormatLine(" MapWindow.tbCmdLine.resMsgTooltips=""{0}"";", My.Resources.Resources.TBCmdTooltip)
            sb.AppendFormatLine(" MapWindow.tbCmdLine.resMsgCommand=""{0}"";", My.Resources.Resources.TBCmdCommand)
            sb.AppendFormatLine(" MapWindow.tbCmdLine.resMsgInputNumericValue=""{0}"";", My.Resources.Resources.TBCmdPleaseInputNumericValue)
            sb.AppendFormatLine(" MapWindow.tbCmdLine.resMsgInputStringValue=""{0}"";", My.Resources.Resources.TBCmdPleaseInputStringValue)
            sb.AppendFormatLine(" MapWindow.tbCmdLine.resMsgInputIntegerValue=""{0}"";", My.Resources.Resources.TBCmdPleaseInputIntegerValue)
            sb.AppendFormatLine(" MapWindow.tbCmdLine.resMsgInputRightValue=""{0}"";", My.Resources.Resources.TBCmdPleaseInputRightValue)
            sb.AppendFormatLine(" MapWindow.tbCmdLine.resMsgInputtingCancelled=""{0}"";", My.Resources.Resources.TBCmdInputtingCancelled)
            sb.AppendFormatLine(" MapWindow.tbCmdLine.resMsgInputSpaceNotAllow=""{0}"";", My.Resources.Resources.TBCmdSpaceNotAllow)

            sb.AppendLine("}")
            mApplication.Web.AddJavaScriptCode(sb.ToString())
            isResourceStringLoaded = True
        End If
    End Sub
#End Region

#Region "Public Properties"

    ''' <summary>
    ''' The setter does nothing for the same instance. Otherwise it deregisters this object's
    ''' service from the old application. For a new application, it removes any service already
    ''' registered under IMapInterfaceService before registering mapifaceservice.
    ''' </summary>
    Public Property Application() As Forms.Application
        Get
            Return mApplication
        End Get
        Set(ByVal Value As Forms.Application)
            If ReferenceEquals(mApplication, Value) Then
                Return
            End If
            If mApplication Is Nothing = False Then
                mApplication.Services.DeregisterService(mapifaceservice)
            End If

            mApplication = Value

            If mApplication Is Nothing = False Then
                Dim service As Renritor.Map.MapServices.MapInterfaceService.IMapInterfaceService = mApplication.Services.GetService(Of Renritor.Map.MapServices.MapInterfaceService.IMapInterfaceService)()
                If service Is Nothing = False Then
                    mApplication.Services.DeregisterService(service)
                End If

                mApplication.Services.RegisterService(mapifaceservice)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter prefers the shared value "MgMapName". When that is empty, it opens the site
    ''' connection for mSessionID and takes the name from GetMapResource's identifier, caching it
    ''' locally and in the shared values. It returns an empty string when the session has expired.
    ''' </summary>
    Public Property MapName() As String
        Get
            If (mApplication Is Nothing) = False And String.IsNullOrEmpty(mApplication.SharedValues.GetValue("MgMapName")) = False Then
                mMapName = mApplication.SharedValues.GetValue("MgMapName")

                If String.IsNullOrEmpty(mMapName) = False Then
                    Return mMapName
                End If
            End If

            If String.IsNullOrEmpty(mMapName) Then
                Dim OpenSitesOK As Boolean = OpenSiteConnection(mSessionID)
                If OpenSitesOK = False Then
                    Return String.Empty
                End If
                Dim resourceId As MgResourceIdentifier = GetMapResource()
                If resourceId IsNot Nothing Then
                    mMapName = resourceId.GetName()
                    If Not mApplication Is Nothing Then
                        mApplication.SharedValues.SetValue("MgMapName", mMapName)
                    End If
                End If
            End If
            Return mMapName
        End Get
        Set(ByVal value As String)
            mMapName = value
            If Not mApplication Is Nothing Then
                mApplication.SharedValues.SetValue("MgMapName", mMapName)
            End If
        End Set
    End Property

    ''' <summary>
    ''' True as soon as one handle is registered.
    ''' </summary>
    Public Overrides ReadOnly Property ConnectedToServer As Boolean
        Get
            Return Connections.Length > 0
        End Get
    End Property

#End Region

#Region "Event Handlers For JavaScript Events"
    Public Sub PageLoad(ByVal sender As Object, ByVal e As WebPageLoadEventArgs)
    End Sub

#End Region

#Region "IMapInterface Members"

    ''' <summary>
    ''' Combines the supported features as bit flags with Or.
    ''' </summary>
    Public Overrides ReadOnly Property ImplementedMembers() As Renritor.Map.MapInterface.ImplementedMask
        Get
            Return Renritor.Map.MapInterface.ImplementedMask.ElementSelection Or _
                   Renritor.Map.MapInterface.ImplementedMask.AreaSelect Or _
                   Renritor.Map.MapInterface.ImplementedMask.WindowGeometry Or _
                   Renritor.Map.MapInterface.ImplementedMask.ElementZoom Or _
                   Renritor.Map.MapInterface.ImplementedMask.LayerControl Or _
                   Renritor.Map.MapInterface.ImplementedMask.LayerEditing Or _
                   Renritor.Map.MapInterface.ImplementedMask.LayerDrawing Or _
                   Renritor.Map.MapInterface.ImplementedMask.LayerGroups Or _
                   Renritor.Map.MapInterface.ImplementedMask.SelectionChangedEvent Or _
                   Renritor.Map.MapInterface.ImplementedMask.SelectionDataExtractEvent Or _
                   Renritor.Map.MapInterface.ImplementedMask.WindowChangedEvent

        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return "MapGuide7 Web"
        End Get
    End Property

    Public Overrides ReadOnly Property CanWrite() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Settings key; SetSelectedJobId reads it with a default of True, so the map refreshes unless
    ''' a user turns this off.
    ''' </summary>
    Private Const JobRegenerateGraphicAfterJobSelect As String = "JobRegenerateAfterJobSelect"

    ''' <summary>
    ''' Format string that keeps up to four decimals, e.g. 1.23456 becomes "1.2346" and 2.5 becomes
    ''' "2.5".
    ''' </summary>
    Private Const DefaultNumberFormat As String = "0.####"

    ''' <summary>
    ''' Issues the next handle and records the pair both ways: the first connection gets 1 and the
    ''' second gets 2. Adding the same connection object twice makes the second Hashtable.Add throw
    ''' an ArgumentException.
    ''' </summary>
    Public Overrides Function AddConnection(ByVal tbConnection As TBConnection) As Integer
        mNextHandle += 1
        mListHandleConnect.Add(mNextHandle, tbConnection)
        mListConnectHandle.Add(tbConnection, mNextHandle)
        ' Assigning to the function name sets the return value; the remaining statements still
        ' run.
        AddConnection = mNextHandle
        Dim connectionViews As Views = New Views(tbConnection)
        viewsList.Add(connectionViews)

        ' Only the first connection whose selected job has a nonzero ID fixes mJobId; later
        ' connections leave it alone.
        If mJobId = 0 Then
            mJobId = tbConnection.Jobs.Selected.ID
        End If
    End Function

    ''' <summary>
    ''' Removes both table entries but only blanks the views slot, so remaining entries keep index
    ''' handle-1. For example, closing handle 2 clears index 1 and handle 3 stays at index 2.
    ''' </summary>
    Public Overrides Sub CloseConnection(ByVal connectionHandle As Integer)
        mListConnectHandle.Remove(mListHandleConnect(connectionHandle))
        mListHandleConnect.Remove(connectionHandle)
        viewsList.Item(connectionHandle - 1) = Nothing
    End Sub

    ''' <summary>
    ''' A connection that was never added gives Nothing, which converts to 0; 0 is never an issued
    ''' handle.
    ''' </summary>
    Public Overrides Function GetConnectionHandle(ByVal tbConnection As TBConnection) As Integer
        Return mListConnectHandle.Item(tbConnection)
    End Function

    ''' <summary>
    ''' An unknown handle yields Nothing; the callers below check for that and return early.
    ''' </summary>
    Public Overrides Function GetTBConnection(ByVal connectionHandle As Integer) As TBConnection
        Return mListHandleConnect.Item(connectionHandle)
    End Function

    ''' <summary>
    ''' Keys come out in Hashtable enumeration order, which need not be handle order.
    ''' </summary>
    Public Overrides ReadOnly Property Connections() As Integer()
        Get
            Dim l As New List(Of Integer)
            Dim k As Integer
            For Each k In mListHandleConnect.Keys
                l.Add(k)
            Next
            Return l.ToArray
        End Get
    End Property

    ''' <summary>
    ''' Only acts when the connection has no historical view. The job id goes through as an
    ''' invariant-culture string, e.g. 42 becomes "42".
    ''' </summary>
    Public Overrides Sub SetDBWorkspaceID(ByVal connectionHandle As Integer, ByVal jobID As Long)
        Dim tbconnection As TBConnection = GetTBConnection(connectionHandle)
        If tbconnection Is Nothing Then Return

        If tbconnection.Jobs.HistoricalView Is Nothing Then
            SetSelectedJobId(connectionHandle, jobID.ToString(CultureInfo.InvariantCulture))
        End If
    End Sub

    ''' <summary>
    ''' Returns silently without a session, a known connection or an open site. It opens the session
    ''' map by name and, for each layer stored outside the session repository, sets the long
    ''' transaction on each distinct feature source whose DataStore equals the connection's user
    ''' name. It then saves the map and, if enabled, queues a viewer refresh.
    ''' </summary>
    Private Sub SetSelectedJobId(ByVal connectionHandle As Integer, ByVal jobId As String)
        If mSessionID Is Nothing Then Return
        If mSessionID.Length = 0 Then Return

        Dim tbconnection As TBConnection = GetTBConnection(connectionHandle)
        If tbconnection Is Nothing Then Return

        Dim OpenSitesOK As Boolean = OpenSiteConnection(mSessionID)
        If OpenSitesOK = False Then Return

        Dim resService As MgResourceService = Nothing
        Dim fService As MgFeatureService = Nothing
        Try
            Dim sourcesFound As New List(Of String)

            resService = CType(mSiteConnection.CreateService(MgServiceType.MgResourceService), MgResourceService)
            fService = CType(mSiteConnection.CreateService(MgServiceType.MgFeatureService), MgFeatureService)

            Dim currentMap As New MgMap()
            currentMap.Open(resService, MapName)
            For Each l As MgLayer In currentMap.GetLayers()
                ' Layers whose definitions live in the "Session" repository are skipped entirely,
                ' including the ForceRefresh call.
                If l.GetLayerDefinition.GetRepositoryType.CompareTo("Session") <> 0 Then
                    Dim sourceid = l.GetFeatureSourceId()

                    ' Tracks feature sources already handled so each one gets its long transaction
                    ' set once, even when several layers share it; every qualifying layer is still
                    ' refreshed.
                    If sourcesFound.Contains(sourceid) = False Then
                        sourcesFound.Add(sourceid)

                        Dim mgsource As New MgResourceIdentifier(sourceid)
                        Dim source As New FeatureSource(resService, mgsource)

                        ' CType throws if the identifier is of another type; the Catch below turns
                        ' that into a message box.
                        Dim conDb As Provider.ConnectionIdentifier.Oracle = CType(tbconnection.Identifier, Provider.ConnectionIdentifier.Oracle)
                        If source.IsFeatureSource AndAlso source.DataStore IsNot Nothing AndAlso source.DataStore.Equals(conDb.UserName, StringComparison.InvariantCultureIgnoreCase) Then
                            ' Job "1" clears the long transaction by passing an empty name. Any
                            ' other value, including the "View_" names from SetJobHistoricalView,
                            ' is used as the long transaction name.
                            If jobId = "1" Then
                                ' Call to remove long transaction.
                                fService.SetLongTransaction(mgsource, "")
                            Else
                                fService.SetLongTransaction(mgsource, jobId)
                            End If
                        End If
                    End If

                    l.ForceRefresh()
                End If
            Next

            ' Saving writes the layers' refresh flags back to the session map, where the viewer
            ' reads them.
            currentMap.Save(resService)

            If Application.Settings.ReadBoolean(SettingsThema, JobRegenerateGraphicAfterJobSelect, Renritor.Settings.Dependency.User, True) Then

                Dim sbCmdRefresh As StringBuilder = New StringBuilder()
                sbCmdRefresh.AppendLine("var MainWindow=window.open('','Main" & mApplication.SessionId & "');")
                sbCmdRefresh.AppendLine("var MapWindow=MainWindow.frames[1];")
                ' The map name goes into a single-quoted JavaScript literal before TBRefreshMap
                ' runs in the map frame.
                sbCmdRefresh.AppendLine("  MapWindow.TB_MGMapName='" & MapName.ToString & "';")
                sbCmdRefresh.AppendLine("MapWindow.TBRefreshMap();")

                Application.Web.AddJavaScriptCode(sbCmdRefresh.ToString())
            End If
        Catch ex As System.Exception
            Dim msgErr As System.Text.StringBuilder = New System.Text.StringBuilder()
            msgErr.AppendLine(My.Resources.MapInterfaceErrorOnJob)
            msgErr.AppendLine(String.Format(My.Resources.MapInterfaceErrorMessage, ex.ToString))
            Application.MessageBox(msgErr.ToString)
        Finally
            ' Both services are disposed on success and on failure.
            If Not resService Is Nothing Then
                resService.Dispose()
                resService = Nothing
            End If
            If Not fService Is Nothing Then
                fService.Dispose()
                fService = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' An empty date gives "View_", and a date "X" gives "View_X". Unlike SetDBWorkspaceID, this
    ''' does not check HistoricalView first.
    ''' </summary>
    Public Overrides Sub SetJobHistoricalView(ByVal connectionHandle As Integer, ByVal historicalDate As String)
        Dim tbconnection As TBConnection = GetTBConnection(connectionHandle)
        If tbconnection Is Nothing Then Return

        If String.IsNullOrEmpty(historicalDate) Then
            SetSelectedJobId(connectionHandle, "View_")
        Else : SetSelectedJobId(connectionHandle, String.Format(CultureInfo.InvariantCulture, "View_{0}", historicalDate))
        End If
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Initializes the web tier from webconfig.ini one level above RootDirectory, which therefore
    ''' needs a trailing separator. It reuses the existing site connection object if there is one.
    ''' Only an expired session is caught: the user sees a message, the connection is dropped so the
    ''' next call builds a new one, and False is returned. Other MapGuide errors propagate.
    ''' </summary>
    Private Function OpenSiteConnection(ByVal session As String) As Boolean
        Dim userInfo As MgUserInformation = Nothing
        Try
            MapGuideApi.MgInitializeWebTier(mApplication.RootDirectory & "..\\webconfig.ini")

            userInfo = New MgUserInformation(session)
            If mSiteConnection Is Nothing Then mSiteConnection = New MgSiteConnection()
            mSiteConnection.Open(userInfo)


            Return True
        Catch ex As OSGeo.MapGuide.MgSessionExpiredException
            Application.MessageBox(ex.Message)
            If Not mSiteConnection Is Nothing Then
                mSiteConnection.Dispose()
                mSiteConnection = Nothing
            End If
            If Not userInfo Is Nothing Then
                userInfo.Dispose()
            End If

            Return False
        End Try
    End Function

    ' Summary:
    '     This method retrieves the resource identifier for the Map resource from the
    '     Application Definition resource if the web layout is specified in the Application
    '     Definition. If the web layout is used then the application definition resource
    '     is retrieved from the application and then the Map definition resource is extracted
    '     and accessed from there
    '     if the application contains multiple maps then Nothing is returned
    '
    ' Returns:
    '     returns a resource identifier to the Map resource or Nothing if no Map resource
    '     was found
    Private Function GetMapResource() As MgResourceIdentifier
        ' Needs an open mSiteConnection. A definition cached in "MgMapDefinition" wins. Otherwise
        ' the WebLayout string's suffix picks the branch, and a value ending in neither
        ' "weblayout" nor "applicationdefinition" leaves the result Nothing.
        Dim defResourceId As MgResourceIdentifier = Nothing
        Dim singleMapId As MgResourceIdentifier = Nothing

        Dim resourceService As MgResourceService = Nothing
        Dim webLayoutResId As MgResourceIdentifier = Nothing
        Dim webLayoutObj As MgWebLayout = Nothing
        Dim applicationResId As MgResourceIdentifier = Nothing
        Dim resourceContent As MgByteReader = Nothing
        Dim xmlContent As XPathDocument = Nothing

        ' get the resource service object from the site connection
        Try
            resourceService = DirectCast(mSiteConnection.CreateService(MgServiceType.MgResourceService), MgResourceService)

            ' Check if map definiiton was already found
            If (mApplication IsNot Nothing) And String.IsNullOrEmpty(mApplication.SharedValues.GetValue("MgMapDefinition")) = False Then
                defResourceId = New MgResourceIdentifier(mApplication.SharedValues.GetValue("MgMapDefinition"))
            Else

                ' check if our resource is a web layout or an application resource
                ' and based on this perform the appropriate action
                If Regex.IsMatch(mApplication.Workspace.WebLayout, "weblayout$", RegexOptions.IgnoreCase) Then
                    webLayoutResId = New MgResourceIdentifier(mApplication.Workspace.WebLayout)
                    webLayoutObj = New MgWebLayout(resourceService, webLayoutResId)
                    defResourceId = New MgResourceIdentifier(webLayoutObj.GetMapDefinition())

                ElseIf Regex.IsMatch(mApplication.Workspace.WebLayout, "applicationdefinition$", RegexOptions.IgnoreCase) Then
                    applicationResId = New MgResourceIdentifier(mApplication.Workspace.WebLayout)
                    resourceContent = resourceService.GetResourceContent(applicationResId)
                    Dim contentText As String = resourceContent.ToString()

                    ' make sure resource content is no null otherwise throw
                    ' an exception which will be caught by the catch handlers
                    If String.IsNullOrEmpty(contentText) Then
                        Throw New ArgumentNullException("Application Definition is null")
                    End If

                    xmlContent = New XPathDocument(New StringReader(contentText))
                    Dim navigator As XPathNavigator = xmlContent.CreateNavigator()
                    Dim selectResult As XPathNodeIterator = navigator.Select("/ApplicationDefinition/WidgetSet/MapWidget/MapId")

                    ' no need for continuing if the application contains more than one map
                    ' in this case, Nothing will be returned
                    If selectResult.Count > 1 Then
                        singleMapId = Nothing
                        GoTo finalirz
                    End If

                    selectResult.MoveNext()
                    Dim groupId As String = selectResult.Current.Value

                    ' Selects the map group whose id equals the first MapId value, then uses the
                    ' first non-empty ResourceId among its maps.
                    Dim mapResults As XPathNodeIterator = navigator.Select("/ApplicationDefinition/MapSet/MapGroup[@id='" + groupId + "']/child::Map/Extension/ResourceId")
                    While mapResults.MoveNext()
                        Dim mapResId As String = mapResults.Current.Value
                        If Not String.IsNullOrEmpty(mapResId) Then
                            defResourceId = New MgResourceIdentifier(mapResId)
                            Exit While
                        End If
                    End While
                End If


            End If


        Catch ex As MgResourceNotFoundException
            If defResourceId IsNot Nothing Then
                defResourceId.Dispose()
                defResourceId = Nothing
            End If
            ' Rethrows a missing resource with a hint to contact the administrator appended; other
            ' exceptions pass through unchanged.
            Throw New System.Exception(ex.Message & My.Resources.MapInterfaceCheckAdministrator)
        Finally
            ' we need to ensure unmanaged resources are disposed properly
            If resourceService IsNot Nothing Then
                resourceService.Dispose()
                resourceService = Nothing
            End If

            If webLayoutResId IsNot Nothing Then
                webLayoutResId.Dispose()
            End If

            If webLayoutObj IsNot Nothing Then
                webLayoutObj.Dispose()
            End If

            If applicationResId IsNot Nothing Then
                applicationResId.Dispose()
            End If

            If resourceContent IsNot Nothing Then
                resourceContent.Dispose()
            End If

            ' XPathDocument has no Dispose, so the reference is only released.
            xmlContent = Nothing
        End Try

        ' Only a found definition is cached, so a failed lookup is retried on the next call.
        If (mApplication IsNot Nothing) And (defResourceId Is Nothing = False) Then
            mApplication.SharedValues.SetValue("MgMapDefinition", defResourceId.ToString())
        End If

        Return defResourceId

finalirz:
        Return singleMapId
    End Function

    ''' <summary>
    ''' Replaces every comma, so "12,5" becomes "12.5" and "1,234,5" becomes "1.234.5". A null
    ''' coordinate throws a NullReferenceException.
    ''' </summary>
    Private Function CommaToPoint(ByVal coordinate As String) As String

        Dim newCoordinate As String
        newCoordinate = coordinate.Replace(",", ".")
        Return newCoordinate

    End Function

#End Region

End Class
