' Helper routines over the Civil 3D .NET API for the active drawing. They list sites, alignments,
' surfaces, styles and sample line groups by name, and create sites, alignments, profiles and bank
' alignments. They also read alignment geometry and sample-line sections, build the stage-storage
' table and drive the HEC-RAS export. Objects are looked up by display name with exact string
' comparison, and the localized None resource text stands for "no site". Routines that change the
' drawing lock the document and use an OpenCloseTransaction that is committed on success and
' aborted in the catch. GetSiteEntity, GetAlignmentEntity, CreateAlignmentEntity, GetSurfaceEntity
' and SiteNameFromAlignment take the caller's transaction by reference and rethrow failures with a
' prefixed message; the other routines catch and return False, ObjectId.Null or an empty result.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.Land.DatabaseServices
Imports Autodesk.Civil.Land.DatabaseServices.Styles
Imports Autodesk.Civil.Settings


''' <summary>
''' Because this is a Module, every member is shared and can be called unqualified from the rest of
''' the library, which is how these routines call one another (GetNoneName, GetAlignmentEntity,
''' LoadC3DObjectList) without a prefix.
''' </summary>
Public Module C3DFuncs


#Region "eC3DObjectType"

    ''' <summary>
    ''' Chooses which collection LoadC3DObjectList enumerates. kProfile has no branch in that
    ''' routine's first Select, so asking for it leaves the ID list empty and yields only the None
    ''' entry.
    ''' </summary>
    Public Enum eC3DObjectType
        kSites = 0
        kAlignments = 1
        kAlignmentStyles = 2
        kAlignmentLabelSet = 3
        kSurfaces = 4
        kProfile = 5
        kProfileStyles = 6
        kProfileLabelSet = 7
        kSampleLineGroup = 8
    End Enum

#End Region

#Region "eC3DUnitsType"

    ''' <summary>
    ''' Returned by GetUnits. kFeet comes back only when the drawing units are Feet, when there is
    ''' no document, or on error; every other DrawingUnitType maps to kMeters.
    ''' </summary>
    Public Enum eC3DUnitsType
        kFeet = 0
        kMeters = 1
    End Enum

#End Region

#Region "eC3DStorageTableType"

    ''' <summary>
    ''' AddStageStorageTables receives one of these as kTableType, but the seven-column layout it
    ''' builds does not branch on the value.
    ''' </summary>
    Public Enum eC3DStorageTableType
        kStorageTableNone = 0
        kStorageTableAverage = 1
        kStorageTableConic = 2
        kStorageTableBoth = 3
    End Enum

#End Region

#Region "eBankSide"

    ''' <summary>
    ''' Names the two sides of a reach. CreateBanks follows the same left/right split through its
    ''' selection-set index, with 0 for the left bank and 1 for the right.
    ''' </summary>
    Public Enum eBankSide
        kBankLeft = 0
        kBankRight = 1
    End Enum

#End Region

#Region "SampleLine Structures"

    ''' <summary>
    ''' Snapshot of one sample line, filled by GetSampleLineDatas while its transaction is open. It
    ''' lets later steps work with plain values after that transaction has closed, with the ObjectId
    ''' kept for reopening the line.
    ''' </summary>
    Public Structure SampleLineData
        Dim m_SampleLineName As String
        ''' <summary>
        ''' CreateBanks reopens the sample line through this id in new transactions to intersect it
        ''' with bank alignments, so the id is only meaningful in the drawing it was read from.
        ''' </summary>
        Dim m_SampleLineObjectId As ObjectId
        Dim m_SourceSurfaceName As String
        ''' <summary>
        ''' Copied from SampleLine.Station; the HEC-RAS export path sorts the array of these
        ''' structures before writing.
        ''' </summary>
        Dim m_Station As Double
        ''' <summary>
        ''' Cross-section profile of the line against the surface named in m_SourceSurfaceName, in
        ''' offset/elevation pairs.
        ''' </summary>
        Dim m_Section As SectionData
        ''' <summary>
        ''' Plan-view vertices in the order SampleLine.Vertices returns them. CreateBanks treats the
        ''' first entry as the line's start and the last as its end when it computes the line
        ''' length.
        ''' </summary>
        Dim m_Vertices As List(Of PointData)
    End Structure

#End Region

#Region "Section Data Structures"

    Public Structure SectionData
        ''' <summary>
        ''' Filled in the order Section.SectionPoints enumerates, with each point's X stored as
        ''' offset and Y as elevation.
        ''' </summary>
        Dim m_Points As List(Of SectionPointLocation)
    End Structure

    Public Structure SectionPointLocation
        ''' <summary>
        ''' Horizontal distance across the section, taken from the section point's X coordinate.
        ''' </summary>
        Dim m_Offset As Double
        ''' <summary>
        ''' Height of the section point, taken from its Y coordinate.
        ''' </summary>
        Dim m_Elevation As Double
    End Structure

    ''' <summary>
    ''' Plain XYZ triple so vertex coordinates stay usable once the database objects they came from
    ''' are closed.
    ''' </summary>
    Public Structure PointData
        Dim m_X As Double
        Dim m_Y As Double
        Dim m_Z As Double
    End Structure

#End Region

#Region "Various Global Variables"

    ''' <summary>
    ''' Declared Long to match the hwndCaller parameter type of ReportsHtmlHelp.
    ''' </summary>
    Public ReportsHH_hWnd As Long
    Public IsUsingBanks As Boolean = False

#End Region

#Region "Display help files"

#Region "API declarations"

    ''' <summary>
    ''' Binds to the ANSI HtmlHelpA export of hhctrl.ocx; Declare Ansi makes pszFile marshal as an
    ''' ANSI string, and uCommand takes one of the HH_ command codes below.
    ''' </summary>
    Public Declare Ansi Function ReportsHtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwndCaller As Long, _
    ByVal pszFile As String, ByVal uCommand As Long, ByVal dwData As Long) As Long

#End Region

    '===========================================================
    'Constants
    '===========================================================
    Public Const HH_HELP_CONTEXT = 15
    ''' <summary>
    ''' HTML Help command codes for uCommand: HH_DISPLAY_TOPIC opens the topic named in pszFile,
    ''' HH_HELP_CONTEXT opens by numeric context id in dwData, and HH_CLOSE_ALL closes every help
    ''' window the process opened.
    ''' </summary>
    Public Const HH_CLOSE_ALL = 18
    Public Const HH_DISPLAY_TOPIC = &H0

    ''' <summary>
    ''' Topic file names; getReportsHelpFile turns one of these into a full path under the
    ''' application's Help folder.
    ''' </summary>
    Public Const IDH_AECC_EXTENSION_HEC_RAS_EXPORT_ALIGNMENT As String = "IDH_AECC_EXTENSION_HEC_RAS_EXPORT_ALIGNMENT.HTM"
    Public Const IDH_AECC_EXTENSION_HEC_RAS_IMPORT_ALIGNMENT As String = "IDH_AECC_EXTENSION_HEC_RAS_IMPORT_ALIGNMENT.HTM"
    Public Const IDH_AECC_EXTENSION_SST_BASIN_VOLUME As String = "IDH_AECC_EXTENSION_SST_BASIN_VOLUME.HTM"
    Public Const IDH_AECC_EXTENSION_SST_DEFINE_BASIN_FROM_ENTITIES As String = "IDH_AECC_SST_DEFINE_BASIN_FROM_ENTITIES.HTM"
    Public Const IDH_AECC_SST_DEFINE_BASIN_FROM_ENTERED_DATA As String = "IDH_AECC_SST_DEFINE_BASIN_FROM_ENTERED_DATA.HTM"

#End Region

    ''' <summary>
    ''' Localized product name; SelectAlignment uses it as the title of its warning message boxes.
    ''' </summary>
    Public Function GetCivilAppName() As String

        GetCivilAppName = My.Resources.AeccHFL_C3DAppName

    End Function

#Region "GetNoneName"

    ''' <summary>
    ''' The None text doubles as the "no site" marker everywhere in this module. The test is plain
    ''' string equality, so a site whose real name equals this text is treated as siteless.
    ''' </summary>
    Public Function GetNoneName() As String

        GetNoneName = My.Resources.AeccHFL_None

    End Function

#End Region

#Region "LoadC3DObjectList"

    ''' <summary>
    ''' Returns the names of one kind of Civil 3D object, or of one style collection, for filling
    ''' pick lists. SiteName narrows alignments and sample line groups, and AlignName picks the
    ''' alignment whose sample line groups are listed. Names are read inside one read-only
    ''' OpenCloseTransaction that is committed only to close it.
    ''' </summary>
    Public Function LoadC3DObjectList(ByVal kObjectType As eC3DObjectType, _
    Optional ByVal SiteName As String = Nothing, _
    Optional ByVal AlignName As String = Nothing) As String()

        ' The default result is a one-element array holding the None text. It survives when the
        ' requested collection is empty or the named site or alignment is not found, while any
        ' exception replaces it with an empty array, so callers must handle both shapes.
        Dim C3DObjectList(0) As String
        C3DObjectList(0) = My.Resources.AeccHFL_None
        LoadC3DObjectList = C3DObjectList

        Try

            ' If no document is open, acDoc is Nothing and the first member access inside the With
            ' block throws, so the outer catch returns an empty array.
            Dim acDoc As Document = _
                Application.DocumentManager.MdiActiveDocument
            Dim acTrans As OpenCloseTransaction

            With acDoc

                Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = .TransactionManager

                acTrans = uTrans.StartOpenCloseTransaction

                Try

                    Dim CivDoc As CivilDocument = _
                        CivilApplication.ActiveDocument

                    Dim ObjectIdList As ObjectIdCollection = Nothing
                    Dim oAlignments As AlignmentStyleCollection = Nothing
                    Dim oAlignmentLabelSets As AlignmentLabelSetStyleCollection = Nothing
                    Dim oProfileStyles As ProfileStyleCollection = Nothing
                    Dim oProfileLabelSets As ProfileLabelSetStyleCollection = Nothing

                    Select Case kObjectType

                        Case eC3DObjectType.kSites

                            ObjectIdList = CivDoc.GetSiteIds()

                        Case eC3DObjectType.kAlignments

                            ' A missing or None site name lists siteless alignments. Otherwise the
                            ' first site whose name matches supplies its alignments, and an
                            ' unmatched name leaves ObjectIdList Nothing, giving the None-only
                            ' result.
                            If SiteName Is Nothing Or SiteName = My.Resources.AeccHFL_None Then

                                ObjectIdList = CivDoc.GetSitelessAlignmentIds()

                            Else

                                Dim AllSiteIds = CivDoc.GetSiteIds

                                For Each SiteId As ObjectId In AllSiteIds

                                    Dim Site_id As ObjectId = SiteId
                                    Dim Site As Site = acTrans.GetObject(Site_id, OpenMode.ForRead)

                                    If Site.Name = SiteName Then

                                        ObjectIdList = Site.GetAlignmentIds()
                                        Exit For

                                    End If

                                Next

                            End If

                        Case eC3DObjectType.kAlignmentStyles

                            ' Style collections are only captured here; their entries are
                            ' converted to ObjectIds by index in the naming loop further down.
                            oAlignments = CivDoc.Styles.AlignmentStyles

                        Case eC3DObjectType.kAlignmentLabelSet

                            oAlignmentLabelSets = CivDoc.Styles.LabelSetStyles.AlignmentLabelSetStyles

                        Case eC3DObjectType.kSurfaces

                            ObjectIdList = CivDoc.GetSurfaceIds()

                        Case eC3DObjectType.kProfileStyles

                            oProfileStyles = CivDoc.Styles.ProfileStyles

                        Case eC3DObjectType.kProfileLabelSet

                            oProfileLabelSets = CivDoc.Styles.LabelSetStyles.ProfileLabelSetStyles

                        Case eC3DObjectType.kSampleLineGroup

                            Dim SLGOIC As ObjectIdCollection = Nothing
                            ' For sample line groups, a None site searches every alignment in the
                            ' drawing, not only siteless ones. The alignment loop below does not
                            ' stop on a match, so if several alignments share AlignName, the last
                            ' one visited supplies the groups.
                            If SiteName = GetNoneName() Then

                                SLGOIC = CivDoc.GetAlignmentIds()

                            Else

                                Dim AllSiteIds = CivDoc.GetSiteIds

                                For Each SiteId As ObjectId In AllSiteIds

                                    Dim Site_id As ObjectId = SiteId
                                    Dim Site As Site = acTrans.GetObject(Site_id, OpenMode.ForRead)

                                    If Site.Name = SiteName Then

                                        SLGOIC = Site.GetAlignmentIds()
                                        Exit For

                                    End If

                                Next

                            End If

                            If Not (SLGOIC Is Nothing) Then

                                For Each AlignId As ObjectId In SLGOIC

                                    Dim align_id As ObjectId = AlignId
                                    Dim Alignment As Alignment = acTrans.GetObject(align_id, OpenMode.ForRead)

                                    If Alignment.Name = AlignName Then

                                        ObjectIdList = Alignment.GetSampleLineGroupIds

                                    End If

                                Next

                            End If

                    End Select

                    ' The style collections and the ObjectIdCollection hold their entries
                    ' differently, so this second Select only works out how many slots the result
                    ' array needs; zero keeps the None default.
                    Dim nObjectCount As Integer = 0

                    Select Case kObjectType

                        Case eC3DObjectType.kAlignmentStyles

                            If Not oAlignments Is Nothing And oAlignments.Count > 0 Then

                                nObjectCount = oAlignments.Count

                            End If

                        Case eC3DObjectType.kAlignmentLabelSet

                            If Not oAlignmentLabelSets Is Nothing And oAlignmentLabelSets.Count > 0 Then

                                nObjectCount = oAlignmentLabelSets.Count

                            End If

                        Case eC3DObjectType.kProfileStyles

                            If Not oProfileStyles Is Nothing And oProfileStyles.Count > 0 Then

                                nObjectCount = oProfileStyles.Count

                            End If

                        Case eC3DObjectType.kProfileLabelSet

                            If Not oProfileLabelSets Is Nothing And oProfileLabelSets.Count > 0 Then

                                nObjectCount = oProfileLabelSets.Count

                            End If

                        Case Else

                            If Not ObjectIdList Is Nothing Then

                                nObjectCount = ObjectIdList.Count

                            End If

                    End Select

                    If nObjectCount > 0 Then

                        ' ReDim without Preserve discards the None placeholder. Slots whose id is
                        ' null, or whose object has an empty name, are left as Nothing in the
                        ' returned array.
                        ReDim C3DObjectList(nObjectCount - 1)

                        For i As Integer = 0 To nObjectCount - 1

                            Dim id As ObjectId = ObjectId.Null
                            Dim IsId As Boolean = False

                            Select Case kObjectType

                                Case eC3DObjectType.kAlignmentStyles
                                    id = oAlignments(i)
                                    IsId = True

                                Case eC3DObjectType.kAlignmentLabelSet
                                    id = oAlignmentLabelSets(i)
                                    IsId = True

                                Case eC3DObjectType.kProfileStyles
                                    id = oProfileStyles(i)
                                    IsId = True

                                Case eC3DObjectType.kProfileLabelSet
                                    id = oProfileLabelSets(i)
                                    IsId = True

                                Case Else
                                    id = ObjectIdList(i)

                            End Select

                            If Not id.IsNull Then

                                Dim strName As String = ""

                                ' IsId is True only for the four style branches. Styles are opened
                                ' as Civil DBObject and drawing objects as Civil Entity, and both
                                ' expose Name.
                                If Not IsId Then

                                    Dim oBase As Autodesk.Civil.DatabaseServices.Entity = acTrans.GetObject(id, OpenMode.ForRead)
                                    strName = oBase.Name

                                Else

                                    Dim oBase As Autodesk.Civil.DatabaseServices.DBObject = acTrans.GetObject(id, OpenMode.ForRead)
                                    strName = oBase.Name

                                End If

                                If strName <> "" Then

                                    C3DObjectList(i) = strName

                                End If

                            End If

                        Next

                        ' Sorting applies only when real names were read; the None-only default is
                        ' returned unsorted.
                        If C3DObjectList.Length > 0 Then

                            LoadC3DObjectList = C3DObjectList

                            'Sort the Object list
                            LoadC3DObjectList = BubbleSort(LoadC3DObjectList)

                        End If

                    End If

                    acTrans.Commit()

                Catch ex As Exception
                    ' Aborting closes anything the transaction opened. Callers then receive an
                    ' empty array rather than the None-only array, which is how failure differs
                    ' from "nothing found".
                    acTrans.Abort()
                    LoadC3DObjectList = New String() {}

                End Try

            End With

        Catch ex As Exception

            LoadC3DObjectList = New String() {}

        End Try


    End Function

#End Region

#Region "GetUnitsString"

    ''' <summary>
    ''' Returns the localized unit label for the drawing. It gives the Feet label when the units are
    ''' Feet or no document is open, the Meters label for any other unit setting, and an empty
    ''' string if reading the settings throws.
    ''' </summary>
    Public Function GetUnitsString() As String

        Dim Result As String = My.Resources.AeccHFL_Feet

        Try

            Dim acDoc As Document = _
                Application.DocumentManager.MdiActiveDocument

            ' Make sure that there is an open document
            '
            If Not acDoc Is Nothing Then

                Dim CivDoc As CivilDocument = _
                    CivilApplication.ActiveDocument

                If Not CivDoc Is Nothing Then

                    Dim eUnits As eC3DUnitsType = eC3DUnitsType.kFeet

                    ' Only Feet is distinguished, so every other DrawingUnitType falls to the Case
                    ' Else branch and produces the Meters label.
                    Select Case CivDoc.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits

                        Case DrawingUnitType.Feet
                            '==================================
                        Case Else
                            Result = My.Resources.AeccHFL_Meters

                    End Select

                End If

            End If

        Catch ex As Exception
            Result = ""
        End Try

        GetUnitsString = Result

    End Function

#End Region

#Region "GetUnits"

    ''' <summary>
    ''' Same decision as GetUnitsString, returned as eC3DUnitsType. Errors are swallowed and leave
    ''' the kFeet default, so a failure here cannot be told apart from a feet drawing.
    ''' </summary>
    Public Function GetUnits() As eC3DUnitsType

        Dim Result As eC3DUnitsType = eC3DUnitsType.kFeet

        Try

            Dim acDoc As Document = _
                Application.DocumentManager.MdiActiveDocument

            ' Make sure that there is an open document
            '
            If Not acDoc Is Nothing Then

                Dim CivDoc As CivilDocument = _
                    CivilApplication.ActiveDocument

                If Not CivDoc Is Nothing Then

                    Select Case CivDoc.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits

                        Case DrawingUnitType.Feet
                            '==================================
                        Case Else
                            Result = eC3DUnitsType.kMeters

                    End Select

                End If

            End If

        Catch ex As Exception

        End Try

        GetUnits = Result

    End Function

#End Region

#Region "AddSite"

    ''' <summary>
    ''' Ensures a site with this exact name exists. It returns True when one is already present or
    ''' when Site.Create gives a non-null id. The AutoWrite document lock is taken because creation
    ''' writes to the database outside a command.
    ''' </summary>
    Public Function AddSite(ByVal SiteName As String) As Boolean

        AddSite = False

        Try

            Dim acDoc As Document = _
                Application.DocumentManager.MdiActiveDocument

            ' Lock the new document
            '
            Dim acDocLock As DocumentLock = _
                acDoc.LockDocument(DocumentLockMode.AutoWrite, _
                                   Nothing, Nothing, False)

            Try

                Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acDoc.TransactionManager
                Dim acTrans As OpenCloseTransaction = uTrans.StartOpenCloseTransaction

                Try

                    Dim CivDoc As CivilDocument = _
                        CivilApplication.ActiveDocument

                    Dim SiteIds As ObjectIdCollection = CivDoc.GetSiteIds

                    Dim bSite As Boolean = False

                    ' Every site is opened read-only just to compare names, and the loop stops at
                    ' the first exact match.
                    For Each SiteId As ObjectId In SiteIds

                        Dim Site_id As ObjectId = SiteId
                        Dim Site As Site = acTrans.GetObject(Site_id, OpenMode.ForRead)

                        If Site.Name = SiteName Then

                            bSite = True
                            Exit For

                        End If

                    Next

                    If Not bSite Then

                        'Create the new Site
                        Dim NewSiteId As ObjectId = Site.Create(CivDoc, SiteName)

                        ' Site.Create writes through the Civil document directly; the local
                        ' transaction is only used for the name lookups.
                        If Not NewSiteId.IsNull Then

                            AddSite = True

                        End If

                    Else

                        AddSite = True

                    End If

                    ' The lock is disposed on every path, after commit here and after abort in
                    ' both catch blocks, so a failure does not leave the document locked.
                    acTrans.Commit()

                    ' Unlock the document
                    '
                    acDocLock.Dispose()

                Catch ex As Exception

                    acTrans.Abort()
                    ' Unlock the document
                    '
                    acDocLock.Dispose()
                    AddSite = False

                End Try

            Catch ex As Exception

                ' Unlock the document
                '
                acDocLock.Dispose()
                AddSite = False

            End Try

        Catch ex As Exception
            AddSite = False
        End Try

    End Function

    ''' <summary>
    ''' Returns the id of the first site named SiteName. When no site matches and bForce is True, it
    ''' creates the site and returns the new id; otherwise it returns ObjectId.Null. Any exception
    ''' also yields Null.
    ''' </summary>
    Public Function GetSiteId(ByVal SiteName As String, ByVal bForce As Boolean) As ObjectId

        GetSiteId = ObjectId.Null

        Try

            Dim acDoc As Document = _
                Application.DocumentManager.MdiActiveDocument

            Dim acTrans As OpenCloseTransaction

            With acDoc

                Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = .TransactionManager

                acTrans = uTrans.StartOpenCloseTransaction

                Try

                    Dim CivilDoc As CivilDocument = _
                        CivilApplication.ActiveDocument

                    Dim SiteIds As ObjectIdCollection = CivilDoc.GetSiteIds

                    Dim bSite As Boolean = False

                    For Each SiteId As ObjectId In SiteIds

                        Dim Site_id As ObjectId = SiteId
                        Dim Site As Site = acTrans.GetObject(Site_id, OpenMode.ForRead)

                        If Site.Name = SiteName Then

                            bSite = True
                            GetSiteId = Site_id
                            Exit For

                        End If

                    Next

                    ' With bForce False, a missing site simply leaves the Null result set at
                    ' entry.
                    If Not bSite And bForce Then

                        'Create the new Site
                        GetSiteId = Site.Create(CivilDoc, SiteName)

                    End If

                    acTrans.Commit()

                Catch ex As Exception

                    acTrans.Abort()
                    GetSiteId = ObjectId.Null

                End Try

            End With

        Catch ex As Exception
            GetSiteId = ObjectId.Null
        End Try

    End Function

    ''' <summary>
    ''' Opens the named site in the caller's transaction with kOpenMode, so the returned Site
    ''' belongs to CurTransaction and is closed when the caller ends it. Each candidate name is read
    ''' in its own short transaction that is aborted straight away, so only the matching site ends
    ''' up open in CurTransaction.
    ''' </summary>
    Public Function GetSiteEntity(ByVal SiteName As String, _
                                  ByVal bForce As Boolean, _
                                  ByRef CurTransaction As OpenCloseTransaction, _
                                  ByVal kOpenMode As OpenMode) As Site

        GetSiteEntity = Nothing

        Try

            ' This is potentially a *very time-consuming routine* !

            Dim CivilDoc As CivilDocument = _
                CivilApplication.ActiveDocument

            Dim SiteIds As ObjectIdCollection = CivilDoc.GetSiteIds

            Dim bSite As Boolean = False


            For Each SiteId As ObjectId In SiteIds

                Dim Site_id As ObjectId = SiteId

                '================================================================================================================================================

                Try

                    Dim acDoc As Document = _
                        Application.DocumentManager.MdiActiveDocument


                    Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acDoc.TransactionManager
                    ' A new OpenCloseTransaction is started per site and aborted before the name
                    ' is compared, so the caller's transaction does not accumulate every site that
                    ' was inspected.
                    Dim acThisTrans As OpenCloseTransaction = uTrans.StartOpenCloseTransaction

                    Try

                        Dim Site As Site = acThisTrans.GetObject(Site_id, OpenMode.ForRead)

                        Dim strName As String = Site.Name

                        acThisTrans.Abort()
                        Site = Nothing
                        '------------------------------------------------------------------------------------

                        If strName = SiteName Then

                            bSite = True
                            GetSiteEntity = CurTransaction.GetObject(Site_id, kOpenMode)
                            Exit For

                        End If

                    Catch ex As Exception

                        ' A site whose name cannot be read is skipped, and the search continues
                        ' with the next id.
                        acThisTrans.Abort()

                    End Try

                Catch ex As Exception

                End Try

                '================================================================================================================================================

            Next

            ' With bForce True, a missing site is created through the Civil document and then
            ' opened in the caller's transaction.
            If Not bSite And bForce Then

                'Create the new Site
                Dim NewSiteId = Site.Create(CivilDoc, SiteName)
                ' The newly created site is opened ForRead whatever kOpenMode was passed.
                GetSiteEntity = CurTransaction.GetObject(NewSiteId, OpenMode.ForRead)

            End If


        Catch ex As Exception
            Dim strMsg As String = "GetSiteEntity(...) failed - " & ex.Message
            GetSiteEntity = Nothing
            ' The rethrown Exception carries only the prefixed message, so the original exception
            ' type and stack trace are lost to the caller.
            Throw New Exception(strMsg)
        End Try

    End Function

#End Region

#Region "AddProfile"

    ''' <summary>
    ''' Creates a layout profile on the named alignment, using the current layer and the given style
    ''' and label set. It then adds one PVI per ProfCoords row, where column 0 is the station and
    ''' column ProfileIndex is the elevation. Only rows 0 to SectionCount-1 are read.
    ''' </summary>
    Public Function AddProfile(ByVal SiteName As String, _
                               ByVal AlignmentName As String, _
                               ByVal ProfileName As String, _
                               ByVal ProfileStyleName As String, _
                               ByVal ProfileLabelSetName As String, _
                               ByVal ProfCoords(,) As Double, _
                               ByVal ProfileIndex As Integer, _
                               ByVal SectionCount As Integer) As Boolean

        Try

            Dim acDoc As Document = _
                Application.DocumentManager.MdiActiveDocument

            ' Lock the new document
            '
            Dim acDocLock As DocumentLock = _
                acDoc.LockDocument(DocumentLockMode.AutoWrite, _
                                   Nothing, Nothing, False)

            Try

                Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acDoc.TransactionManager
                Dim acTrans As OpenCloseTransaction = uTrans.StartOpenCloseTransaction

                Try

                    Dim CivDoc As CivilDocument = _
                        CivilApplication.ActiveDocument

                    ' The id only confirms that the alignment exists. CreateByLayout below takes
                    ' the alignment by name, and for a site other than None, GetAlignmentId
                    ' searches every alignment in the drawing.
                    Dim Aln As ObjectId = GetAlignmentId(AlignmentName, SiteName)
                    If Not Aln.IsNull Then

                        Dim newprofId As ObjectId = Profile.CreateByLayout( _
                            ProfileName, _
                            CivDoc, _
                            AlignmentName, _
                            GetCurrentLayerName(), _
                            ProfileStyleName, _
                            ProfileLabelSetName)

                        If Not newprofId.IsNull Then

                            Dim NewProfile As Profile = acTrans.GetObject(newprofId, OpenMode.ForWrite)

                            ' Rows are walked from the last to the first. For example, with
                            ' SectionCount 3 and ProfileIndex 2, it visits rows 2, 1 and 0 and
                            ' adds PVIs at (ProfCoords(2,0), ProfCoords(2,2)), then row 1, then
                            ' row 0.
                            For i As Integer = SectionCount - 1 To 0 Step -1

                                Dim Station As Double = ProfCoords(i, 0)
                                Dim Elev As Double = ProfCoords(i, ProfileIndex)

                                ' An elevation of exactly 0 counts as "no value for this profile",
                                ' and that row adds no PVI.
                                If Not (Elev = 0) Then

                                    Dim PVI As ProfilePVI = NewProfile.PVIs.AddPVI(Station, Elev)

                                    ' Each added PVI overwrites the result, so the function
                                    ' reports on the last PVI added. If none are added (alignment
                                    ' missing, profile not created or every elevation zero), the
                                    ' function keeps its default of False.
                                    AddProfile = Not (PVI Is Nothing)

                                End If

                            Next

                        End If

                    End If

                    acTrans.Commit()

                    ' Unlock the document
                    '
                    acDocLock.Dispose()

                Catch ex As Exception

                    acTrans.Abort()
                    ' Unlock the document
                    '
                    acDocLock.Dispose()
                    AddProfile = False

                End Try

            Catch ex As Exception

                ' Unlock the document
                '
                acDocLock.Dispose()
                AddProfile = False

            End Try

        Catch ex As Exception

            AddProfile = False

        End Try


    End Function

#End Region

#Region "DeleteProfile"

    ''' <summary>
    ''' Erases every profile named ProfName on alignment Aname. The alignment is looked up in site
    ''' CSite, or among siteless alignments when CSite is the None text. Failures are swallowed, and
    ''' nothing reports whether a profile was deleted.
    ''' </summary>
    Public Sub DelProf(ByVal CSite As String, _
                       ByVal Aname As String, _
                       ByVal ProfName As String)

        Dim ProfileIdList As ObjectIdCollection = Nothing

        Try

            ' Get a pointer to the current AutoCAD project.
            '
            Dim acDoc As Document = _
                Application.DocumentManager.MdiActiveDocument

            ' Lock the new document
            '
            Dim acDocLock As DocumentLock = _
                acDoc.LockDocument(DocumentLockMode.AutoWrite, _
                    Nothing, Nothing, False)

            Try

                Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acDoc.TransactionManager
                Dim acTrans As OpenCloseTransaction

                acTrans = uTrans.StartOpenCloseTransaction

                Try

                    Dim CivDoc As CivilDocument = _
                        CivilApplication.ActiveDocument

                    Dim nSiteId As Integer = 0

                    ' Within a named site the search stops at the first alignment named Aname;
                    ' bSite then breaks the outer site loop as well.
                    If CSite <> My.Resources.AeccHFL_None Then

                        'First Get Selected Site Id and get AlignmentId
                        Dim bSite As Boolean = False

                        Dim SiteIds As ObjectIdCollection = CivDoc.GetSiteIds

                        For Each SiteId As ObjectId In SiteIds

                            Dim Site_id As ObjectId = SiteId
                            Dim Site As Site = acTrans.GetObject(Site_id, OpenMode.ForRead)
                            Dim SiteName As String = Site.Name

                            If SiteName = CSite Then

                                Dim AlignIds As ObjectIdCollection = Site.GetAlignmentIds()

                                For Each AlignId As ObjectId In AlignIds

                                    Dim Align_id As ObjectId = AlignId
                                    Dim Align As Alignment = acTrans.GetObject(Align_id, OpenMode.ForRead)

                                    If Align.Name = Aname Then

                                        ProfileIdList = Align.GetProfileIds()
                                        bSite = True
                                        Exit For

                                    End If

                                Next

                                If bSite Then

                                    Exit For

                                End If

                            End If

                        Next

                    Else

                        Dim AlignIds As ObjectIdCollection = CivDoc.GetSitelessAlignmentIds()

                        For Each AlignId As ObjectId In AlignIds

                            Dim Align_id As ObjectId = AlignId
                            Dim Align As Alignment = acTrans.GetObject(Align_id, OpenMode.ForRead)

                            If Align.Name = Aname Then

                                ProfileIdList = Align.GetProfileIds()
                                Exit For

                            End If

                        Next

                    End If

                    ' If the alignment was not found, the transaction is aborted and the lock
                    ' released before leaving, so the drawing is unchanged.
                    If ProfileIdList Is Nothing Then

                        acTrans.Abort()
                        acDocLock.Dispose()
                        Exit Sub

                    End If

                    For Each profileId As ObjectId In ProfileIdList

                        Dim prof_id As ObjectId = profileId
                        Dim prof As Profile = acTrans.GetObject(prof_id, OpenMode.ForRead)

                        If prof.Name = ProfName Then

                            ' The profile was opened ForRead for the name test and must be
                            ' upgraded to write before Erase. Profiles with other names are never
                            ' opened for write.
                            prof.UpgradeOpen()
                            prof.Erase()

                        End If

                    Next

                    ' Commit the changes
                    acTrans.Commit()

                    ' Unlock the new document
                    acDocLock.Dispose()

                Catch ex As Exception

                    ' Rollback the changes
                    acTrans.Abort()

                    ' Unlock the new document
                    acDocLock.Dispose()

                End Try

            Catch ex As Exception

                ' Unlock the new document
                acDocLock.Dispose()

            End Try

        Catch ex As Exception

        End Try

        Exit Sub

    End Sub

#End Region

    ''' <summary>
    ''' Read-only check that an alignment named AName exists. It looks in the site named CSite, or
    ''' among siteless alignments when CSite is the None text. Any exception returns False.
    ''' </summary>
    Public Function CheckForAlign(ByVal CSite As String, _
                                   ByVal AName As String) As Boolean

        CheckForAlign = False

        Try

            Dim acDoc As Document = _
                Application.DocumentManager.MdiActiveDocument

            Dim acTrans As OpenCloseTransaction

            With acDoc

                Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = .TransactionManager

                acTrans = uTrans.StartOpenCloseTransaction

                Try

                    Dim CivDoc As CivilDocument = _
                        CivilApplication.ActiveDocument

                    If CSite <> My.Resources.AeccHFL_None Then

                        Dim SiteIds As ObjectIdCollection = CivDoc.GetSiteIds

                        Dim bSite As Boolean = False

                        For Each SiteId As ObjectId In SiteIds

                            Dim Site_id As ObjectId = SiteId
                            Dim Site As Site = acTrans.GetObject(Site_id, OpenMode.ForRead)

                            ' The null checks guard against ids that open as Nothing; such entries
                            ' are skipped rather than ending the search.
                            If Not Site Is Nothing Then

                                Dim SiteName As String = Site.Name

                                If SiteName = CSite Then

                                    Dim AlignIds As ObjectIdCollection = Site.GetAlignmentIds()

                                    For Each AlignId As ObjectId In AlignIds

                                        Dim Align_id As ObjectId = AlignId
                                        Dim Align As Alignment = acTrans.GetObject(Align_id, OpenMode.ForRead)

                                        If Not Align Is Nothing Then

                                            Dim AlignName As String = Align.Name

                                            If AlignName = AName Then

                                                CheckForAlign = True
                                                Exit For


                                            End If

                                        End If

                                    Next

                                    ' Exit For in the inner loop leaves only the alignment loop,
                                    ' so the result is tested again to also stop scanning sites.
                                    If CheckForAlign Then

                                        Exit For

                                    End If

                                End If

                            End If

                        Next

                    Else

                        Dim AlignIds As ObjectIdCollection = CivDoc.GetSitelessAlignmentIds()

                        For Each AlignId As ObjectId In AlignIds

                            Dim Align_id As ObjectId = AlignId
                            Dim Align As Alignment = acTrans.GetObject(Align_id, OpenMode.ForRead)

                            If Not Align Is Nothing Then

                                Dim AlignName As String = Align.Name

                                If AlignName = AName Then

                                    CheckForAlign = True
                                    Exit For


                                End If

                            End If

                        Next

                    End If

                    acTrans.Commit()

                Catch ex As Exception

                    acTrans.Abort()
                    CheckForAlign = False

                End Try

            End With

        Catch ex As Exception

            CheckForAlign = False

        End Try

    End Function

#Region "AddAlignment"

    ''' <summary>
    ''' Builds a stream alignment from flat coordinates in four steps. It makes a lightweight
    ''' polyline from the pairs, gets or creates a layer named after the stream and makes it
    ''' current, converts the polyline into an alignment named StreamName, and reverses that
    ''' alignment. It returns True only when the alignment was created.
    ''' </summary>
    Public Function AddAlignment(ByVal SiteName As String, ByVal AlignCoords() As Double, ByVal StreamName As String, ByVal AlignmentStyleName As String, ByVal AlignmentLabelSetName As String) As Boolean

        AddAlignment = False

        Try

            Dim acDoc As Document = _
                Application.DocumentManager.MdiActiveDocument

            ' Lock the new document
            '
            Dim acDocLock As DocumentLock = _
                acDoc.LockDocument(DocumentLockMode.AutoWrite, _
                    Nothing, Nothing, False)

            Try

                Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acDoc.TransactionManager
                Dim acTrans As OpenCloseTransaction = uTrans.StartOpenCloseTransaction

                Try

                    Dim acCurDb As Database = acDoc.Database
                    Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
                    Dim PlObjIds As New Point2dCollection
                    Dim Xvalue As Double = 0
                    Dim Yvalue As Double = 0
                    Dim Xprop As Boolean = False


                    ' AlignCoords alternates X and Y, and each Y closes a vertex. For example,
                    ' {10, 20, 30, 40, 50} gives the points (10,20) and (30,40); the trailing 50
                    ' has no partner and is dropped.
                    For i As Integer = 0 To AlignCoords.Length - 1

                        If Xprop Then

                            Yvalue = AlignCoords(i)
                            Xprop = False
                            Dim VertexCoords As New Point2d(Xvalue, Yvalue)
                            PlObjIds.Add(VertexCoords)

                        Else

                            Xvalue = AlignCoords(i)
                            Xprop = True

                        End If

                    Next

                    Dim Plineid As ObjectId = CreateLWPolyline(PlObjIds, acCurDb, uTrans)

                    If Not Plineid.IsNull Then

                        Dim LayerId As ObjectId = GetLayerId(StreamName, True, acCurDb, uTrans)

                        If Not LayerId.IsNull Then

                            ' The current layer is switched to the stream layer and is not
                            ' restored afterwards.
                            acCurDb.Clayer = LayerId

                            Dim plineOptions As New PolylineOptions
                            plineOptions.PlineId = Plineid
                            ' The source polyline is erased once the alignment is built from it,
                            ' and curves are added between its tangent segments.
                            plineOptions.EraseExistingEntities = True
                            plineOptions.AddCurvesBetweenTangents = True

                            ' The None text is mapped to vbNullString so Alignment.Create makes a
                            ' siteless alignment.
                            Dim sSiteName As String = vbNullString
                            If SiteName <> GetNoneName() Then

                                sSiteName = SiteName

                            End If

                            ' StreamName is passed both as the alignment name and as its layer
                            ' name, matching the layer fetched above.
                            Dim AlignId As ObjectId = Alignment.Create(CivDoc, _
                                                                        plineOptions, _
                                                                        StreamName, _
                                                                        sSiteName, _
                                                                        StreamName, _
                                                                        AlignmentStyleName, _
                                                                        AlignmentLabelSetName)

                            If Not AlignId.IsNull Then

                                Dim AlignmentObj As Alignment = acTrans.GetObject(AlignId, OpenMode.ForWrite)
                                ' Reverse flips the alignment's direction, so stationing runs from
                                ' the last input coordinate toward the first.
                                AlignmentObj.Reverse()

                                AddAlignment = True

                            End If

                        End If

                    End If

                    ' Commit the changes
                    acTrans.Commit()

                    ' Unlock the document
                    '
                    acDocLock.Dispose()

                Catch ex As Exception

                    acTrans.Abort()
                    ' Unlock the document
                    '
                    acDocLock.Dispose()
                    AddAlignment = False

                End Try

            Catch ex As Exception

                ' Unlock the document
                '
                acDocLock.Dispose()
                AddAlignment = False

            End Try

        Catch ex As Exception

            AddAlignment = False

        End Try

    End Function

#End Region

#Region "GetAlignmentEntityCoords"

    ''' <summary>
    ''' Fills AlignmentCoords with four values per alignment entity (start X, start Y, surface
    ''' elevation at that point, station of that point), ordered by start station, followed by four
    ''' more for the last entity's end point. All values are rounded to two decimals.
    ''' isAlignReversed comes from AlignDirection. Any exception returns False and can leave the
    ''' array partly filled.
    ''' </summary>
    Public Function GetAlignmentEntityCoords(ByVal AlignmentObj As Alignment, ByVal SurfaceObj As Autodesk.Civil.Land.DatabaseServices.Surface, ByRef AlignmentCoords() As Double, ByRef isAlignReversed As Boolean) As Boolean

        GetAlignmentEntityCoords = False

        Try

            ' Get all the Entities from the Alignment

            Dim imin As Integer
            Dim jmin As Integer

            Dim alignEnts As AlignmentEntityCollection = AlignmentObj.Entities
            Dim numEnts As Integer = alignEnts.Count
            ' The upper bound numEnts*4+3 gives numEnts*4+4 slots. For example, 3 entities give 16
            ' slots: indices 0 to 11 hold the three start records and 12 to 15 the end record.
            ReDim AlignmentCoords((numEnts * 4) + 3)
            isAlignReversed = AlignDirection(AlignmentObj)

            Dim alignEntsSorted(numEnts - 1) As AlignmentEntity
            Dim Stations(numEnts - 1) As Double

            ' FirstEntity is an entity id, not an index, so it is clamped to Count and then
            ' reduced by one to address alignEnts. For example, FirstEntity 1 gives index 0, and
            ' FirstEntity 7 with 3 entities gives index 2.
            imin = Math.Min(AlignmentObj.Entities.FirstEntity, alignEnts.Count) - 1
            Stations(0) = alignEnts(imin).Item(0).StartStation
            alignEntsSorted(0) = alignEnts(imin)

            ' Selection ordering: each slot takes the entity with the smallest start station
            ' strictly greater than the previous slot's. For example, if starts are 0, 150 and 80
            ' and imin is 0, slot 1 takes 80 (index 2) and slot 2 takes 150 (index 1). If no
            ' candidate qualifies, jmin stays 0 and EndingStation is recorded.
            For entCount As Integer = 1 To numEnts - 1

                Dim minStation As Double = AlignmentObj.EndingStation
                jmin = 0

                For j As Integer = 0 To numEnts - 1

                    ' The seed entity is skipped so it cannot be chosen again; other entities can
                    ' still be picked if their station beats the previous one.
                    If j = imin Then Continue For

                    Dim testStation As Double = alignEnts(j).Item(0).StartStation

                    If (testStation <= minStation) And (testStation > Stations(entCount - 1)) Then
                        minStation = testStation
                        jmin = j
                    End If

                Next

                alignEntsSorted(entCount) = alignEnts(jmin)
                Stations(entCount) = minStation

            Next

            Dim i As Integer = 0
            Dim count As Integer = 0
            Dim alignEnt As AlignmentEntity = Nothing

            While (count < (numEnts * 4))

                alignEnt = alignEntsSorted(i)

                AlignmentCoords(count) = Math.Round(alignEnt.Item(0).StartPoint.X, 2)
                AlignmentCoords(count + 1) = Math.Round(alignEnt.Item(0).StartPoint.Y, 2)
                ' The elevation is sampled at the already rounded X and Y, so it matches the
                ' coordinates written to the array rather than the exact vertex.
                AlignmentCoords(count + 2) = Math.Round(SurfaceObj.FindElevationAtXY(AlignmentCoords(count), AlignmentCoords(count + 1)), 2)

                Dim Offset As Double
                Dim Station As Double
                ' The station is recomputed by projecting the point onto the alignment instead of
                ' using the entity's StartStation; the offset is discarded.
                AlignmentObj.StationOffset(alignEnt.Item(0).StartPoint.X, alignEnt.Item(0).StartPoint.Y, Station, Offset)
                AlignmentCoords(count + 3) = Math.Round(Station, 2)
                i = i + 1
                count = count + 4

            End While

            ' After the loop, alignEnt is still the last sorted entity, so this record is the end
            ' point of the highest-station entity.
            AlignmentCoords(count) = Math.Round(alignEnt.Item(0).EndPoint.X, 2)
            AlignmentCoords(count + 1) = Math.Round(alignEnt.Item(0).EndPoint.Y, 2)
            AlignmentCoords(count + 2) = Math.Round(SurfaceObj.FindElevationAtXY(AlignmentCoords(count), AlignmentCoords(count + 1)), 2)

            Dim Offset2 As Double
            Dim Station2 As Double
            AlignmentObj.StationOffset(alignEnt.Item(0).EndPoint.X, alignEnt.Item(0).EndPoint.Y, Station2, Offset2)
            AlignmentCoords(count + 3) = Math.Round(Station2, 2)
            Return True

        Catch ex As Exception
            Dim strMsg As String = "GetAlignmentEntityCoords(...) failed - " & ex.Message
            Return False
        End Try

    End Function

#End Region

#Region "AlignDirection"

    ''' <summary>
    ''' Returns True when the entity id reported as first is greater than the one reported as last,
    ''' after clamping both to Count. For example, FirstEntity 5 and LastEntity 2 with 4 entities
    ''' become 4 and 2, giving True.
    ''' </summary>
    Public Function AlignDirection(ByVal alignment As Alignment) As Boolean

        Dim imin As Integer = alignment.Entities.FirstEntity()
        Dim imax As Integer = alignment.Entities.LastEntity()

        If imin > alignment.Entities.Count Then
            imin = alignment.Entities.Count
        End If
        If imax > alignment.Entities.Count Then
            imax = alignment.Entities.Count
        End If

        AlignDirection = imin > imax

    End Function

#End Region

#Region "GetAlignLabelGroup"

    ''' <summary>
    ''' Returns the first alignment label set name in sorted order. It gives the None text when the
    ''' drawing has none and an empty string when the lookup fails.
    ''' </summary>
    Public Function GetAlignLabelGroup() As String

        GetAlignLabelGroup = ""

        Dim List() As String = LoadC3DObjectList(eC3DObjectType.kAlignmentLabelSet)

        If Not List Is Nothing Then

            If List.Length > 0 Then

                GetAlignLabelGroup = List(0)

            End If

        End If

    End Function

#End Region

    ''' <summary>
    ''' Prompts until exactly one alignment is picked or the user cancels, then returns its name and
    ''' the name of its site (the None text when siteless). Wrong picks show a warning box and
    ''' prompt again; cancel returns False with both names empty.
    ''' </summary>
    Public Function SelectAlignment( _
                ByVal PromptString As String, _
                ByRef AlignmentName As String, _
                ByRef SiteName As String, _
                ByRef Emsg As String) As Boolean

        SelectAlignment = False
        AlignmentName = ""
        SiteName = ""

        Try

            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acDb As Database = acDoc.Database
            Dim acTrans As OpenCloseTransaction
            Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acDoc.TransactionManager
            acTrans = uTrans.StartOpenCloseTransaction

            Try

                Dim bDone As Boolean
                Dim ed As Editor = acDoc.Editor
                Dim acSelOpts As PromptSelectionOptions
                Dim acSelFlt As SelectionFilter
                Dim tvel(0) As TypedValue
                ' DXF start code AECC_ALIGNMENT limits the selection to alignment objects, and
                ' SingleOnly ends the prompt after one pick.
                Dim tv As New TypedValue(DxfCode.Start, "AECC_ALIGNMENT")
                tvel(0) = tv
                acSelFlt = New SelectionFilter(tvel)
                acSelOpts = New PromptSelectionOptions

                acSelOpts.MessageForAdding = PromptString
                acSelOpts.SingleOnly = True
                bDone = False

                While Not bDone

                    Dim acSSPrompt As PromptSelectionResult = ed.GetSelection(acSelOpts, acSelFlt)
                    Dim acSSet As SelectionSet

                    CmdLine("")
                    Select Case acSSPrompt.Status

                        Case PromptStatus.OK

                            acSSet = acSSPrompt.Value

                            ' Only a set of exactly one object is accepted.
                            If acSSet.Count < 2 And acSSet.Count > 0 Then

                                Dim AcObj As SelectedObject = acSSet(0)
                                Dim Alignment_id As ObjectId = AcObj.ObjectId
                                If Not Alignment_id.IsNull Then

                                    Dim Alignment_Obj As Alignment = acTrans.GetObject(Alignment_id, OpenMode.ForRead)

                                    AlignmentName = Alignment_Obj.Name
                                    ' The site name is read through the same transaction, so the
                                    ' site object is closed when this transaction commits.
                                    SiteName = SiteNameFromAlignment(Alignment_Obj, acTrans)
                                    SelectAlignment = True
                                    bDone = True

                                End If

                            ElseIf acSSet.Count = 0 Then

                                MsgBox(My.Resources.AeccHFL_NoAlignmentsSelected, MsgBoxStyle.Exclamation, GetCivilAppName)

                            Else

                                MsgBox(My.Resources.AeccHFL_MoreThanOneAlignmentSelected, MsgBoxStyle.Exclamation, GetCivilAppName)

                            End If

                        Case PromptStatus.Cancel

                            bDone = True

                        ' Statuses other than OK and Cancel show the no-selection warning and the
                        ' loop prompts again.
                        Case Else

                            MsgBox(My.Resources.AeccHFL_NoAlignmentsSelected, MsgBoxStyle.Exclamation, GetCivilAppName)

                    End Select

                End While

                acTrans.Commit()

            Catch ex As Exception

                acTrans.Abort()
                SelectAlignment = False

            End Try

        Catch ex As Exception

            SelectAlignment = False

        End Try

    End Function

#Region "CreateAlignmentEntity"

    ''' <summary>
    ''' Converts an existing polyline, identified by PlineId, into an alignment and returns it
    ''' opened ForWrite in the caller's transaction. The source polyline is erased and curves are
    ''' added between tangents. The None site text makes it siteless. A null PlineId returns Nothing
    ''' without touching the drawing; failures are rethrown with a prefixed message.
    ''' </summary>
    Public Function CreateAlignmentEntity(ByVal SiteName As String, _
                               ByVal PlineId As ObjectId, _
                               ByVal AlignmentName As String, _
                               ByVal AlignmentStyleName As String, _
                               ByVal AlignmentLabelSetName As String, _
                               ByVal LayerName As String, _
                               ByRef CurTransaction As OpenCloseTransaction) As Alignment

        ' This is a copy of the AddAlignment(...) routine, except that
        ' we are passing into the routine the ObjectId for an existing
        ' polyline object (in-lieu of polyline coordinate data).
        '
        CreateAlignmentEntity = Nothing

        If Not PlineId.IsNull Then


            Try

                Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument

                Dim plineOptions As New PolylineOptions
                plineOptions.PlineId = PlineId
                plineOptions.EraseExistingEntities = True
                plineOptions.AddCurvesBetweenTangents = True

                Dim sSiteName As String = vbNullString
                If SiteName <> GetNoneName() Then

                    sSiteName = SiteName

                End If

                ' AlignmentName becomes the alignment's name and LayerName its layer; the site
                ' name is vbNullString when siteless.
                Dim AlignId As ObjectId = Alignment.Create(CivDoc, _
                                                            plineOptions, _
                                                            AlignmentName, _
                                                            sSiteName, _
                                                            LayerName, _
                                                            AlignmentStyleName, _
                                                            AlignmentLabelSetName)

                If Not AlignId.IsNull Then

                    CreateAlignmentEntity = CurTransaction.GetObject(AlignId, OpenMode.ForWrite)

                End If

            Catch ex As Exception

                Dim strMsg As String = "GetAlignmentEntity(...) failed - " & ex.Message
                CreateAlignmentEntity = Nothing
                Throw New Exception(strMsg)

            End Try

        End If

    End Function

#End Region

#Region "GetAlignmentEntity"

    ''' <summary>
    ''' Finds an alignment by exact name and opens it with kOpenMode in the caller's transaction,
    ''' returning Nothing when none matches. The None site searches siteless alignments. A named
    ''' site searches that site's alignments, or every alignment in the drawing when the site does
    ''' not exist. Failures are rethrown with a prefixed message.
    ''' </summary>
    Public Function GetAlignmentEntity(ByVal AlignName As String, _
                                       ByVal SiteName As String, _
                                       ByRef CurTransaction As OpenCloseTransaction, _
                                       ByVal kOpenMode As OpenMode) As Alignment

        GetAlignmentEntity = Nothing

        Try

            Dim CivilDoc As CivilDocument = CivilApplication.ActiveDocument
            Dim AlignmentIdList As ObjectIdCollection = Nothing

            If SiteName = My.Resources.AeccHFL_None Then

                AlignmentIdList = CivilDoc.GetSitelessAlignmentIds()

            Else

                ' Go find out if there is a valid Site
                Dim SiteEnt As Site = GetSiteEntity(SiteName, False, CurTransaction, OpenMode.ForRead)

                If Not SiteEnt Is Nothing Then

                    AlignmentIdList = SiteEnt.GetAlignmentIds()

                Else

                    AlignmentIdList = CivilDoc.GetAlignmentIds()

                End If

            End If

            For Each AlignmentId As ObjectId In AlignmentIdList

                Dim align_id As ObjectId = AlignmentId

                '================================================================================================================================================
                ' For some reason, if we stick the following routine in a code block (begin/end), it *dramatically* slows
                ' down after the transaction. So, we use a bogus transaction instead.

                Try

                    Dim acDoc As Document = _
                        Application.DocumentManager.MdiActiveDocument


                    Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acDoc.TransactionManager
                    ' Each candidate name is read in a short transaction that is committed before
                    ' comparing, so only the match is opened in CurTransaction.
                    Dim acTrans As OpenCloseTransaction = uTrans.StartOpenCloseTransaction

                    Try

                        Dim AlignmentEnt As Alignment = acTrans.GetObject(align_id, OpenMode.ForRead)
                        Dim strName As String = AlignmentEnt.Name

                        acTrans.Commit()

                        AlignmentEnt = Nothing
                        '------------------------------------------------------------------------------------

                        If strName = AlignName Then

                            ' The returned Alignment belongs to CurTransaction and is closed when
                            ' the caller commits or aborts it.
                            AlignmentEnt = CurTransaction.GetObject(align_id, kOpenMode)
                            GetAlignmentEntity = AlignmentEnt
                            Exit For

                        End If

                    Catch ex As Exception

                        ' An alignment whose name cannot be read is skipped, and the loop
                        ' continues with the next id.
                        acTrans.Abort()

                    End Try

                Catch ex As Exception

                End Try

                '================================================================================================================================================

            Next

        Catch ex As Exception

            Dim strMsg As String = "GetAlignmentEntity(...) failed - " & ex.Message
            GetAlignmentEntity = Nothing
            Throw New Exception(strMsg)

        End Try

    End Function

    ''' <summary>
    ''' Returns the id of the first alignment named AlignName, or Null. With the None site it
    ''' searches siteless alignments; any other SiteName searches every alignment in the drawing, so
    ''' the site does not narrow the match.
    ''' </summary>
    Public Function GetAlignmentId(ByVal AlignName As String, _
                                   ByVal SiteName As String) As ObjectId

        GetAlignmentId = ObjectId.Null

        Try

            Dim acDoc As Document = _
                Application.DocumentManager.MdiActiveDocument

            Dim acTrans As OpenCloseTransaction

            With acDoc

                Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = .TransactionManager

                acTrans = uTrans.StartOpenCloseTransaction

                Try

                    Dim acCurDb As Database = acDoc.Database
                    Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument

                    Dim AlignmentIdList As ObjectIdCollection = Nothing

                    If SiteName = My.Resources.AeccHFL_None Then

                        AlignmentIdList = CivDoc.GetSitelessAlignmentIds()

                    Else

                        AlignmentIdList = CivDoc.GetAlignmentIds()

                    End If

                    For Each AlignmentId As ObjectId In AlignmentIdList

                        Dim align_id As ObjectId = AlignmentId
                        Dim AlignmentEnt As Alignment = acTrans.GetObject(align_id, OpenMode.ForRead)
                        Dim strName As String = AlignmentEnt.Name

                        If strName = AlignName Then

                            GetAlignmentId = align_id
                            Exit For

                        End If

                    Next

                    acTrans.Commit()

                Catch ex As Exception

                    acTrans.Abort()
                    GetAlignmentId = ObjectId.Null

                End Try

            End With

        Catch ex As Exception

            GetAlignmentId = ObjectId.Null

        End Try

    End Function

#End Region

#Region "GetSampleLineNames"

    ''' <summary>
    ''' Returns the names of the sample lines in group SampleLineGroupName on the named alignment,
    ''' in the group's id order. The result is Nothing when the alignment or group is not found, an
    ''' empty array on exception, and an empty array for a group with no lines.
    ''' </summary>
    Public Function GetSampleLineNames(ByVal SiteName As String, ByVal AlignName As String, ByVal SampleLineGroupName As String) As String()

        GetSampleLineNames = Nothing

        Try

            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acTrans As OpenCloseTransaction
            Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acDoc.TransactionManager
            acTrans = uTrans.StartOpenCloseTransaction

            Try

                Dim acCurDb As Database = acDoc.Database
                Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
                Dim AlignmentEnt As Alignment = GetAlignmentEntity(AlignName, SiteName, acTrans, OpenMode.ForRead)

                If Not AlignmentEnt Is Nothing Then

                    If AlignmentEnt.Name = AlignName Then

                        Dim SampleLineGroupIdList As ObjectIdCollection = AlignmentEnt.GetSampleLineGroupIds()
                        Dim iSampleLineGroupCount As Integer

                        For Each SLGId As ObjectId In SampleLineGroupIdList

                            Dim SLGroupId As ObjectId = SLGId
                            Dim SampleLineGroup As SampleLineGroup = acTrans.GetObject(SLGroupId, OpenMode.ForRead)

                            If SampleLineGroup.Name = SampleLineGroupName Then

                                Dim SLGroupIdList As ObjectIdCollection = SampleLineGroup.GetSampleLineIds
                                iSampleLineGroupCount = SLGroupIdList.Count

                                ' The array is handed out before it is filled. Slots whose sample
                                ' line id is null stay Nothing.
                                Dim SampleLineNames(iSampleLineGroupCount - 1) As String
                                GetSampleLineNames = SampleLineNames

                                For i As Integer = 0 To iSampleLineGroupCount - 1

                                    Dim samplelineId As ObjectId = SLGroupIdList(i)

                                    If Not samplelineId.IsNull Then

                                        Dim curSampleLine As SampleLine = acTrans.GetObject(samplelineId, OpenMode.ForRead)
                                        SampleLineNames(i) = curSampleLine.Name

                                    End If

                                Next

                                ' Only the first group with the requested name is read.
                                Exit For

                            End If

                        Next

                    End If

                End If

                acTrans.Commit()

            Catch ex As Exception

                acTrans.Abort()
                GetSampleLineNames = New String() {}

            End Try

        Catch ex As Exception

            GetSampleLineNames = New String() {}

        End Try

    End Function


#End Region

    ''' <summary>
    ''' Builds one SampleLineData per sample line in the named group, using the section each line
    ''' has on surface SurfName. It returns True when at least one entry was filled. A missing
    ''' alignment makes GetSampleLineDatas throw, which is caught and returns False with the array
    ''' empty.
    ''' </summary>
    Public Function GetSampleLineDatas(ByVal SiteName As String, ByVal AlignName As String, ByVal SampleLineGroupName As String, ByVal SurfName As String, ByRef SampleLineDatas() As SampleLineData) As Boolean

        GetSampleLineDatas = False
        ' ReDim to -1 makes the ByRef array empty rather than Nothing, so callers can read Length
        ' even when nothing is found.
        ReDim SampleLineDatas(-1)

        Try

            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acTrans As OpenCloseTransaction
            Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acDoc.TransactionManager
            acTrans = uTrans.StartOpenCloseTransaction

            Try

                Dim acCurDb As Database = acDoc.Database
                Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
                Dim AlignmentEnt As Alignment = GetAlignmentEntity(AlignName, SiteName, acTrans, OpenMode.ForRead)

                Dim SampleLineGroupIdList As ObjectIdCollection = AlignmentEnt.GetSampleLineGroupIds()

                For Each SLGId As ObjectId In SampleLineGroupIdList

                    Dim SLGroupId As ObjectId = SLGId
                    Dim SampleLineGroup As SampleLineGroup = acTrans.GetObject(SLGroupId, OpenMode.ForRead)

                    If SampleLineGroup.Name = SampleLineGroupName Then

                        ' Get the SampleLine and Section Points

                        Dim SampleLineIdList As ObjectIdCollection = SampleLineGroup.GetSampleLineIds()
                        Dim iSampleLineCount As Integer = SampleLineIdList.Count

                        ' One slot per sample line. Slots for lines with a null id, or with no
                        ' section on the surface, keep default values with Nothing for name and
                        ' lists, so a caller iterating the array must check them.
                        ReDim SampleLineDatas(iSampleLineCount - 1)

                        For i As Integer = 0 To iSampleLineCount - 1

                            Dim sampleLineId As ObjectId = SampleLineIdList(i)

                            If Not sampleLineId.IsNull Then

                                Dim curSampleLine As SampleLine = acTrans.GetObject(sampleLineId, OpenMode.ForRead)
                                ' The surface is located by name again for each sample line by
                                ' scanning every surface.
                                Dim AllSurfIds As ObjectIdCollection = CivDoc.GetSurfaceIds

                                For Each SurfId As ObjectId In AllSurfIds

                                    Dim Surf_id As ObjectId = SurfId
                                    Dim Surf As Autodesk.Civil.Land.DatabaseServices.Surface = acTrans.GetObject(Surf_id, OpenMode.ForRead)

                                    If Surf.Name = SurfName Then

                                        Dim SectionId As ObjectId = curSampleLine.GetSectionId(Surf_id)

                                        ' The line has no section on this surface, so the surface
                                        ' loop ends and the slot stays default.
                                        If SectionId.IsNull Then

                                            Exit For

                                        End If

                                        Dim Section As Autodesk.Civil.Land.DatabaseServices.Section = acTrans.GetObject(SectionId, OpenMode.ForRead)

                                        Dim newData As SampleLineData = New SampleLineData

                                        With newData

                                            .m_SampleLineName = curSampleLine.Name
                                            .m_SampleLineObjectId = sampleLineId
                                            .m_SourceSurfaceName = SurfName
                                            .m_Station = curSampleLine.Station
                                            .m_Section = New SectionData
                                            .m_Vertices = New List(Of PointData)

                                        End With

                                        Dim VertexPts As SampleLineVertexCollection = curSampleLine.Vertices

                                        For Each pt As SampleLineVertex In VertexPts

                                            Dim curData As PointData = New PointData

                                            With curData

                                                .m_X = pt.Location.X
                                                .m_Y = pt.Location.Y
                                                .m_Z = pt.Location.Z

                                            End With

                                            newData.m_Vertices.Add(curData)

                                        Next

                                        newData.m_Section.m_Points = New List(Of SectionPointLocation)

                                        Dim SectionPts As SectionPointCollection = Section.SectionPoints

                                        For Each pt As SectionPoint In SectionPts

                                            Dim curData2 As SectionPointLocation = New SectionPointLocation

                                            With curData2

                                                ' A section point's X is its offset across the
                                                ' sample line and its Y its elevation.
                                                .m_Offset = pt.Location.X
                                                .m_Elevation = pt.Location.Y

                                            End With

                                            newData.m_Section.m_Points.Add(curData2)

                                        Next

                                        SampleLineDatas(i) = newData

                                        ' Any one filled slot makes the result True, even if other
                                        ' slots stayed default.
                                        GetSampleLineDatas = True

                                        Exit For

                                    End If

                                Next

                            End If

                        Next

                        ' After the first group with the requested name is processed, the group
                        ' loop ends.
                        Exit For

                    End If

                Next

                acTrans.Commit()

            Catch ex As Exception

                acTrans.Abort()
                GetSampleLineDatas = False

            End Try

        Catch ex As Exception

            GetSampleLineDatas = False

        End Try

    End Function


#Region "SiteNameFromAlignment"

    ''' <summary>
    ''' Returns the name of the alignment's site, or the None text when the alignment is siteless or
    ''' has a null site id. The site is opened ForRead in the caller's transaction. Failures are
    ''' rethrown with a prefixed message.
    ''' </summary>
    Public Function SiteNameFromAlignment(ByVal Align As Alignment, ByRef CurTransaction As OpenCloseTransaction) As String

        SiteNameFromAlignment = My.Resources.AeccHFL_None

        Try

            If Align.IsSiteless = False Then

                Dim SiteId As ObjectId = Align.SiteId

                If Not SiteId.IsNull Then

                    Dim SiteObj As Site = CurTransaction.GetObject(SiteId, OpenMode.ForRead)
                    SiteNameFromAlignment = SiteObj.Name

                End If

            End If

        Catch ex As Exception

            Dim strMsg As String = "SiteNameFromAlignment(...) failed - " & ex.Message
            SiteNameFromAlignment = ""
            Throw New Exception(strMsg)

        End Try

    End Function

#End Region

#Region "SelectSurface"

    ''' <summary>
    ''' Prompts for a single TIN surface (DXF start code AECC_TIN_SURFACE) and returns its name.
    ''' Unlike SelectAlignment, every outcome ends the loop: problems are returned in Emsg instead
    ''' of a message box, and cancel sets Emsg to the no-surface text and returns False.
    ''' </summary>
    Public Function SelectSurface( _
                ByVal PromptString As String, _
                ByRef SurfaceName As String, _
                ByRef Emsg As String) As Boolean

        SelectSurface = False
        SurfaceName = ""

        Try

            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acTrans As OpenCloseTransaction
            Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acDoc.TransactionManager
            acTrans = uTrans.StartOpenCloseTransaction

            Try

                Dim bDone As Boolean
                Dim acCurDb As Database = acDoc.Database
                Dim ed As Editor = acDoc.Editor
                Dim acSelOpts As PromptSelectionOptions
                Dim acSelFlt As SelectionFilter
                Dim SelFiltItem() As TypedValue
                Dim tv As New TypedValue(DxfCode.Start, "AECC_TIN_SURFACE")
                SelFiltItem = New TypedValue() {tv}
                acSelFlt = New SelectionFilter(SelFiltItem)
                acSelOpts = New PromptSelectionOptions
                acSelOpts.MessageForAdding = PromptString
                acSelOpts.SingleOnly = True
                bDone = False

                While Not bDone

                    Dim acSSPrompt As PromptSelectionResult = ed.GetSelection(acSelOpts, acSelFlt)
                    Dim acSSet As SelectionSet

                    CmdLine("")
                    Select Case acSSPrompt.Status

                        Case PromptStatus.OK

                            acSSet = acSSPrompt.Value

                            ' Only a selection of exactly one object yields a name.
                            If acSSet.Count < 2 And acSSet.Count > 0 Then

                                Dim AcObj As SelectedObject = acSSet(0)
                                Dim Surface_id As ObjectId = AcObj.ObjectId

                                If Not Surface_id.IsNull Then

                                    Dim Surf_Obj As Autodesk.Civil.Land.DatabaseServices.Surface = acTrans.GetObject(Surface_id, OpenMode.ForRead)
                                    SurfaceName = Surf_Obj.Name
                                    SelectSurface = True
                                    bDone = True

                                End If

                            ElseIf acSSet.Count = 0 Then

                                Emsg = My.Resources.AeccHFL_NoSurfacesSelected
                                bDone = True

                            Else

                                Emsg = My.Resources.AeccHFL_MoreThanOneSurfaceSelected
                                bDone = True

                            End If

                        Case Else

                            Emsg = My.Resources.AeccHFL_NoSurfacesSelected
                            bDone = True

                    End Select

                End While

                acTrans.Commit()

            Catch ex As Exception

                acTrans.Abort()
                SelectSurface = False

            End Try

        Catch ex As Exception
            SelectSurface = False
        End Try


    End Function

    ''' <summary>
    ''' Returns the first surface whose name equals SurfaceName, opened ForRead in the caller's
    ''' transaction, or Nothing when none matches. Surfaces checked before the match are also opened
    ''' in that transaction.
    ''' </summary>
    Public Function GetSurfaceEntity(ByVal SurfaceName As String, ByRef CurTransaction As OpenCloseTransaction) As Autodesk.Civil.Land.DatabaseServices.Surface

        GetSurfaceEntity = Nothing

        Try

            ' Go get the current Surfaces
            Dim CivilDoc As CivilDocument = CivilApplication.ActiveDocument
            Dim SurfaceIds As ObjectIdCollection = CivilDoc.GetSurfaceIds

            For Each SurfaceId As ObjectId In SurfaceIds

                Dim surface_id As ObjectId = SurfaceId
                Dim surf As Autodesk.Civil.Land.DatabaseServices.Surface = CurTransaction.GetObject(surface_id, OpenMode.ForRead)

                If Not (surf.Name <> SurfaceName) Then

                    GetSurfaceEntity = surf
                    Exit For

                End If

            Next

        Catch ex As Exception

            Dim strMsg As String = "GetSurfaceEntity(...) failed - " & ex.Message
            GetSurfaceEntity = Nothing
            Throw New Exception(strMsg)

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Number of surfaces in the active Civil document; 0 on any failure, including when no
    ''' document is open.
    ''' </summary>
    Public Function GetSurfaceCount() As Integer

        GetSurfaceCount = 0

        Try

            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acTrans As OpenCloseTransaction
            Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acDoc.TransactionManager
            acTrans = uTrans.StartOpenCloseTransaction

            Try


                ' Go get the current Surfaces
                Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
                Dim SurfaceIds As ObjectIdCollection = CivDoc.GetSurfaceIds

                GetSurfaceCount = SurfaceIds.Count

                acTrans.Commit()

            Catch ex As Exception

                acTrans.Abort()
                GetSurfaceCount = 0

            End Try

        Catch ex As Exception

            GetSurfaceCount = 0

        End Try

    End Function

#Region "AddStageStorageTables"

    ''' <summary>
    ''' Asks the user for an insertion point and then builds a stage-storage table. The table has a
    ''' title, seven header columns labeled with the drawing's units, and the caller's rows, and it
    ''' is created with style StageStorageTableStyle and 3.0 as the last argument. It returns False
    ''' when no point is picked or on error.
    ''' </summary>
    Public Function AddStageStorageTables(ByVal kTableType As eC3DStorageTableType, ByVal RowDatas As List(Of RowData)) As Boolean

        AddStageStorageTables = False

        Try

            Dim Emsg As String = My.Resources.AeccHFL_PickPointForTable
            Dim sPoint As Point3d = New Point3d
            Dim bPoint As Boolean
            bPoint = GetPickPoint(Emsg, sPoint)
            CmdLine("")

            If bPoint Then

                Dim sUnits As String = ""
                Dim sArea As String = ""
                Dim sVolume As String = ""

                ' Feet drawings get the foot labels and any other unit gets metric ones, following
                ' GetUnits.
                Dim eUnits As eC3DUnitsType = GetUnits()
                Select Case eUnits

                    Case eC3DUnitsType.kFeet
                        '==================================
                        sUnits = My.Resources.AeccHFL_ft
                        sArea = My.Resources.AeccHFL_sq_ft
                        sVolume = My.Resources.AeccHFL_cu_ft
                    Case eC3DUnitsType.kMeters
                        '==================================
                        sUnits = My.Resources.AeccHFL_m
                        sArea = My.Resources.AeccHFL_sq_m
                        sVolume = My.Resources.AeccHFL_cu_m

                End Select

                Dim TableData As TableData = New TableData
                TableData.m_Location = sPoint
                TableData.m_Title = My.Resources.AeccHFL_StageStorageTable
                ' Title text height 6.0 and header row height 5.0, in drawing units.
                TableData.m_TitleHeight = 6.0
                TableData.m_TitleAlignment = eCellAlignment.kMiddleCenter
                TableData.m_HeaderRowHeight = 5.0
                TableData.m_RowDatas = RowDatas
                TableData.m_HeaderDatas = New List(Of HeaderData)

                Dim iSizePer As Double = 5.5

                ' The columns are fixed at seven, in this order: elevation, area, depth,
                ' average-end incremental volume, average-end total volume, conic incremental
                ' volume and conic total volume. Each header is built from up to three lines.
                For iColumnCount As Integer = 0 To 6

                    Dim NewHeaderData As HeaderData = New HeaderData
                    NewHeaderData.m_Width = 20.0
                    NewHeaderData.m_kAlignment = eCellAlignment.kBottomCenter
                    NewHeaderData.m_TextHeight = 5.0

                    Dim strCol As String = ""
                    Dim strCol1 As String = ""
                    Dim strCol2 As String = ""
                    Dim strCol3 As String = ""

                    Select Case iColumnCount

                        Case 0
                            strCol = My.Resources.AeccHFL_Elev
                            strCol3 = strCol

                        Case 1
                            strCol = My.Resources.AeccHFL_Area
                            strCol2 = "(" & sArea & ")"
                            strCol3 = strCol & vbNewLine & strCol2

                        Case 2
                            strCol = My.Resources.AeccHFL_Depth
                            strCol2 = "(" & sUnits & ")"
                            strCol3 = strCol & vbNewLine & strCol2

                        Case 3
                            strCol = My.Resources.AeccHFL_AvgEnd
                            strCol1 = My.Resources.AeccHFL_IncVol
                            strCol2 = "(" & sVolume & ")"
                            strCol3 = strCol & vbNewLine & strCol1 & vbNewLine & strCol2

                        Case 4
                            strCol = My.Resources.AeccHFL_AvgEnd
                            strCol1 = My.Resources.AeccHFL_TotalVol
                            strCol2 = "(" & sVolume & ")"
                            strCol3 = strCol & vbNewLine & strCol1 & vbNewLine & strCol2

                        Case 5
                            strCol = My.Resources.AeccHFL_Conic
                            strCol1 = My.Resources.AeccHFL_IncVol
                            strCol2 = "(" & sVolume & ")"
                            strCol3 = strCol & vbNewLine & strCol1 & vbNewLine & strCol2

                        Case 6
                            strCol = My.Resources.AeccHFL_Conic
                            strCol1 = My.Resources.AeccHFL_TotalVol
                            strCol2 = "(" & sVolume & ")"
                            strCol3 = strCol & vbNewLine & strCol1 & vbNewLine & strCol2

                    End Select

                    ' A column whose label resource is empty gets no header entry at all.
                    If strCol.Length > 0 Then

                        ' The width is the longest of the three header lines times 5.5; strCol3
                        ' holds the joined text with newlines, so it is not measured. For example,
                        ' a 12-character label over a 7-character unit line gives 12 × 5.5 = 66.
                        Dim iWidth As Double = strCol.Length
                        If strCol1.Length > iWidth Then iWidth = strCol1.Length
                        If strCol2.Length > iWidth Then iWidth = strCol2.Length
                        NewHeaderData.m_Width = iWidth * iSizePer
                        NewHeaderData.m_Value = strCol3
                        TableData.m_HeaderDatas.Add(NewHeaderData)

                    End If

                Next

                AddStageStorageTables = CreateTable(TableData, "StageStorageTableStyle", 3.0)

            End If

        Catch ex As Exception

            AddStageStorageTables = False

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Writes a HEC-RAS text file for one alignment, surface and sample line group. It collects
    ''' section data, sorts it, writes the header, computes alignment coordinates, writes the stream
    ''' network and then each sample line section. It returns True only when the alignment and
    ''' surface were both found and every writer returned without throwing.
    ''' </summary>
    Public Function ExportHECRASInfo(ByVal Filename As String,
                                     ByVal RiverName As String,
                                     ByVal SurfaceName As String,
                                     ByVal AlignName As String,
                                     ByVal SiteName As String,
                                     ByVal SLGrpName As String) As Boolean

        ExportHECRASInfo = False

        Try

            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acTrans As OpenCloseTransaction
            Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acDoc.TransactionManager
            acTrans = uTrans.StartOpenCloseTransaction

            Try

                Dim acCurDb As Database = acDoc.Database
                ' Output mode creates the file or truncates an existing one, so the old content is
                ' gone even if the export later stops early.
                Dim FN As Integer = FreeFile()
                FileOpen(FN, Filename, Microsoft.VisualBasic.OpenMode.Output)

                Try

                    '1. For the given Alignment and Surface, get all the SampleLines and SampleLine Section Points we want
                    '   Save this info into one or more structures

                    Dim SampleLineDatas() As SampleLineData = Nothing
                    Dim bValid As Boolean = GetSampleLineDatas(SiteName, AlignName, SLGrpName, SurfaceName, SampleLineDatas)

                    If bValid Then

                        ' Length counts every slot, including default slots for sample lines that
                        ' had no section on the surface.
                        Dim iSampleLineCount As Integer = SampleLineDatas.Length

                        If iSampleLineCount > 0 Then

                            ' Keep'em sorted
                            '
                            QuickSortSampleLines(SampleLineDatas, 0.0, iSampleLineCount - 1)

                            ' The river name overrides the alignment name when given, and the None
                            ' site falls back to the alignment name; both values are passed to the
                            ' writers below.
                            Dim sStreamName As String = AlignName
                            If RiverName <> "" Then

                                sStreamName = RiverName

                            End If

                            Dim sSiteName As String = SiteName
                            If sSiteName = My.Resources.AeccHFL_None Then

                                sSiteName = AlignName

                            End If

                            '2. Now Write HEC-RAS header and other info before Sections

                            ExportHECRASHeader(FN, sStreamName, iSampleLineCount)

                            '3. Now Get the Alignment Profile Info

                            Dim AlignmentEnt As Alignment = GetAlignmentEntity(AlignName, SiteName, acTrans, OpenMode.ForRead)

                            If Not AlignmentEnt Is Nothing Then

                                Dim SurfaceEntity As Autodesk.Civil.Land.DatabaseServices.Surface = GetSurfaceEntity(SurfaceName, acTrans)

                                If Not SurfaceEntity Is Nothing Then

                                    ' Now we can get the Exact Alignment data for the Station Offsets and Elevations
                                    Dim Coords(0) As Double
                                    Dim isAlignReversed As Boolean = False
                                    GetAlignmentEntityCoords(AlignmentEnt, SurfaceEntity, Coords, isAlignReversed)

                                    ' Get Info needed for the Stream Network Section and Write it
                                    ExportHECRASStreamNetwork(FN, sStreamName, isAlignReversed, sSiteName, Coords, AlignmentEnt.StartingStation)

                                    '4. Process each SampleLine and Write the HEC-RAS section for each one

                                    ExportHECRASSampleLines(FN, SampleLineDatas, AlignmentEnt, sStreamName, sSiteName, acTrans)

                                    CmdLine(My.Resources.AeccHFL_StreamExportedTo & " " & Filename)
                                    CmdLine("")

                                    ExportHECRASInfo = True

                                End If

                            End If

                        Else

                            ' Without sample lines, nothing is written and the result stays False,
                            ' but the file has already been created or truncated.
                            MsgBox(My.Resources.AeccHFL_NoSections_Exiting, _
                                   MsgBoxStyle.OkOnly, _
                                   Nothing)

                        End If

                    End If

                    ' Objects opened through acTrans are passed to the writers, so the transaction
                    ' is committed only after all writing is done, and the file is closed after
                    ' that.
                    acTrans.Commit()

                    ' Close the export file
                    '
                    FileClose(FN)

                Catch ex As Exception

                    acTrans.Abort()
                    FileClose(FN)
                    ExportHECRASInfo = False

                End Try

            Catch ex As Exception

                ' Reached when FreeFile or FileOpen fails, before the inner handler exists; the
                ' file number is not closed here.
                acTrans.Abort()
                ExportHECRASInfo = False

            End Try

        Catch ex As Exception

            ExportHECRASInfo = False

        End Try


    End Function

#Region "CreateBanks"

    ''' <summary>
    ''' Finds where the bank lines cross one sample line. For each object in m_SelectionSets(0)
    ''' (left) and (1) (right), it uses the object as a bank alignment, or builds one from it if it
    ''' is not an alignment. BankLeft and BankRight receive the crossing distance from the line's
    ''' first vertex as a fraction of the line's length, and LSta and RSta the station along the
    ''' bank alignment.
    ''' </summary>
    Public Function CreateBanks(ByVal Reach As Alignment, _
                                ByVal sampLine As SampleLineData, _
                                ByRef BankLeft As Double, _
                                ByRef BankRight As Double, _
                                ByRef LSta As Double, _
                                ByRef RSta As Double) As Boolean

        CreateBanks = False
        Try

            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim uTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acDoc.TransactionManager
            Dim nTrans As OpenCloseTransaction
            ' The bank site is named by prefixing the reach's display name. It is fetched or
            ' created in its own committed transaction so later transactions can find it.
            Dim sSiteName As String = My.Resources.AeccHFL_BankDash & Reach.DisplayName
            nTrans = uTrans.StartOpenCloseTransaction
            GetSiteEntity(sSiteName, True, nTrans, OpenMode.ForRead)
            nTrans.Commit()

            '-------------------------------------------------------------------------------------------------

            Dim Pt1 As PointData = sampLine.m_Vertices(0)
            Dim SampLength As Double

            Dim Pt2 As PointData = sampLine.m_Vertices(sampLine.m_Vertices.Count - 1)

            ' Plan length of the sample line between its first and last vertex. For example,
            ' vertices (0,0) and (30,40) give 50, and a crossing 20 units from the first vertex
            ' gives 20 / 50 = 0.4.
            SampLength = Math.Sqrt((Pt2.m_Y - Pt1.m_Y) ^ 2 + (Pt2.m_X - Pt1.m_X) ^ 2)

            ' Get the Alignment style, the Alignment label set style (if one exists) and the Alignment layer name.
            Dim Style As String = Reach.StyleName
            Dim LabelSet As String = GetAlignLabelGroup()
            Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
            Dim objectLayers As SettingsObjectLayers = CivDoc.Settings.DrawingSettings.ObjectLayerSettings
            Dim objectLayer As SettingsObjectLayer = objectLayers.GetObjectLayerSetting(SettingsObjectLayerType.Alignment)
            Dim LayerName As String = objectLayer.LayerName

            Dim bOk As Boolean

            Dim totalSets As Integer = 0
            Dim iSets As Integer = 0

            For iSelSet As Integer = 0 To 1

                Dim sDash As String = ""

                Select Case iSelSet

                    Case 0

                        sDash = My.Resources.AeccHFL_LeftBankDash

                    Case 1

                        sDash = My.Resources.AeccHFL_RightBankDash

                End Select

                Dim oSelSet As SelectionSet = m_SelectionSets(iSelSet)

                If Not oSelSet Is Nothing Then

                    For Each oObj As SelectedObject In oSelSet

                        ' totalSets counts every selected object with a non-null id, whether or
                        ' not its crossing is found.
                        totalSets = totalSets + 1 'Count the number of selected objects

                        Dim alignid As ObjectId = oObj.ObjectId

                        If Not alignid.IsNull Then

                            Dim almt As Alignment = Nothing

                            Try

                                Dim nTrans1 As OpenCloseTransaction = uTrans.StartOpenCloseTransaction
                                If Not (nTrans1 Is Nothing) Then

                                    Try

                                        ' Probe open: with Option Strict Off, assigning a
                                        ' non-alignment object here throws an invalid cast, which
                                        ' sends control to the catch path that builds an
                                        ' alignment.
                                        almt = nTrans1.GetObject(alignid, OpenMode.ForRead)

                                        nTrans1.Abort()
                                        almt = Nothing

                                        Dim nTrans2 As OpenCloseTransaction = uTrans.StartOpenCloseTransaction
                                        Dim Samp As SampleLine = nTrans2.GetObject(sampLine.m_SampleLineObjectId, OpenMode.ForRead)
                                        ' The alignment is reopened ForWrite in a fresh
                                        ' transaction alongside the sample line; the transaction
                                        ' is committed only when a crossing is found.
                                        almt = nTrans2.GetObject(alignid, OpenMode.ForWrite)

                                        If Not (almt Is Nothing) Then

                                            Select Case iSelSet

                                                Case 0

                                                    Dim dist As Double = 0.0

                                                    bOk = DistanceToAndStationAtIntersectionPoint(almt, Samp, Pt1, dist, LSta)

                                                    If bOk Then

                                                        ' A later object in the same selection set
                                                        ' overwrites an earlier result, so the last
                                                        ' successful crossing per side is what the caller
                                                        ' sees.
                                                        BankLeft = dist / SampLength

                                                        nTrans2.Commit()
                                                        iSets = iSets + 1 'Count the total number of successful sets

                                                    Else

                                                        nTrans2.Abort()

                                                    End If


                                                Case 1

                                                    Dim dist As Double = 0.0

                                                    bOk = DistanceToAndStationAtIntersectionPoint(almt, Samp, Pt1, dist, RSta)

                                                    If bOk Then

                                                        BankRight = dist / SampLength

                                                        nTrans2.Commit()
                                                        iSets = iSets + 1 'Count the total number of successful sets

                                                    Else

                                                        nTrans2.Abort()

                                                    End If

                                            End Select

                                        Else

                                            nTrans2.Abort()

                                        End If

                                    Catch ex As Exception

                                        ' The selected object is not an alignment. An existing
                                        ' bank alignment named side prefix plus reach name is
                                        ' reused from the bank site; otherwise one is built from
                                        ' the selected object and reversed.
                                        Dim nTrans3 As OpenCloseTransaction

                                        almt = Nothing
                                        nTrans1.Abort()

                                        nTrans3 = uTrans.StartOpenCloseTransaction

                                        Dim Samp As SampleLine = nTrans3.GetObject(sampLine.m_SampleLineObjectId, OpenMode.ForRead)

                                        Dim AlgName As String = sDash & Reach.DisplayName

                                        Select Case iSelSet

                                            Case 0

                                                almt = GetAlignmentEntity(AlgName, sSiteName, nTrans3, OpenMode.ForWrite)

                                                If almt Is Nothing Then

                                                    ' CreateAlignmentEntity erases the source object
                                                    ' once the alignment exists, so on a later call the
                                                    ' named bank alignment is found instead of built.
                                                    almt = CreateAlignmentEntity(sSiteName, alignid, AlgName, Style, LabelSet, LayerName, nTrans3)

                                                    If Not almt Is Nothing Then

                                                        almt.Reverse()

                                                    End If

                                                End If

                                                If Not almt Is Nothing Then

                                                    Dim dist As Double = 0.0
                                                    bOk = DistanceToAndStationAtIntersectionPoint(almt, Samp, Pt1, dist, LSta)

                                                    If bOk Then

                                                        BankLeft = dist / SampLength

                                                        nTrans3.Commit()
                                                        iSets = iSets + 1 'Count the total number of successful sets

                                                    Else

                                                        nTrans3.Abort()

                                                    End If

                                                Else

                                                    nTrans3.Abort()

                                                End If


                                            Case 1

                                                almt = GetAlignmentEntity(AlgName, sSiteName, nTrans3, OpenMode.ForWrite)

                                                If almt Is Nothing Then

                                                    almt = CreateAlignmentEntity(sSiteName, alignid, AlgName, Style, LabelSet, LayerName, nTrans3)

                                                    If Not almt Is Nothing Then

                                                        almt.Reverse()

                                                    End If

                                                End If

                                                If Not almt Is Nothing Then

                                                    Dim dist As Double = 0.0
                                                    bOk = DistanceToAndStationAtIntersectionPoint(almt, Samp, Pt1, dist, RSta)

                                                    If bOk Then

                                                        BankRight = dist / SampLength

                                                        nTrans3.Commit()
                                                        iSets = iSets + 1 'Count the total number of successful sets

                                                    Else

                                                        nTrans3.Abort()

                                                    End If

                                                Else

                                                    nTrans3.Abort()

                                                End If

                                        End Select

                                    End Try

                                End If

                            Catch ex As Exception

                            End Try

                        End If

                    Next

                End If

            Next

            ' Success requires at least two processed objects, each of which produced a crossing;
            ' a single bank, or any side without an intersection, gives False.
            If totalSets > 1 And totalSets = iSets Then

                CreateBanks = True

            End If

        Catch ex As Exception

            CreateBanks = False

        End Try

    End Function

#End Region

#Region "DistanceToAndStationAtIntersectionPoint"

    ''' <summary>
    ''' Intersects the alignment with the sample line, both extended as needed, and uses the first
    ''' intersection point found. It returns the plan distance from StartVertex and the alignment
    ''' station at that point. When there is no intersection, pts(0) throws, the error is swallowed,
    ''' and the result is False with both outputs 0.
    ''' </summary>
    Public Function DistanceToAndStationAtIntersectionPoint(ByRef AlignmentObj As Alignment, _
                                                       ByVal SampleLineDbObj As SampleLine, _
                                                       ByVal StartVertex As PointData, _
                                                       ByRef Distance As Double, _
                                                       ByRef Station As Double) As Boolean

        'this function delivers the distance between the first vertex of the sampleline and the intersection point
        'and the station along the alignment of the intersection point.

        DistanceToAndStationAtIntersectionPoint = False
        Distance = 0.0
        Station = 0.0

        If Not AlignmentObj Is Nothing AndAlso Not SampleLineDbObj Is Nothing Then

            Dim pts As Point3dCollection = New Point3dCollection
            Dim projPlane As Plane = New Plane

            Try

                ' Intersect.ExtendBoth lets a sample line that stops short of the bank still
                ' produce a crossing; the default Plane projects onto the XY plane.
                AlignmentObj.IntersectWith(SampleLineDbObj, Intersect.ExtendBoth, projPlane, pts, New IntPtr(0), New IntPtr(0))
                Dim inX As Double = pts(0).X
                Dim inY As Double = pts(0).Y

                'Calculate the distance between the first vertex of the sampleline and intersection point
                Distance = Math.Sqrt((StartVertex.m_Y - inY) ^ 2 + (StartVertex.m_X - inX) ^ 2)
                Dim stat As Double = 0.0

                ' Only the station is kept; the offset returned into stat is discarded.
                AlignmentObj.StationOffset(inX, inY, Station, stat)
                DistanceToAndStationAtIntersectionPoint = True

            Catch ex As Exception

            End Try

        End If

    End Function

#End Region

#Region "Display help files"

    ''' <summary>
    ''' Builds the full help file path by appending a Help subfolder and the topic file name to the
    ''' application's install directory, for example &lt;install
    ''' dir&gt;\Help\IDH_AECC_EXTENSION_SST_BASIN_VOLUME.HTM. Existence of the file is not checked.
    ''' </summary>
    Public Function getReportsHelpFile(ByVal fnHelpFile As String) As String

        getReportsHelpFile = My.Application.Info.DirectoryPath() & "\Help\" & _
                             fnHelpFile
    End Function

#End Region

End Module
