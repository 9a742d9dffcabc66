Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Public Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AeccHydroFeatures.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Public ReadOnly Property AeccHF_Area() As String
            Get
                Return ResourceManager.GetString("AeccHF_Area", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_AveArea() As String
            Get
                Return ResourceManager.GetString("AeccHF_AveArea", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_AvgEndArea() As String
            Get
                Return ResourceManager.GetString("AeccHF_AvgEndArea", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_Both() As String
            Get
                Return ResourceManager.GetString("AeccHF_Both", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_Conic() As String
            Get
                Return ResourceManager.GetString("AeccHF_Conic", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_ConicVol() As String
            Get
                Return ResourceManager.GetString("AeccHF_ConicVol", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_ContourArea() As String
            Get
                Return ResourceManager.GetString("AeccHF_ContourArea", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_ContourElev() As String
            Get
                Return ResourceManager.GetString("AeccHF_ContourElev", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_cu_ft() As String
            Get
                Return ResourceManager.GetString("AeccHF_cu_ft", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_cu_m() As String
            Get
                Return ResourceManager.GetString("AeccHF_cu_m", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_CumulativeVol() As String
            Get
                Return ResourceManager.GetString("AeccHF_CumulativeVol", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_Elev() As String
            Get
                Return ResourceManager.GetString("AeccHF_Elev", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_EnterContourData() As String
            Get
                Return ResourceManager.GetString("AeccHF_EnterContourData", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_ExportDataToGeoFile() As String
            Get
                Return ResourceManager.GetString("AeccHF_ExportDataToGeoFile", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_ft() As String
            Get
                Return ResourceManager.GetString("AeccHF_ft", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_GeoFileFilters() As String
            Get
                Return ResourceManager.GetString("AeccHF_GeoFileFilters", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_HECRAS_HelpFilename() As String
            Get
                Return ResourceManager.GetString("AeccHF_HECRAS_HelpFilename", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_HHDash() As String
            Get
                Return ResourceManager.GetString("AeccHF_HHDash", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_IncrementalDepth() As String
            Get
                Return ResourceManager.GetString("AeccHF_IncrementalDepth", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_IncrementalVol() As String
            Get
                Return ResourceManager.GetString("AeccHF_IncrementalVol", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_LoadStageStorageTable() As String
            Get
                Return ResourceManager.GetString("AeccHF_LoadStageStorageTable", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_m() As String
            Get
                Return ResourceManager.GetString("AeccHF_m", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_NoPolylinesSelected() As String
            Get
                Return ResourceManager.GetString("AeccHF_NoPolylinesSelected", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_NoSites_Exiting() As String
            Get
                Return ResourceManager.GetString("AeccHF_NoSites_Exiting", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_NoSurfaces_Exiting() As String
            Get
                Return ResourceManager.GetString("AeccHF_NoSurfaces_Exiting", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_NoSurfacesInDrawing() As String
            Get
                Return ResourceManager.GetString("AeccHF_NoSurfacesInDrawing", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_NotAHECRASExport() As String
            Get
                Return ResourceManager.GetString("AeccHF_NotAHECRASExport", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_NotApplicable() As String
            Get
                Return ResourceManager.GetString("AeccHF_NotApplicable", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_NoVolumeData() As String
            Get
                Return ResourceManager.GetString("AeccHF_NoVolumeData", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_NumberOfPlinesIs() As String
            Get
                Return ResourceManager.GetString("AeccHF_NumberOfPlinesIs", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_OnePolylineHasElevZero() As String
            Get
                Return ResourceManager.GetString("AeccHF_OnePolylineHasElevZero", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_Poly() As String
            Get
                Return ResourceManager.GetString("AeccHF_Poly", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_RASimport() As String
            Get
                Return ResourceManager.GetString("AeccHF_RASimport", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_SaveSSReport() As String
            Get
                Return ResourceManager.GetString("AeccHF_SaveSSReport", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_SaveStageStorageTable() As String
            Get
                Return ResourceManager.GetString("AeccHF_SaveStageStorageTable", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_SDFFileFilters() As String
            Get
                Return ResourceManager.GetString("AeccHF_SDFFileFilters", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_SDFImportCompleted() As String
            Get
                Return ResourceManager.GetString("AeccHF_SDFImportCompleted", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_SelectPolylinesRepresentingContours() As String
            Get
                Return ResourceManager.GetString("AeccHF_SelectPolylinesRepresentingContours", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_SelectSDFToImport() As String
            Get
                Return ResourceManager.GetString("AeccHF_SelectSDFToImport", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_SelectSingleAlignment() As String
            Get
                Return ResourceManager.GetString("AeccHF_SelectSingleAlignment", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_SelectSinglePlineOrAlignment() As String
            Get
                Return ResourceManager.GetString("AeccHF_SelectSinglePlineOrAlignment", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_SelectSingleSurface() As String
            Get
                Return ResourceManager.GetString("AeccHF_SelectSingleSurface", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_SelectSurfaceContainingContours() As String
            Get
                Return ResourceManager.GetString("AeccHF_SelectSurfaceContainingContours", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_sq_ft() As String
            Get
                Return ResourceManager.GetString("AeccHF_sq_ft", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_sq_m() As String
            Get
                Return ResourceManager.GetString("AeccHF_sq_m", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_SS_HelpFilename() As String
            Get
                Return ResourceManager.GetString("AeccHF_SS_HelpFilename", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_SSTFileFilters() As String
            Get
                Return ResourceManager.GetString("AeccHF_SSTFileFilters", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_StageStorageTableFileFilters() As String
            Get
                Return ResourceManager.GetString("AeccHF_StageStorageTableFileFilters", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_TempPlines() As String
            Get
                Return ResourceManager.GetString("AeccHF_TempPlines", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHF_TinSurfaceNotSelected() As String
            Get
                Return ResourceManager.GetString("AeccHF_TinSurfaceNotSelected", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AeccHydroFeatures() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("AeccHydroFeatures", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property
    End Module
End Namespace
