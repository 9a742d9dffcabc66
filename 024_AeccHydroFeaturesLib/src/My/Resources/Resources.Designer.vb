Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AeccHydroFeaturesLib.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Area.
        '''</summary>
        Friend ReadOnly Property AeccHFL_Area() As String
            Get
                Return ResourceManager.GetString("AeccHFL_Area", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Avg End.
        '''</summary>
        Friend ReadOnly Property AeccHFL_AvgEnd() As String
            Get
                Return ResourceManager.GetString("AeccHFL_AvgEnd", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to --&gt;.
        '''</summary>
        Friend ReadOnly Property AeccHFL_BankDash() As String
            Get
                Return ResourceManager.GetString("AeccHFL_BankDash", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to AeccHydroFeaturesLib.
        '''</summary>
        Friend ReadOnly Property AeccHFL_C3DAppName() As String
            Get
                Return ResourceManager.GetString("AeccHFL_C3DAppName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Conic.
        '''</summary>
        Friend ReadOnly Property AeccHFL_Conic() As String
            Get
                Return ResourceManager.GetString("AeccHFL_Conic", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cu.Ft..
        '''</summary>
        Friend ReadOnly Property AeccHFL_cu_ft() As String
            Get
                Return ResourceManager.GetString("AeccHFL_cu_ft", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cu.mt..
        '''</summary>
        Friend ReadOnly Property AeccHFL_cu_m() As String
            Get
                Return ResourceManager.GetString("AeccHFL_cu_m", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Depth.
        '''</summary>
        Friend ReadOnly Property AeccHFL_Depth() As String
            Get
                Return ResourceManager.GetString("AeccHFL_Depth", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Elevation.
        '''</summary>
        Friend ReadOnly Property AeccHFL_Elev() As String
            Get
                Return ResourceManager.GetString("AeccHFL_Elev", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Feet.
        '''</summary>
        Friend ReadOnly Property AeccHFL_Feet() As String
            Get
                Return ResourceManager.GetString("AeccHFL_Feet", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Ft..
        '''</summary>
        Friend ReadOnly Property AeccHFL_ft() As String
            Get
                Return ResourceManager.GetString("AeccHFL_ft", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Inc. Vol..
        '''</summary>
        Friend ReadOnly Property AeccHFL_IncVol() As String
            Get
                Return ResourceManager.GetString("AeccHFL_IncVol", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;--.
        '''</summary>
        Friend ReadOnly Property AeccHFL_LeftBankDash() As String
            Get
                Return ResourceManager.GetString("AeccHFL_LeftBankDash", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to m..
        '''</summary>
        Friend ReadOnly Property AeccHFL_m() As String
            Get
                Return ResourceManager.GetString("AeccHFL_m", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Meters.
        '''</summary>
        Friend ReadOnly Property AeccHFL_Meters() As String
            Get
                Return ResourceManager.GetString("AeccHFL_Meters", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Metric.
        '''</summary>
        Friend ReadOnly Property AeccHFL_METRIC() As String
            Get
                Return ResourceManager.GetString("AeccHFL_METRIC", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to More than one Alignment selected.  Please select only one Alignment.
        '''</summary>
        Friend ReadOnly Property AeccHFL_MoreThanOneAlignmentSelected() As String
            Get
                Return ResourceManager.GetString("AeccHFL_MoreThanOneAlignmentSelected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to More than one Polyline or Alignment selected.  Please select only one Polyline or Alignment.
        '''</summary>
        Friend ReadOnly Property AeccHFL_MoreThanOnePLineOrAlignmentSelected() As String
            Get
                Return ResourceManager.GetString("AeccHFL_MoreThanOnePLineOrAlignmentSelected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to More than one surface selected.  Please select only one surface.
        '''</summary>
        Friend ReadOnly Property AeccHFL_MoreThanOneSurfaceSelected() As String
            Get
                Return ResourceManager.GetString("AeccHFL_MoreThanOneSurfaceSelected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No Alignments selected.
        '''</summary>
        Friend ReadOnly Property AeccHFL_NoAlignmentsSelected() As String
            Get
                Return ResourceManager.GetString("AeccHFL_NoAlignmentsSelected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to None.
        '''</summary>
        Friend ReadOnly Property AeccHFL_None() As String
            Get
                Return ResourceManager.GetString("AeccHFL_None", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No Polyline or Alignment selected.
        '''</summary>
        Friend ReadOnly Property AeccHFL_NoPlineOrAlignmentSelected() As String
            Get
                Return ResourceManager.GetString("AeccHFL_NoPlineOrAlignmentSelected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No Polyline selected.
        '''</summary>
        Friend ReadOnly Property AeccHFL_NoPlineSelected() As String
            Get
                Return ResourceManager.GetString("AeccHFL_NoPlineSelected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No sections found.  Exiting program.
        '''</summary>
        Friend ReadOnly Property AeccHFL_NoSections_Exiting() As String
            Get
                Return ResourceManager.GetString("AeccHFL_NoSections_Exiting", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No surfaces selected.
        '''</summary>
        Friend ReadOnly Property AeccHFL_NoSurfacesSelected() As String
            Get
                Return ResourceManager.GetString("AeccHFL_NoSurfacesSelected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Pick point for table.
        '''</summary>
        Friend ReadOnly Property AeccHFL_PickPointForTable() As String
            Get
                Return ResourceManager.GetString("AeccHFL_PickPointForTable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to --&gt;.
        '''</summary>
        Friend ReadOnly Property AeccHFL_RightBankDash() As String
            Get
                Return ResourceManager.GetString("AeccHFL_RightBankDash", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sq.Ft..
        '''</summary>
        Friend ReadOnly Property AeccHFL_sq_ft() As String
            Get
                Return ResourceManager.GetString("AeccHFL_sq_ft", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sq.mt..
        '''</summary>
        Friend ReadOnly Property AeccHFL_sq_m() As String
            Get
                Return ResourceManager.GetString("AeccHFL_sq_m", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Stage/Storage Table.
        '''</summary>
        Friend ReadOnly Property AeccHFL_StageStorageTable() As String
            Get
                Return ResourceManager.GetString("AeccHFL_StageStorageTable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Stream Exported To.
        '''</summary>
        Friend ReadOnly Property AeccHFL_StreamExportedTo() As String
            Get
                Return ResourceManager.GetString("AeccHFL_StreamExportedTo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Total Vol..
        '''</summary>
        Friend ReadOnly Property AeccHFL_TotalVol() As String
            Get
                Return ResourceManager.GetString("AeccHFL_TotalVol", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to US Customary.
        '''</summary>
        Friend ReadOnly Property AeccHFL_US_Customary() As String
            Get
                Return ResourceManager.GetString("AeccHFL_US_Customary", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
