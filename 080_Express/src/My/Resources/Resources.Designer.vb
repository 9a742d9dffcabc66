Namespace My.Resources
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
Friend Module Resources

    Private resourceMan As Global.System.Resources.ResourceManager

    Private resourceCulture As Global.System.Globalization.CultureInfo

    '<summary>
    '  Returns the cached ResourceManager instance used by this class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Express.Resources", GetType(Resources).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '<summary>
    '  Overrides the current thread's CurrentUICulture property for all
    '  resource lookups using this strongly typed resource class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    Friend ReadOnly Property Compc_C_must_be_equal_or_less_than_1() As String
        Get
            Return ResourceManager.GetString("Compc_C_must_be_equal_or_less_than_1", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Compc_CN_must_be_equal_or_less_than_100() As String
        Get
            Return ResourceManager.GetString("Compc_CN_must_be_equal_or_less_than_100", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Compc_Coefficient__C___equals() As String
        Get
            Return ResourceManager.GetString("Compc_Coefficient__C___equals", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Compc_Composite_C() As String
        Get
            Return ResourceManager.GetString("Compc_Composite_C", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Compc_Composite_CN() As String
        Get
            Return ResourceManager.GetString("Compc_Composite_CN", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Compc_Composite_Runoff_Coefficient() As String
        Get
            Return ResourceManager.GetString("Compc_Composite_Runoff_Coefficient", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Compc_Curve_No__CN___equals() As String
        Get
            Return ResourceManager.GetString("Compc_Curve_No__CN___equals", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Compc_LabelArea_Text() As String
        Get
            Return ResourceManager.GetString("Compc_LabelArea_Text", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp__dc_D__2() As String
        Get
            Return ResourceManager.GetString("ExpressApp__dc_D__2", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp__hrs_() As String
        Get
            Return ResourceManager.GetString("ExpressApp__hrs_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp__min_() As String
        Get
            Return ResourceManager.GetString("ExpressApp__min_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_A() As String
        Get
            Return ResourceManager.GetString("ExpressApp_A", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_ac() As String
        Get
            Return ResourceManager.GetString("ExpressApp_ac", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Arch() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Arch", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_B() As String
        Get
            Return ResourceManager.GetString("ExpressApp_B", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Bottom_Width_must_be_gearer_than_0() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Bottom_Width_must_be_gearer_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Box() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Box", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_C() As String
        Get
            Return ResourceManager.GetString("ExpressApp_C", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Calculation_Error() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Calculation_Error", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_centimeters() As String
        Get
            Return ResourceManager.GetString("ExpressApp_centimeters", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_cfs() As String
        Get
            Return ResourceManager.GetString("ExpressApp_cfs", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Cir() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Cir", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Circular() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Circular", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Clear_all_data_() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Clear_all_data_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Clear_Data() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Clear_Data", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_cm() As String
        Get
            Return ResourceManager.GetString("ExpressApp_cm", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_cms() As String
        Get
            Return ResourceManager.GetString("ExpressApp_cms", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Combination() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Combination", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Compound() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Compound", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Critical() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Critical", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Crown() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Crown", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_cuft() As String
        Get
            Return ResourceManager.GetString("ExpressApp_cuft", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_cum() As String
        Get
            Return ResourceManager.GetString("ExpressApp_cum", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Curb() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Curb", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Data_Error() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Data_Error", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Depth__a_must_be_greater_than_0_and_less_() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Depth__a_must_be_greater_than_0_and_less_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Depth_format_0() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Depth_format_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Diameter_format_0() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Diameter_format_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Drop_Curb() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Drop_Curb", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Drop_Grate() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Drop_Grate", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Elev_format_0() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Elev_format_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Ell() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Ell", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Enter_depth__a__in_feet__Q_is_linearly_proportional_to_y_when_y___1_2a_() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Enter_depth__a__in_feet__Q_is_linearly_proportional_to_y_when_y___1_2a_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Enter_the_lower_bottom_length__x__in_feet__Must_be___Bottom_Length_() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Enter_the_lower_bottom_length__x__in_feet__Must_be___Bottom_Length_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Enter_the_lower_depth__a__in_feet__Must_be___Total_Depth_() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Enter_the_lower_depth__a__in_feet__Must_be___Total_Depth_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Enter_the_slope_of_the_channel_in_percent_______Must_be_greater_than_zero_() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Enter_the_slope_of_the_channel_in_percent_______Must_be_greater_than_zero_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_FHA() As String
        Get
            Return ResourceManager.GetString("ExpressApp_FHA", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Flow_Length_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Flow_Length_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_ft() As String
        Get
            Return ResourceManager.GetString("ExpressApp_ft", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Grate() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Grate", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Gutter() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Gutter", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_ha() As String
        Get
            Return ResourceManager.GetString("ExpressApp_ha", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Help_File_Not_Exist() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Help_File_Not_Exist", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_hr() As String
        Get
            Return ResourceManager.GetString("ExpressApp_hr", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Hw_Depth_format_0() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Hw_Depth_format_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Hw_format_0() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Hw_format_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Hydraflow_Express() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Hydraflow_Express", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Hydraflow_has_detected_an_older_version_IDF_file_whether_Continue() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Hydraflow_has_detected_an_older_version_IDF_file_whether_Continue", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_in() As String
        Get
            Return ResourceManager.GetString("ExpressApp_in", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_inches() As String
        Get
            Return ResourceManager.GetString("ExpressApp_inches", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Known_Depth() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Known_Depth", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Known_Q() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Known_Q", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Lag() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Lag", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_m() As String
        Get
            Return ResourceManager.GetString("ExpressApp_m", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Mitered() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Mitered", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_mm() As String
        Get
            Return ResourceManager.GetString("ExpressApp_mm", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Mod_Rational() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Mod_Rational", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_New_hxp() As String
        Get
            Return ResourceManager.GetString("ExpressApp_New_hxp", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_New_idf() As String
        Get
            Return ResourceManager.GetString("ExpressApp_New_idf", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_No_Solution__Values_may_be_non_uniform_or_unrealistic__Values_should_increase_with_return_period_() As String
        Get
            Return ResourceManager.GetString("ExpressApp_No_Solution__Values_may_be_non_uniform_or_unrealistic__Values_should_increase_with_return_period_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Normal() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Normal", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Paved() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Paved", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Printing_complete_() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Printing_complete_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Projecting() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Projecting", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Proportional() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Proportional", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Q_format_0() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Q_format_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Q_vs_Depth() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Q_vs_Depth", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Rational() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Rational", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Rectangular() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Rectangular", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_s() As String
        Get
            Return ResourceManager.GetString("ExpressApp_s", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Sag() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Sag", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_SCS() As String
        Get
            Return ResourceManager.GetString("ExpressApp_SCS", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_SCS_6_Hr() As String
        Get
            Return ResourceManager.GetString("ExpressApp_SCS_6_Hr", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Sharp() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Sharp", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Slope_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Slope_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Slotted() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Slotted", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_sqft() As String
        Get
            Return ResourceManager.GetString("ExpressApp_sqft", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_sqm() As String
        Get
            Return ResourceManager.GetString("ExpressApp_sqm", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Synthetic() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Synthetic", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Time__min_() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Time__min_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Total_Travel_Time__Tc_() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Total_Travel_Time__Tc_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_TR55() As String
        Get
            Return ResourceManager.GetString("ExpressApp_TR55", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Trapezoidal() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Trapezoidal", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Triangular() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Triangular", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Type_I() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Type_I", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Type_IA() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Type_IA", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Type_II() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Type_II", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Type_III() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Type_III", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Unnecessay_Input() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Unnecessay_Input", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_User_defined() As String
        Get
            Return ResourceManager.GetString("ExpressApp_User_defined", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Users_Guide_dosent_exist() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Users_Guide_dosent_exist", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_V_Notch() As String
        Get
            Return ResourceManager.GetString("ExpressApp_V_Notch", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Velocity__0_() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Velocity__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_Warning() As String
        Get
            Return ResourceManager.GetString("ExpressApp_Warning", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property ExpressApp_whether_Clear_data() As String
        Get
            Return ResourceManager.GetString("ExpressApp_whether_Clear_data", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property FAA_Invalid_Runoff_Coefficient() As String
        Get
            Return ResourceManager.GetString("FAA_Invalid_Runoff_Coefficient", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property FAA_LabelFlowLength_Text() As String
        Get
            Return ResourceManager.GetString("FAA_LabelFlowLength_Text", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property File_Changed() As String
        Get
            Return ResourceManager.GetString("File_Changed", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property FileModule__0__is_in_SI_units__You_must_first_change_the_system_units_to_SI_from_the_Options_menu_() As String
        Get
            Return ResourceManager.GetString("FileModule__0__is_in_SI_units__You_must_first_change_the_system_units_to_SI_from_the_Opt" & _
                    "ions_menu_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property FileModule__0__is_in_US_Customary_units__You_must_first_change_the_system_units_to_US_Customary_from_the_Options_menu_() As String
        Get
            Return ResourceManager.GetString("FileModule__0__is_in_US_Customary_units__You_must_first_change_the_system_units_to_US_Cu" & _
                    "stomary_from_the_Options_menu_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property FileModule__0__saved() As String
        Get
            Return ResourceManager.GetString("FileModule__0__saved", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property FileModule_Error_loading__0_() As String
        Get
            Return ResourceManager.GetString("FileModule_Error_loading__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property FileModule_Hydraflow_Express____0_() As String
        Get
            Return ResourceManager.GetString("FileModule_Hydraflow_Express____0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property FileModule_Incompatible_unit_title() As String
        Get
            Return ResourceManager.GetString("FileModule_Incompatible_unit_title", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property FileModule_Open_File_Error() As String
        Get
            Return ResourceManager.GetString("FileModule_Open_File_Error", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property HelpAbout___2007_Autodesk__Inc___All_rights_reserved_() As String
        Get
            Return ResourceManager.GetString("HelpAbout___2007_Autodesk__Inc___All_rights_reserved_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property HelpAbout_All_use_of_this_Software_is_subject_to_the_terms_and_conditions_of_the_Autodesk_End_User_License_Agreement_accepted_upon_installation_of_this_Software_and_or_packaged_with_the_Software_() As String
        Get
            Return ResourceManager.GetString("HelpAbout_All_use_of_this_Software_is_subject_to_the_terms_and_conditions_of_the_Autodesk" & _
                    "_End_User_License_Agreement_accepted_upon_installation_of_this_Software_and_or_" & _
                    "packaged_with_the_Software_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property HelpAbout_http___www_autodesk_com_civil3d_stormwater() As String
        Get
            Return ResourceManager.GetString("HelpAbout_http___www_autodesk_com_civil3d_stormwater", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property HelpAbout_Hydraflow_Express_Extension_for_AutoCAD__Civil_3D() As String
        Get
            Return ResourceManager.GetString("HelpAbout_Hydraflow_Express_Extension_for_AutoCAD__Civil_3D", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property HelpAbout_Portions_Copyright___ComponentOne__LLC_1991_2005___All_Rights_Reserved_() As String
        Get
            Return ResourceManager.GetString("HelpAbout_Portions_Copyright___ComponentOne__LLC_1991_2005___All_Rights_Reserved_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property HelpAbout_The_following_are_registered_trademarks_or_trademarks_of_Autodesk__Inc___in_the_USA_and_other_countries__AutoCAD_and_Civil_3D___All_other_brand_names__product_names_or_trademarks_belong_to_their_respective_holders_() As String
        Get
            Return ResourceManager.GetString("HelpAbout_The_following_are_registered_trademarks_or_trademarks_of_Autodesk__Inc___in_the_" & _
                    "USA_and_other_countries__AutoCAD_and_Civil_3D___All_other_brand_names__product_" & _
                    "names_or_trademarks_belong_to_their_respective_holders_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property HelpAbout_Third_Party_Software_Credits_and_Attributions() As String
        Get
            Return ResourceManager.GetString("HelpAbout_Third_Party_Software_Credits_and_Attributions", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property HelpAbout_Trademarks() As String
        Get
            Return ResourceManager.GetString("HelpAbout_Trademarks", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property HelpAbout_Version___0____by_Autodesk__Inc_() As String
        Get
            Return ResourceManager.GetString("HelpAbout_Version___0____by_Autodesk__Inc_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff__IDF_Files____IDF() As String
        Get
            Return ResourceManager.GetString("idfcoeff__IDF_Files____IDF", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff__N_A_() As String
        Get
            Return ResourceManager.GetString("idfcoeff__N_A_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff__Yrs_() As String
        Get
            Return ResourceManager.GetString("idfcoeff__Yrs_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_1_Yr() As String
        Get
            Return ResourceManager.GetString("idfcoeff_1_Yr", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_10_Yr() As String
        Get
            Return ResourceManager.GetString("idfcoeff_10_Yr", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_100_Yr() As String
        Get
            Return ResourceManager.GetString("idfcoeff_100_Yr", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_15_Minute() As String
        Get
            Return ResourceManager.GetString("idfcoeff_15_Minute", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_2_Yr() As String
        Get
            Return ResourceManager.GetString("idfcoeff_2_Yr", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_25_Yr() As String
        Get
            Return ResourceManager.GetString("idfcoeff_25_Yr", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_3_Yr() As String
        Get
            Return ResourceManager.GetString("idfcoeff_3_Yr", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_30_Minute() As String
        Get
            Return ResourceManager.GetString("idfcoeff_30_Minute", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_5_min() As String
        Get
            Return ResourceManager.GetString("idfcoeff_5_min", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_5_Minute() As String
        Get
            Return ResourceManager.GetString("idfcoeff_5_Minute", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_5_Yr() As String
        Get
            Return ResourceManager.GetString("idfcoeff_5_Yr", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_50_Yr() As String
        Get
            Return ResourceManager.GetString("idfcoeff_50_Yr", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_60_Minute() As String
        Get
            Return ResourceManager.GetString("idfcoeff_60_Minute", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Cannot_open_metric_IDF_file__Please_convert_first() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Cannot_open_metric_IDF_file__Please_convert_first", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Change_I_D_F_Units() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Change_I_D_F_Units", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Convert_I_D_F_data_to_SI_units__This_will_not_affect_the_saved_file_() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Convert_I_D_F_data_to_SI_units__This_will_not_affect_the_saved_file_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Convert_I_D_F_data_to_US_Customary_units__This_will_not_affect_the_saved_file_() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Convert_I_D_F_data_to_US_Customary_units__This_will_not_affect_the_saved_file_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_D() As String
        Get
            Return ResourceManager.GetString("idfcoeff_D", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_E() As String
        Get
            Return ResourceManager.GetString("idfcoeff_E", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Equation_Coefficients__FHA_() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Equation_Coefficients__FHA_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Equation_Coefficients__Polynomial_() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Equation_Coefficients__Polynomial_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Hydraflow_IDF_Curves() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Hydraflow_IDF_Curves", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Hydraflow_IDF_Report() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Hydraflow_IDF_Report", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_IDF_file__() As String
        Get
            Return ResourceManager.GetString("idfcoeff_IDF_file__", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Int__() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Int__", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Intensity___A___BX___CX_2___DX_3() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Intensity___A___BX___CX_2___DX_3", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Intensity___B____Tc___D__E() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Intensity___B____Tc___D__E", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Intensity___B____Tc___D__E_() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Intensity___B____Tc___D__E_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Intensity_value_s__are_out_of_realistic_range_() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Intensity_value_s__are_out_of_realistic_range_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Intensity_Values__cm_hr_() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Intensity_Values__cm_hr_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Intensity_Values__in_hr_() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Intensity_Values__in_hr_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Intermediate_Intensity_Values__Cm_hr_() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Intermediate_Intensity_Values__Cm_hr_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Intermediate_Intensity_Values__In_hr_() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Intermediate_Intensity_Values__In_hr_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_New_IDF() As String
        Get
            Return ResourceManager.GetString("idfcoeff_New_IDF", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Open_IDF_File() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Open_IDF_File", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Page_1_of_1() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Page_1_of_1", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Period() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Period", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Poly() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Poly", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Return() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Return", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_Tc___time_in_minutes__Min_Tc___() As String
        Get
            Return ResourceManager.GetString("idfcoeff_Tc___time_in_minutes__Min_Tc___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property idfcoeff_X___Ln_Tc___Tc___time_in_minutes__Min_Tc___() As String
        Get
            Return ResourceManager.GetString("idfcoeff_X___Ln_Tc___Tc___time_in_minutes__Min_Tc___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Idfh35_Precipitation_value_s__is_out_of_realistic_range_() As String
        Get
            Return ResourceManager.GetString("Idfh35_Precipitation_value_s__is_out_of_realistic_range_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Idfwest_Idfh35_LabelUnitNote_Text() As String
        Get
            Return ResourceManager.GetString("Idfwest_Idfh35_LabelUnitNote_Text", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Idfwest_LabelAveElev_Text() As String
        Get
            Return ResourceManager.GetString("Idfwest_LabelAveElev_Text", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Idfwest_Value_s__out_of_realistic_range_() As String
        Get
            Return ResourceManager.GetString("Idfwest_Value_s__out_of_realistic_range_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property LagKirpich_HydrLength_Text() As String
        Get
            Return ResourceManager.GetString("LagKirpich_HydrLength_Text", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property LagKirpich_Kirpich_Method() As String
        Get
            Return ResourceManager.GetString("LagKirpich_Kirpich_Method", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property LagKirpich_Lag_Method() As String
        Get
            Return ResourceManager.GetString("LagKirpich_Lag_Method", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu____0___acft_() As String
        Get
            Return ResourceManager.GetString("MainMenu____0___acft_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu____0__Culvert() As String
        Get
            Return ResourceManager.GetString("MainMenu____0__Culvert", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu____0__min_() As String
        Get
            Return ResourceManager.GetString("MainMenu____0__min_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu____0__Weir() As String
        Get
            Return ResourceManager.GetString("MainMenu____0__Weir", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu____Channel_Report() As String
        Get
            Return ResourceManager.GetString("MainMenu____Channel_Report", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu____Culvert_Report() As String
        Get
            Return ResourceManager.GetString("MainMenu____Culvert_Report", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu____Hydrology_Report() As String
        Get
            Return ResourceManager.GetString("MainMenu____Hydrology_Report", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu____Inlet_Report() As String
        Get
            Return ResourceManager.GetString("MainMenu____Inlet_Report", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu____n_a() As String
        Get
            Return ResourceManager.GetString("MainMenu____n_a", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu____See_Worksheet() As String
        Get
            Return ResourceManager.GetString("MainMenu____See_Worksheet", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu____Weir_Report() As String
        Get
            Return ResourceManager.GetString("MainMenu____Weir_Report", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___acft_() As String
        Get
            Return ResourceManager.GetString("MainMenu___acft_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Channel() As String
        Get
            Return ResourceManager.GetString("MainMenu___Channel", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Composite() As String
        Get
            Return ResourceManager.GetString("MainMenu___Composite", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___EGL() As String
        Get
            Return ResourceManager.GetString("MainMenu___EGL", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Embank() As String
        Get
            Return ResourceManager.GetString("MainMenu___Embank", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Estimated() As String
        Get
            Return ResourceManager.GetString("MainMenu___Estimated", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___HGL() As String
        Get
            Return ResourceManager.GetString("MainMenu___HGL", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Hw() As String
        Get
            Return ResourceManager.GetString("MainMenu___Hw", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Hyd_Volume___() As String
        Get
            Return ResourceManager.GetString("MainMenu___Hyd_Volume___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Inlet_Control() As String
        Get
            Return ResourceManager.GetString("MainMenu___Inlet_Control", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Normal_Depth() As String
        Get
            Return ResourceManager.GetString("MainMenu___Normal_Depth", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Outflow_Hyd_() As String
        Get
            Return ResourceManager.GetString("MainMenu___Outflow_Hyd_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Outflow_Hyd__() As String
        Get
            Return ResourceManager.GetString("MainMenu___Outflow_Hyd__", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Outlet_Control() As String
        Get
            Return ResourceManager.GetString("MainMenu___Outlet_Control", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Overtopping() As String
        Get
            Return ResourceManager.GetString("MainMenu___Overtopping", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Q_vs_Efficiency() As String
        Get
            Return ResourceManager.GetString("MainMenu___Q_vs_Efficiency", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Q_vs_Spread() As String
        Get
            Return ResourceManager.GetString("MainMenu___Q_vs_Spread", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Req__Stor____0___1_() As String
        Get
            Return ResourceManager.GetString("MainMenu___Req__Stor____0___1_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Req__Stor____0___1___() As String
        Get
            Return ResourceManager.GetString("MainMenu___Req__Stor____0___1___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Req_Stor___() As String
        Get
            Return ResourceManager.GetString("MainMenu___Req_Stor___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Runoff_Hyd___Qp____0___1_() As String
        Get
            Return ResourceManager.GetString("MainMenu___Runoff_Hyd___Qp____0___1_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Target_Q___() As String
        Get
            Return ResourceManager.GetString("MainMenu___Target_Q___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Target_Q____0___1_() As String
        Get
            Return ResourceManager.GetString("MainMenu___Target_Q____0___1_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___W_S_() As String
        Get
            Return ResourceManager.GetString("MainMenu___W_S_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu___Weir() As String
        Get
            Return ResourceManager.GetString("MainMenu___Weir", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__0____Channel_Report() As String
        Get
            Return ResourceManager.GetString("MainMenu__0____Channel_Report", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__0____Culvert_Report() As String
        Get
            Return ResourceManager.GetString("MainMenu__0____Culvert_Report", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__0___acft_() As String
        Get
            Return ResourceManager.GetString("MainMenu__0___acft_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__0___Req_Stor____1___2_() As String
        Get
            Return ResourceManager.GetString("MainMenu__0___Req_Stor____1___2_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__0__Lf_of_() As String
        Get
            Return ResourceManager.GetString("MainMenu__0__Lf_of_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__0__x__1__2___3_() As String
        Get
            Return ResourceManager.GetString("MainMenu__0__x__1__2___3_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__0__yr_frequency() As String
        Get
            Return ResourceManager.GetString("MainMenu__0__yr_frequency", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__Click_the_ellipsis_________to_open_Composite_data_screen_() As String
        Get
            Return ResourceManager.GetString("MainMenu__Click_the_ellipsis_________to_open_Composite_data_screen_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__Culvert() As String
        Get
            Return ResourceManager.GetString("MainMenu__Culvert", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__dc_D__2() As String
        Get
            Return ResourceManager.GetString("MainMenu__dc_D__2", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__Deg__0__Weir() As String
        Get
            Return ResourceManager.GetString("MainMenu__Deg__0__Weir", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__hxp_Files____hxp() As String
        Get
            Return ResourceManager.GetString("MainMenu__hxp_Files____hxp", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__Inlet() As String
        Get
            Return ResourceManager.GetString("MainMenu__Inlet", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__Inlet_control() As String
        Get
            Return ResourceManager.GetString("MainMenu__Inlet_control", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__Name_() As String
        Get
            Return ResourceManager.GetString("MainMenu__Name_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__Outlet_control() As String
        Get
            Return ResourceManager.GetString("MainMenu__Outlet_control", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__Sta__El__n___Sta__El__n____() As String
        Get
            Return ResourceManager.GetString("MainMenu__Sta__El__n___Sta__El__n____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__storm_duration_is_24_hours_() As String
        Get
            Return ResourceManager.GetString("MainMenu__storm_duration_is_24_hours_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__storm_duration_is_6_hours_() As String
        Get
            Return ResourceManager.GetString("MainMenu__storm_duration_is_6_hours_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__txt_Files____txt() As String
        Get
            Return ResourceManager.GetString("MainMenu__txt_Files____txt", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu__Weir() As String
        Get
            Return ResourceManager.GetString("MainMenu__Weir", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Adjust_X_Projection() As String
        Get
            Return ResourceManager.GetString("MainMenu_Adjust_X_Projection", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Adjust_X_Scale() As String
        Get
            Return ResourceManager.GetString("MainMenu_Adjust_X_Scale", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Adjust_Y_Projection() As String
        Get
            Return ResourceManager.GetString("MainMenu_Adjust_Y_Projection", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Adjust_Y_Scale() As String
        Get
            Return ResourceManager.GetString("MainMenu_Adjust_Y_Scale", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_All_dimensions_in_feet() As String
        Get
            Return ResourceManager.GetString("MainMenu_All_dimensions_in_feet", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_All_dimensions_in_meters() As String
        Get
            Return ResourceManager.GetString("MainMenu_All_dimensions_in_meters", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_An_error_occurred_while_trying_to_plot__Please_check_data_() As String
        Get
            Return ResourceManager.GetString("MainMenu_An_error_occurred_while_trying_to_plot__Please_check_data_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_An_error_occurred_while_trying_to_print__Please_check_data_() As String
        Get
            Return ResourceManager.GetString("MainMenu_An_error_occurred_while_trying_to_print__Please_check_data_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Angle__Deg_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Angle__Deg_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Angle__deg____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Angle__deg____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Angle_must_be_greater_than_0_and_equal_or_less_than_120_degrees() As String
        Get
            Return ResourceManager.GetString("MainMenu_Angle_must_be_greater_than_0_and_equal_or_less_than_120_degrees", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Area() As String
        Get
            Return ResourceManager.GetString("MainMenu_Area", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Area__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Area__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Area__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Area__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_At_least_one_Side_Slope_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_At_least_one_Side_Slope_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Basin() As String
        Get
            Return ResourceManager.GetString("MainMenu_Basin", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Basin_Slope____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Basin_Slope____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Beveled() As String
        Get
            Return ResourceManager.GetString("MainMenu_Beveled", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Bitmap____bmp____bmp() As String
        Get
            Return ResourceManager.GetString("MainMenu_Bitmap____bmp____bmp", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Bottom_Len__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Bottom_Len__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Bottom_Length__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Bottom_Length__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Bottom_Length_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Bottom_Length_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Bottom_Width_format_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Bottom_Width_format_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Broad() As String
        Get
            Return ResourceManager.GetString("MainMenu_Broad", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Btm_Width__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Btm_Width__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Bypass() As String
        Get
            Return ResourceManager.GetString("MainMenu_Bypass", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Bypass_Depth__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Bypass_Depth__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Bypass_Spread__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Bypass_Spread__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Calcs() As String
        Get
            Return ResourceManager.GetString("MainMenu_Calcs", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Calculations() As String
        Get
            Return ResourceManager.GetString("MainMenu_Calculations", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Cannot_export() As String
        Get
            Return ResourceManager.GetString("MainMenu_Cannot_export", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Cannot_Print() As String
        Get
            Return ResourceManager.GetString("MainMenu_Cannot_Print", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Cannot_print_while_zoomed__Reset_graph_and_try_again_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Cannot_print_while_zoomed__Reset_graph_and_try_again_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Cannot_use_quotation_marks_in_names_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Cannot_use_quotation_marks_in_names_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Captured() As String
        Get
            Return ResourceManager.GetString("MainMenu_Captured", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Channel() As String
        Get
            Return ResourceManager.GetString("MainMenu_Channel", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Channel_Report() As String
        Get
            Return ResourceManager.GetString("MainMenu_Channel_Report", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Channels() As String
        Get
            Return ResourceManager.GetString("MainMenu_Channels", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Choose_Channel_section_type_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Choose_Channel_section_type_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Choose_Hydrograph_method_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Choose_Hydrograph_method_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Choose_Inlet_type_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Choose_Inlet_type_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Choose_Weir_type_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Choose_Weir_type_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Click_the_ellipsis_________to_enter_Sta__Elev__n_value_data_for_this_channel_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Click_the_ellipsis_________to_enter_Sta__Elev__n_value_data_for_this_channel_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Click_the_ellipsis_________to_open_Tc_data_screen_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Click_the_ellipsis_________to_open_Tc_data_screen_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Coeff__K_M_c_Y_k() As String
        Get
            Return ResourceManager.GetString("MainMenu_Coeff__K_M_c_Y_k", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Compute_by___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Compute_by___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Compute_by_colon() As String
        Get
            Return ResourceManager.GetString("MainMenu_Compute_by_colon", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property mainmenu_Conversion_Complete() As String
        Get
            Return ResourceManager.GetString("mainmenu_Conversion_Complete", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property mainmenu_Convert_data_() As String
        Get
            Return ResourceManager.GetString("mainmenu_Convert_data_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Crest() As String
        Get
            Return ResourceManager.GetString("MainMenu_Crest", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Crest___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Crest___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Crest_Len() As String
        Get
            Return ResourceManager.GetString("MainMenu_Crest_Len", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Crest_Width__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Crest_Width__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Crit_Depth__Yc__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Crit_Depth__Yc__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Cross_Sl__Sw__0_w() As String
        Get
            Return ResourceManager.GetString("MainMenu_Cross_Sl__Sw__0_w", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Cross_Sl__Sx__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Cross_Sl__Sx__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Culvert_Report() As String
        Get
            Return ResourceManager.GetString("MainMenu_Culvert_Report", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Culverts() As String
        Get
            Return ResourceManager.GetString("MainMenu_Culverts", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Curb_Length__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Curb_Length__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Curve_No___CN____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Curve_No___CN____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Curve_No_is_out_of_range() As String
        Get
            Return ResourceManager.GetString("MainMenu_Curve_No_is_out_of_range", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Curve_number__CN_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Curve_number__CN_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Data() As String
        Get
            Return ResourceManager.GetString("MainMenu_Data", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_dddd__mmm_d_yyyy() As String
        Get
            Return ResourceManager.GetString("MainMenu_dddd__mmm_d_yyyy", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Depression__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Depression__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Depression_must_be_greater_than_or_equal_Sw_Sx___Gutter_Width_____0__1__() As String
        Get
            Return ResourceManager.GetString("MainMenu_Depression_must_be_greater_than_or_equal_Sw_Sx___Gutter_Width_____0__1__", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Depth() As String
        Get
            Return ResourceManager.GetString("MainMenu_Depth", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Depth__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Depth__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Depth__a__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Depth__a__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Depth__a__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Depth__a__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Depth_at_Inlet__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Depth_at_Inlet__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Depth_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Depth_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Design() As String
        Get
            Return ResourceManager.GetString("MainMenu_Design", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Design_options_only_available_for_circular_sections_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Design_options_only_available_for_circular_sections_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Detention() As String
        Get
            Return ResourceManager.GetString("MainMenu_Detention", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Diag_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Diag_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Diameter__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Diameter__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Diameter_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Diameter_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Distribution___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Distribution___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Dn() As String
        Get
            Return ResourceManager.GetString("MainMenu_Dn", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Drainage_area__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Drainage_area__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Drainage_Area_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Drainage_Area_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Drawdown__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Drawdown__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Drawdown_Time() As String
        Get
            Return ResourceManager.GetString("MainMenu_Drawdown_Time", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Drop_Curb_inlets_are_for_Sag_only() As String
        Get
            Return ResourceManager.GetString("MainMenu_Drop_Curb_inlets_are_for_Sag_only", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Duration__hrs____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Duration__hrs____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Efficiency() As String
        Get
            Return ResourceManager.GetString("MainMenu_Efficiency", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Efficiency____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Efficiency____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_EGL() As String
        Get
            Return ResourceManager.GetString("MainMenu_EGL", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_EGL__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_EGL__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Embank() As String
        Get
            Return ResourceManager.GetString("MainMenu_Embank", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Embankment() As String
        Get
            Return ResourceManager.GetString("MainMenu_Embankment", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Energy() As String
        Get
            Return ResourceManager.GetString("MainMenu_Energy", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_a_known_depth_in_feet_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_a_known_depth_in_feet_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_a_known_flow_rate_in_cfs_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_a_known_flow_rate_in_cfs_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_Manning_s_roughness_coefficient__n_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_Manning_s_roughness_coefficient__n_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_Manning_s_roughness_coefficient__n__for_the_channel_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_Manning_s_roughness_coefficient__n__for_the_channel_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_Manning_s_roughness_coefficient__n__for_the_gutter_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_Manning_s_roughness_coefficient__n__for_the_gutter_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_bottom_width_of_the_channel_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_bottom_width_of_the_channel_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_bottom_width_of_the_gutter_section__Must_be____Grate_Width_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_bottom_width_of_the_gutter_section__Must_be____Grate_Width_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_clear_opening_area_for_the_grate_in_sqft__Enter_zero_for_design_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_clear_opening_area_for_the_grate_in_sqft__Enter_zero_for_design_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_cross_slope_of_the_gutter__Sw__in_ft_ft_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_cross_slope_of_the_gutter__Sw__in_ft_ft_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_cross_slope_of_the_roadway__Sx__in_ft_ft_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_cross_slope_of_the_roadway__Sx__in_ft_ft_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_culvert_length_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_culvert_length_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_curve_number__CN_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_curve_number__CN_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_diameter_in_feet_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_diameter_in_feet_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_diameter_of_the_circular_section_in_feet_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_diameter_of_the_circular_section_in_feet_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_downstream_invert_elevation_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_downstream_invert_elevation_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_drainage_area_in_acres__Enter_zero_for_composite_C_CN_Area_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_drainage_area_in_acres__Enter_zero_for_composite_C_CN_Area_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_elevation_for_the_top_of_the_embankment__Must_be_above_pipe_crown_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_elevation_for_the_top_of_the_embankment__Must_be_above_pipe_crown_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_gutter_cross_slope__Sw__in_ft_ft_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_gutter_cross_slope__Sw__in_ft_ft_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_incremental_Q_to_be_used_for_the_rating_calculations__Default___1_0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_incremental_Q_to_be_used_for_the_rating_calculations__Default___1_0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_invert_elevation__Will_be_extracted_from_User_defined_section_types_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_invert_elevation__Will_be_extracted_from_User_defined_section_types_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_largest_Q_to_be_used_for_the_rating_calculations__Set_to_Q_Min_to_analyze_a_single_flow_rate_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_largest_Q_to_be_used_for_the_rating_calculations__Set_to_Q_Min_to_analyz" & _
                    "e_a_single_flow_rate_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_left_and_right_side_slopes__z_1__for_the_channel__Separate_values_with_a_semicolon__For_example__2_3_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_left_and_right_side_slopes__z_1__for_the_channel__Separate_values_with_a_" & _
                    "semicolon__For_example__2_3_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_length_of_the_embankment_crest__Used_as_the_weir_crest_length_for_overtopping_flow_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_length_of_the_embankment_crest__Used_as_the_weir_crest_length_for_overtopping_flow_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_length_of_the_grate_in_ft__Enter_zero_for_design_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_length_of_the_grate_in_ft__Enter_zero_for_design_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_length_of_the_slot_in_ft__Enter_zero_for_design_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_length_of_the_slot_in_ft__Enter_zero_for_design_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_local_gutter_depression_at_the_inlet_face_in_inches__Measured_down_from_projection_of_Sx_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_local_gutter_depression_at_the_inlet_face_in_inches__Measured_down_from_pr" & _
                    "ojection_of_Sx_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_longitudinal_gutter_slope_in_percent______() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_longitudinal_gutter_slope_in_percent______", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_maximum_depth_in_inches_to_be_used_for_the_rating_table__Default___6_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_maximum_depth_in_inches_to_be_used_for_the_rating_table__Default___6_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_number_of_increments_or_points_to_be_created_for_the_rating_table__Default___10__Cannot_exceed_50_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_number_of_increments_or_points_to_be_created_for_the_rating_table__Defaul" & _
                    "t___10__Cannot_exceed_50_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_perpendicular_cross_slope__Sx__in_ft_ft_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_perpendicular_cross_slope__Sx__in_ft_ft_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_pipe_barrel_width_or_Span_in_inches_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_pipe_barrel_width_or_Span_in_inches_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_Receding_Limb_Factor__RLF__Default_is_1_0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_Receding_Limb_Factor__RLF__Default_is_1_0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_roadway_cross_slope__Sx_in_ft_ft_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_roadway_cross_slope__Sx_in_ft_ft_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_runoff_coefficient__C_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_runoff_coefficient__C_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_Shape_Factor__Default_is_484_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_Shape_Factor__Default_is_484_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_smallest_Q_to_be_used_for_the_rating_calculations_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_smallest_Q_to_be_used_for_the_rating_calculations_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_Span_or_width_of_the_barrel__Must_be_equal_to_2_x_Rise_for_arch_pipes_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_Span_or_width_of_the_barrel__Must_be_equal_to_2_x_Rise_for_arch_pipes_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_Storm_Duration_Factor__Default_is_1_0___Will_design_for_maximum_storage_if_set_to_zero__Must_specify_Target_Q__0__() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_Storm_Duration_Factor__Default_is_1_0___Will_design_for_maximum_storage_if" & _
                    "_set_to_zero__Must_specify_Target_Q__0__", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_time_of_concentration_in_whole_minutes_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_time_of_concentration_in_whole_minutes_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_total_bottom_length_of_the_weir_in_feet_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_total_bottom_length_of_the_weir_in_feet_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_total_depth_in_feet_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_total_depth_in_feet_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_total_depth_in_feet__Cannot_exceed_1_2_Diameter_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_total_depth_in_feet__Cannot_exceed_1_2_Diameter_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_total_depth_to_be_analyzed_for_the_channel_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_total_depth_to_be_analyzed_for_the_channel_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_total_length__L__of_the_curb_opening__Enter_zero_for_design_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_total_length__L__of_the_curb_opening__Enter_zero_for_design_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_total_storm_duration_in_hours_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_total_storm_duration_in_hours_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_vertical_throat_height_of_the_curb_opening_in_inches__Measured_from_projection_of_slope__Sx_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_vertical_throat_height_of_the_curb_opening_in_inches__Measured_from_proje" & _
                    "ction_of_slope__Sx_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_weir_angle_in_degrees__Cannot_exceed_120_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_weir_angle_in_degrees__Cannot_exceed_120_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_weir_side_slope__z_1__Cannot_exceed_4_1__Cipoletti__() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_weir_side_slope__z_1__Cannot_exceed_4_1__Cipoletti__", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_width__W__of_the_grate_in_ft_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_width__W__of_the_grate_in_ft_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_width_of_the_gutter_section_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_width_of_the_gutter_section_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_width_of_the_gutter_section_pertaining_to_slope__Sx_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_width_of_the_gutter_section_pertaining_to_slope__Sx_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_the_width_of_the_top_of_embankment__Must_be_less_than_culvert_length_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_the_width_of_the_top_of_embankment__Must_be_less_than_culvert_length_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Enter_weir_coefficient__Cw__Default_is_automatically_provided_for_the_weir_type_selected__Can_be_overwritten__Zero_to_reset_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Enter_weir_coefficient__Cw__Default_is_automatically_provided_for_the_weir_type_sele" & _
                    "cted__Can_be_overwritten__Zero_to_reset_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Export_grid_as_tab_delimited_file() As String
        Get
            Return ResourceManager.GetString("MainMenu_Export_grid_as_tab_delimited_file", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Export_Plot() As String
        Get
            Return ResourceManager.GetString("MainMenu_Export_Plot", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Export_results_as_comma_delimited_file() As String
        Get
            Return ResourceManager.GetString("MainMenu_Export_results_as_comma_delimited_file", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_FAA() As String
        Get
            Return ResourceManager.GetString("MainMenu_FAA", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Flow_Regime_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Flow_Regime_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Frequency__yrs____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Frequency__yrs____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Grate_Area__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Grate_Area__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Grate_Length__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Grate_Length__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Grate_Length__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Grate_Length__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Grate_Length_must_be_smaller_than_or_equal_to_Length() As String
        Get
            Return ResourceManager.GetString("MainMenu_Grate_Length_must_be_smaller_than_or_equal_to_Length", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Grate_Width__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Grate_Width__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Grate_Width__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Grate_Width__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Grate_Width_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Grate_Width_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Gutter_Cross_Slope__Sw_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Gutter_Cross_Slope__Sw_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Gutter_n_value() As String
        Get
            Return ResourceManager.GetString("MainMenu_Gutter_n_value", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Gutter_n_value_must_be_greater_than_0_for_inlets_on_grade() As String
        Get
            Return ResourceManager.GetString("MainMenu_Gutter_n_value_must_be_greater_than_0_for_inlets_on_grade", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Gutter_Slope____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Gutter_Slope____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Gutter_Spread__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Gutter_Spread__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Gutter_Vel__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Gutter_Vel__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Gutter_Wid__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Gutter_Wid__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Gutter_Width__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Gutter_Width__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Gutter_Width_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Gutter_Width_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Gutter_Width_x_Sw_exceeds_Standard_Curb_Height_of__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Gutter_Width_x_Sw_exceeds_Standard_Curb_Height_of__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Gutter_x_Slope__Sw_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Gutter_x_Slope__Sw_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Gutter_x_Slope__Sx_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Gutter_x_Slope__Sx_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_HGL() As String
        Get
            Return ResourceManager.GetString("MainMenu_HGL", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_HGL_Dn__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_HGL_Dn__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_HGL_Up__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_HGL_Up__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Highlighted() As String
        Get
            Return ResourceManager.GetString("MainMenu_Highlighted", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Hw() As String
        Get
            Return ResourceManager.GetString("MainMenu_Hw", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Hw_D() As String
        Get
            Return ResourceManager.GetString("MainMenu_Hw_D", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Hw_D__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Hw_D__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Hw_Elev__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Hw_Elev__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Hyd__Volume____0___1_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Hyd__Volume____0___1_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Hyd_Type___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Hyd_Type___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Hydraflow_Express_Extension() As String
        Get
            Return ResourceManager.GetString("MainMenu_Hydraflow_Express_Extension", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Hydraflow_Express_Extension_for_AutoCAD__Civil_3D___by_Autodesk__Inc_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Hydraflow_Express_Extension_for_AutoCAD__Civil_3D___by_Autodesk__Inc_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Hydraflow_Express_Extension_for_AutoCAD_Civil_3D_____0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Hydraflow_Express_Extension_for_AutoCAD_Civil_3D_____0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Hydraulic_length__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Hydraulic_length__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Hydrograph_type() As String
        Get
            Return ResourceManager.GetString("MainMenu_Hydrograph_type", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Hydrograph_Volume____0___1_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Hydrograph_Volume____0___1_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Hydrology() As String
        Get
            Return ResourceManager.GetString("MainMenu_Hydrology", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Hydrology_Report() As String
        Get
            Return ResourceManager.GetString("MainMenu_Hydrology_Report", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_IDF_Curve() As String
        Get
            Return ResourceManager.GetString("MainMenu_IDF_Curve", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Include_FAA_Tc_Worksheet_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Include_FAA_Tc_Worksheet_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Include_TR55_Tc_Worksheet_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Include_TR55_Tc_Worksheet_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Increments___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Increments___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Inlet() As String
        Get
            Return ResourceManager.GetString("MainMenu_Inlet", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Inlet_Control() As String
        Get
            Return ResourceManager.GetString("MainMenu_Inlet_Control", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Inlet_Edge() As String
        Get
            Return ResourceManager.GetString("MainMenu_Inlet_Edge", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Inlet_Edge___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Inlet_Edge___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Inlet_Report() As String
        Get
            Return ResourceManager.GetString("MainMenu_Inlet_Report", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Inlet_Section() As String
        Get
            Return ResourceManager.GetString("MainMenu_Inlet_Section", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Inlet_Type___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Inlet_Type___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Inlets() As String
        Get
            Return ResourceManager.GetString("MainMenu_Inlets", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Input() As String
        Get
            Return ResourceManager.GetString("MainMenu_Input", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Installation_Error() As String
        Get
            Return ResourceManager.GetString("MainMenu_Installation_Error", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Inv_Elev__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Inv_Elev__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Inv_Elev_Dn___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Inv_Elev_Dn___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Inv_Elev_Up___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Inv_Elev_Up___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Invalid_basin_slope__Check_Tc_by_FAA_Method_data_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Invalid_basin_slope__Check_Tc_by_FAA_Method_data_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Invalid_Design_Storm_Distribution() As String
        Get
            Return ResourceManager.GetString("MainMenu_Invalid_Design_Storm_Distribution", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Invalid_installation__Program_ending_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Invalid_installation__Program_ending_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Invalid_Known_Depth() As String
        Get
            Return ResourceManager.GetString("MainMenu_Invalid_Known_Depth", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Invalid_Known_Q() As String
        Get
            Return ResourceManager.GetString("MainMenu_Invalid_Known_Q", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Invalid_User_defined_Channel_Data() As String
        Get
            Return ResourceManager.GetString("MainMenu_Invalid_User_defined_Channel_Data", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Invert_Elev__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Invert_Elev__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Invert_Elev_Dn__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Invert_Elev_Dn__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Invert_Elev_Dn_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Invert_Elev_Dn_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Invert_Elev_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Invert_Elev_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Invert_Elev_Up__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Invert_Elev_Up__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Item() As String
        Get
            Return ResourceManager.GetString("MainMenu_Item", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Item_not_required_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Item_not_required_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Item_not_required__Uses_IDF_curves_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Item_not_required__Uses_IDF_curves_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Item_not_required_for_inlets_on_grade_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Item_not_required_for_inlets_on_grade_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Item_not_required_for_inlets_on_sag_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Item_not_required_for_inlets_on_sag_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Item_not_required_for_this_inlet_type_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Item_not_required_for_this_inlet_type_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Item_not_required_for_this_section_type_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Item_not_required_for_this_section_type_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Kirpich() As String
        Get
            Return ResourceManager.GetString("MainMenu_Kirpich", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Known_Depth__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Known_Depth__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Known_depth_exceeds_standard_curb_height_of__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Known_depth_exceeds_standard_curb_height_of__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Known_Q__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Known_Q__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Length() As String
        Get
            Return ResourceManager.GetString("MainMenu_Length", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Length__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Length__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Length__L__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Length__L__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Length__x__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Length__x__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Length__x__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Length__x__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Length__x_must_be_greater_than_0_and_less_than() As String
        Get
            Return ResourceManager.GetString("MainMenu_Length__x_must_be_greater_than_0_and_less_than", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Length_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Length_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Lf() As String
        Get
            Return ResourceManager.GetString("MainMenu_Lf", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Local_Depr__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Local_Depr__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Location() As String
        Get
            Return ResourceManager.GetString("MainMenu_Location", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Location___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Location___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Longitudinal_gutter_slope_must_be_greater_than_0_for_inlets_on_grade() As String
        Get
            Return ResourceManager.GetString("MainMenu_Longitudinal_gutter_slope_must_be_greater_than_0_for_inlets_on_grade", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Looking_downstream() As String
        Get
            Return ResourceManager.GetString("MainMenu_Looking_downstream", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Max_Depth__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Max_Depth__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Max_Depth__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Max_Depth__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Missing_User_defined_Channel_n_Value_s_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Missing_User_defined_Channel_n_Value_s_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_mm_d_yy() As String
        Get
            Return ResourceManager.GetString("MainMenu_mm_d_yy", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_n_a() As String
        Get
            Return ResourceManager.GetString("MainMenu_n_a", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_n_Value() As String
        Get
            Return ResourceManager.GetString("MainMenu_n_Value", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_N_Value_() As String
        Get
            Return ResourceManager.GetString("MainMenu_N_Value_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_n_value___() As String
        Get
            Return ResourceManager.GetString("MainMenu_n_value___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_No__Barrels() As String
        Get
            Return ResourceManager.GetString("MainMenu_No__Barrels", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_No__Barrels___() As String
        Get
            Return ResourceManager.GetString("MainMenu_No__Barrels___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_No__Increments_() As String
        Get
            Return ResourceManager.GetString("MainMenu_No__Increments_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Normal() As String
        Get
            Return ResourceManager.GetString("MainMenu_Normal", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Nothing_to_export_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Nothing_to_export_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Nothing_to_print_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Nothing_to_print_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_On_grade() As String
        Get
            Return ResourceManager.GetString("MainMenu_On_grade", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Open_Area__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Open_Area__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Open_Project() As String
        Get
            Return ResourceManager.GetString("MainMenu_Open_Project", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Optional__Enter_a_target_outflow_to_determine_required_storage__Must_be___Peak_Q_of_inflow_hydrograph_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Optional__Enter_a_target_outflow_to_determine_required_storage__Must_be___Peak_Q_of_" & _
                    "inflow_hydrograph_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Optional__Enter_the_invert_slope_in_percent__Hydraflow_will_automatically_compute_Inv_Elev_Up__Enter_zero_to_design_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Optional__Enter_the_invert_slope_in_percent__Hydraflow_will_automatically_compute_In" & _
                    "v_Elev_Up__Enter_zero_to_design_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Optional__Enter_the_pipe_barrel_height_or_Rise_in_inches__Enter_zero_to_design_circular_section_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Optional__Enter_the_pipe_barrel_height_or_Rise_in_inches__Enter_zero_to_design_circu" & _
                    "lar_section_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Optional__Enter_the_pipe_barrel_width_or_Span_in_inches__Enter_zero_to_design_circular_section_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Optional__Enter_the_pipe_barrel_width_or_Span_in_inches__Enter_zero_to_design_circula" & _
                    "r_section_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Optional__Enter_the_upstream_invert_elevation__Hydraflow_will_automatically_compute_Slope_if_omitted__Enter_zero_to_design_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Optional__Enter_the_upstream_invert_elevation__Hydraflow_will_automatically_compute_S" & _
                    "lope_if_omitted__Enter_zero_to_design_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Orifice_Area() As String
        Get
            Return ResourceManager.GetString("MainMenu_Orifice_Area", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Orifice_Diameter() As String
        Get
            Return ResourceManager.GetString("MainMenu_Orifice_Diameter", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Orifice_Velocity() As String
        Get
            Return ResourceManager.GetString("MainMenu_Orifice_Velocity", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Outflow_Hydrograph() As String
        Get
            Return ResourceManager.GetString("MainMenu_Outflow_Hydrograph", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Outlet_Control() As String
        Get
            Return ResourceManager.GetString("MainMenu_Outlet_Control", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Over() As String
        Get
            Return ResourceManager.GetString("MainMenu_Over", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Overtopping_ocurred__Crest_Width_must_be_greater_than_0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Overtopping_ocurred__Crest_Width_must_be_greater_than_0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Peak_discharge__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Peak_discharge__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Performance_Curve() As String
        Get
            Return ResourceManager.GetString("MainMenu_Performance_Curve", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Pipe() As String
        Get
            Return ResourceManager.GetString("MainMenu_Pipe", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Pipe_Length__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Pipe_Length__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Plot() As String
        Get
            Return ResourceManager.GetString("MainMenu_Plot", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Plot_not_available() As String
        Get
            Return ResourceManager.GetString("MainMenu_Plot_not_available", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Plot_not_available__Target_Q_must_be_greater_than_0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Plot_not_available__Target_Q_must_be_greater_than_0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Plotting_Error() As String
        Get
            Return ResourceManager.GetString("MainMenu_Plotting_Error", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Pond_Depth() As String
        Get
            Return ResourceManager.GetString("MainMenu_Pond_Depth", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Pond_Depth__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Pond_Depth__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Pond_Depth_vs_Orifice_Diameter() As String
        Get
            Return ResourceManager.GetString("MainMenu_Pond_Depth_vs_Orifice_Diameter", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Printing_Error() As String
        Get
            Return ResourceManager.GetString("MainMenu_Printing_Error", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Profile() As String
        Get
            Return ResourceManager.GetString("MainMenu_Profile", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Projecting() As String
        Get
            Return ResourceManager.GetString("MainMenu_Projecting", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Q() As String
        Get
            Return ResourceManager.GetString("MainMenu_Q", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Q__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Q__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Q_Bypass__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Q_Bypass__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Q_Capt__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Q_Capt__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Q_Incr() As String
        Get
            Return ResourceManager.GetString("MainMenu_Q_Incr", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Q_Max() As String
        Get
            Return ResourceManager.GetString("MainMenu_Q_Max", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Q_Min() As String
        Get
            Return ResourceManager.GetString("MainMenu_Q_Min", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Q_Total__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Q_Total__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Q_vs_Depth() As String
        Get
            Return ResourceManager.GetString("MainMenu_Q_vs_Depth", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Qmax__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Qmax__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Qmax_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Qmax_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Qmin__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Qmin__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Qovertop__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Qovertop__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Qpipe__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Qpipe__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Qtotal__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Qtotal__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Rainfall_Inten__in_hr_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Rainfall_Inten__in_hr_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Range_of_Qs_cannot_exceed_100__Try_larger_increment_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Range_of_Qs_cannot_exceed_100__Try_larger_increment_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Reach__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Reach__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Rec_limb_factor() As String
        Get
            Return ResourceManager.GetString("MainMenu_Rec_limb_factor", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Rec_Limb_Factor___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Rec_Limb_Factor___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Req__Orifice_Dia__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Req__Orifice_Dia__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Required_Storage() As String
        Get
            Return ResourceManager.GetString("MainMenu_Required_Storage", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Rise() As String
        Get
            Return ResourceManager.GetString("MainMenu_Rise", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Rise__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Rise__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Roadway_Cross_Slope__Sx_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Roadway_Cross_Slope__Sx_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Runoff_coeff___C__() As String
        Get
            Return ResourceManager.GetString("MainMenu_Runoff_coeff___C__", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Runoff_Coeff__C____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Runoff_Coeff__C____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Runoff_Coefficient_is_out_of_range() As String
        Get
            Return ResourceManager.GetString("MainMenu_Runoff_Coefficient_is_out_of_range", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Runoff_Hydrograph() As String
        Get
            Return ResourceManager.GetString("MainMenu_Runoff_Hydrograph", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Sag() As String
        Get
            Return ResourceManager.GetString("MainMenu_Sag", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Save_changes() As String
        Get
            Return ResourceManager.GetString("MainMenu_Save_changes", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Save_changes_to__0___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Save_changes_to__0___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Save_Project_As___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Save_Project_As___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_SCS_24_Hour_Precipitation_must_be_greater_than_0__Check_Precipitation_Manager_() As String
        Get
            Return ResourceManager.GetString("MainMenu_SCS_24_Hour_Precipitation_must_be_greater_than_0__Check_Precipitation_Manager_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_SCS_6_Hour_Precipitation_must_be_greater_than_0__Check_Precipitation_Manager_() As String
        Get
            Return ResourceManager.GetString("MainMenu_SCS_6_Hour_Precipitation_must_be_greater_than_0__Check_Precipitation_Manager_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Section() As String
        Get
            Return ResourceManager.GetString("MainMenu_Section", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Section_Type___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Section_Type___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Select_a_starting_HG__Tailwater__elevation_or_enter_a_known_elevation_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Select_a_starting_HG__Tailwater__elevation_or_enter_a_known_elevation_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Select_inlet_location__Sag_or_On_grade__Sag_only_for_Drop_Curb_inlets_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Select_inlet_location__Sag_or_On_grade__Sag_only_for_Drop_Curb_inlets_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Select_the_barrel_shape__Design_options_available_for_Circular_only_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Select_the_barrel_shape__Design_options_available_for_Circular_only_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Select_the_calculation_method__Q_vs_Depth_will_produce_a_rating_curve_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Select_the_calculation_method__Q_vs_Depth_will_produce_a_rating_curve_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Select_the_calculation_method__Q_vs_Depth_will_produce_a_rating_curve_at_0_25_cfs_increments_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Select_the_calculation_method__Q_vs_Depth_will_produce_a_rating_curve_at_0_25_cfs_inc" & _
                    "rements_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Select_the_edge_type_for_the_upstream_end_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Select_the_edge_type_for_the_upstream_end_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Select_the_number_of_pipes_or_barrels__Four_max_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Select_the_number_of_pipes_or_barrels__Four_max_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Select_the_return_period_in_years_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Select_the_return_period_in_years_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Select_the_storm_distribution__Synthetic_uses_IDF_curves_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Select_the_storm_distribution__Synthetic_uses_IDF_curves_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Select_the_Tc_calculation_method_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Select_the_Tc_calculation_method_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Select_the_type_of_crest_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Select_the_type_of_crest_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Shape() As String
        Get
            Return ResourceManager.GetString("MainMenu_Shape", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Shape___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Shape___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Shape_factor() As String
        Get
            Return ResourceManager.GetString("MainMenu_Shape_factor", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Shape_Factor___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Shape_Factor___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Sharp_crested_only_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Sharp_crested_only_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Side_Slope__z_1_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Side_Slope__z_1_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Side_Slope__z_1___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Side_Slope__z_1___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Side_Slope__z_must_be_greater_than_0_and_equal_or_less_than_4() As String
        Get
            Return ResourceManager.GetString("MainMenu_Side_Slope__z_must_be_greater_than_0_and_equal_or_less_than_4", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Side_Slopes__z_1_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Side_Slopes__z_1_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Slope_____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Slope_____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Slope_______() As String
        Get
            Return ResourceManager.GetString("MainMenu_Slope_______", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Slope__Sw__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Slope__Sw__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Slope__Sw__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Slope__Sw__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Slope__Sx__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Slope__Sx__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Slope__Sx__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Slope__Sx__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Span() As String
        Get
            Return ResourceManager.GetString("MainMenu_Span", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Span__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Span__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Spread() As String
        Get
            Return ResourceManager.GetString("MainMenu_Spread", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Spread_format_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Spread_format_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Spread_Width__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Spread_Width__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Sq_Edge() As String
        Get
            Return ResourceManager.GetString("MainMenu_Sq_Edge", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Sta__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Sta__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Sta_Elev___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Sta_Elev___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Storm() As String
        Get
            Return ResourceManager.GetString("MainMenu_Storm", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Storm_Distribution() As String
        Get
            Return ResourceManager.GetString("MainMenu_Storm_Distribution", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Storm_Dur_Fact___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Storm_Dur_Fact___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Storm_dur_factor() As String
        Get
            Return ResourceManager.GetString("MainMenu_Storm_dur_factor", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Storm_duration__hrs_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Storm_duration__hrs_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Storm_Duration_must_be_greater_than_0_25_and_equal_or_less_than_24_Hrs() As String
        Get
            Return ResourceManager.GetString("MainMenu_Storm_Duration_must_be_greater_than_0_25_and_equal_or_less_than_24_Hrs", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Storm_frequency__yrs_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Storm_frequency__yrs_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Sw__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Sw__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property mainmenu_Switch_to_SI_unit() As String
        Get
            Return ResourceManager.GetString("mainmenu_Switch_to_SI_unit", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property mainmenu_Switch_to_US_Customary() As String
        Get
            Return ResourceManager.GetString("mainmenu_Switch_to_US_Customary", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Sx() As String
        Get
            Return ResourceManager.GetString("MainMenu_Sx", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Sx__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Sx__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Synthetic() As String
        Get
            Return ResourceManager.GetString("MainMenu_Synthetic", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property mainmenu_System_units_conversion_successful__() As String
        Get
            Return ResourceManager.GetString("mainmenu_System_units_conversion_successful__", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Tailwater() As String
        Get
            Return ResourceManager.GetString("MainMenu_Tailwater", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Tailwater_cannot_exceed_Top_Elevation_of_embankment_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Tailwater_cannot_exceed_Top_Elevation_of_embankment_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Tailwater_Elev__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Tailwater_Elev__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Target_Q__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Target_Q__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Tc__min____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Tc__min____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Tc_by__0___min_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Tc_by__0___min_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Tc_method() As String
        Get
            Return ResourceManager.GetString("MainMenu_Tc_method", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Tc_Method___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Tc_Method___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Throat_Height__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Throat_Height__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Throat_Height_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Throat_Height_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Throat_Ht__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Throat_Ht__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Time() As String
        Get
            Return ResourceManager.GetString("MainMenu_Time", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Time__hrs_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Time__hrs_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Time_interval__min_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Time_interval__min_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Time_of_conc___min_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Time_of_conc___min_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Time_of_Concentration_is_out_of_range() As String
        Get
            Return ResourceManager.GetString("MainMenu_Time_of_Concentration_is_out_of_range", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Top_Elev___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Top_Elev___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Top_Elevation__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Top_Elevation__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Top_Elevation_must_be_greater_than_pipe_crown__() As String
        Get
            Return ResourceManager.GetString("MainMenu_Top_Elevation_must_be_greater_than_pipe_crown__", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Top_of_Culvert() As String
        Get
            Return ResourceManager.GetString("MainMenu_Top_of_Culvert", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Top_of_Embankment() As String
        Get
            Return ResourceManager.GetString("MainMenu_Top_of_Embankment", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Top_Width() As String
        Get
            Return ResourceManager.GetString("MainMenu_Top_Width", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Top_Width__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Top_Width__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Top_Width_must_be_less_than_pipe_length() As String
        Get
            Return ResourceManager.GetString("MainMenu_Top_Width_must_be_less_than_pipe_length", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_TopWidth() As String
        Get
            Return ResourceManager.GetString("MainMenu_TopWidth", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Tot_Depth__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Tot_Depth__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Total() As String
        Get
            Return ResourceManager.GetString("MainMenu_Total", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Total_Depth__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Total_Depth__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Total_Depth_format_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Total_Depth_format_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Total_Depth_must_be_1_2_diameter_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Total_Depth_must_be_1_2_diameter_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Total_Depth_must_be_greater_than_0() As String
        Get
            Return ResourceManager.GetString("MainMenu_Total_Depth_must_be_greater_than_0", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Total_precip___0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Total_precip___0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Type() As String
        Get
            Return ResourceManager.GetString("MainMenu_Type", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Type_II_FL() As String
        Get
            Return ResourceManager.GetString("MainMenu_Type_II_FL", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Up() As String
        Get
            Return ResourceManager.GetString("MainMenu_Up", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_User() As String
        Get
            Return ResourceManager.GetString("MainMenu_User", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Valid_Curve_Number_is_required_for_Lag_Method() As String
        Get
            Return ResourceManager.GetString("MainMenu_Valid_Curve_Number_is_required_for_Lag_Method", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Veloc() As String
        Get
            Return ResourceManager.GetString("MainMenu_Veloc", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Veloc_Dn__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Veloc_Dn__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Veloc_Up__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Veloc_Up__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Velocity() As String
        Get
            Return ResourceManager.GetString("MainMenu_Velocity", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Vol____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Vol____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Volume() As String
        Get
            Return ResourceManager.GetString("MainMenu_Volume", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Weir() As String
        Get
            Return ResourceManager.GetString("MainMenu_Weir", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Weir_Coeff___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Weir_Coeff___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Weir_Coeff__Cw_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Weir_Coeff__Cw_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Weir_Report() As String
        Get
            Return ResourceManager.GetString("MainMenu_Weir_Report", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Weir_Type___() As String
        Get
            Return ResourceManager.GetString("MainMenu_Weir_Type___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Weirs() As String
        Get
            Return ResourceManager.GetString("MainMenu_Weirs", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Wetted_Perim__0_() As String
        Get
            Return ResourceManager.GetString("MainMenu_Wetted_Perim__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Width__0____() As String
        Get
            Return ResourceManager.GetString("MainMenu_Width__0____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Wp() As String
        Get
            Return ResourceManager.GetString("MainMenu_Wp", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property MainMenu_Yc() As String
        Get
            Return ResourceManager.GetString("MainMenu_Yc", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Module1_An_error_occurred_during_calculations_() As String
        Get
            Return ResourceManager.GetString("Module1_An_error_occurred_during_calculations_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Module1_An_error_occurred_during_supercritical_flow_calculation__Please_check_data_for_integrity_() As String
        Get
            Return ResourceManager.GetString("Module1_An_error_occurred_during_supercritical_flow_calculation__Please_check_data_for_integr" & _
                    "ity_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Module2_Q_exceeds_specified_depth__Try_smaller_Q_or_larger_depth_() As String
        Get
            Return ResourceManager.GetString("Module2_Q_exceeds_specified_depth__Try_smaller_Q_or_larger_depth_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Module3_An_error_occurred_during_inlet_calculations__Please_check_inlet_data_for_integrity_() As String
        Get
            Return ResourceManager.GetString("Module3_An_error_occurred_during_inlet_calculations__Please_check_inlet_data_for_integrity_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Module3_Inlet_Calculation_Error() As String
        Get
            Return ResourceManager.GetString("Module3_Inlet_Calculation_Error", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Module4_An_error_occurred_while_trying_to_estimate_storage__Please_check_data_() As String
        Get
            Return ResourceManager.GetString("Module4_An_error_occurred_while_trying_to_estimate_storage__Please_check_data_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Module4_Cannot_compute_Unit_Hydrograph__Please_enter_higher_Tc_() As String
        Get
            Return ResourceManager.GetString("Module4_Cannot_compute_Unit_Hydrograph__Please_enter_higher_Tc_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Module4_Inflow_hydrograph_contains_zero_peak_flow__Cannot_compute_() As String
        Get
            Return ResourceManager.GetString("Module4_Inflow_hydrograph_contains_zero_peak_flow__Cannot_compute_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Module4_Keep_this_code_for_now__It_uses_a_straight_line_approach_() As String
        Get
            Return ResourceManager.GetString("Module4_Keep_this_code_for_now__It_uses_a_straight_line_approach_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Module4_Target_outflow_exceeds_Qpeak_inflow_of__0___1_() As String
        Get
            Return ResourceManager.GetString("Module4_Target_outflow_exceeds_Qpeak_inflow_of__0___1_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property Module5_Computed_depth_exceeds_Total_Depth__Try_smaller_Q_or_larger_Total_Depth_() As String
        Get
            Return ResourceManager.GetString("Module5_Computed_depth_exceeds_Total_Depth__Try_smaller_Q_or_larger_Total_Depth_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5__0__min() As String
        Get
            Return ResourceManager.GetString("PRINTTR5__0__min", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Average_velocity__0_() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Average_velocity__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Channel_Flow() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Channel_Flow", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Channel_slope____() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Channel_slope____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Description() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Description", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_FAA_Formula_Tc_Worksheet() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_FAA_Formula_Tc_Worksheet", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Flow_length__0_() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Flow_length__0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Hydraflow_Express_by_Peldevo() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Hydraflow_Express_by_Peldevo", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Land_slope____() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Land_slope____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Manning_s_n_value() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Manning_s_n_value", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Runoff_coefficient__C_() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Runoff_coefficient__C_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Shallow_Concentrated_Flow() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Shallow_Concentrated_Flow", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Sheet_Flow() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Sheet_Flow", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Surface_description() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Surface_description", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Tc___1_8_1_1___C__x_Flow_length_0_5___Watercourse_slope_0_333() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Tc___1_8_1_1___C__x_Flow_length_0_5___Watercourse_slope_0_333", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Time_of_Conc___min_() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Time_of_Conc___min_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Totals() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Totals", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_TR55_Tc_Worksheet() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_TR55_Tc_Worksheet", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Travel_Time__min_() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Travel_Time__min_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Two_year_24_hr_precip____0__() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Two_year_24_hr_precip____0__", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Watercourse_slope____() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Watercourse_slope____", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_Wetted_perimeter___0__() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_Wetted_perimeter___0__", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property PRINTTR5_X_sectional_flow_area___0__() As String
        Get
            Return ResourceManager.GetString("PRINTTR5_X_sectional_flow_area___0__", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SCSPrecip__pcp_Files____pcp() As String
        Get
            Return ResourceManager.GetString("SCSPrecip__pcp_Files____pcp", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SCSPrecip_Return_Period__yrs_() As String
        Get
            Return ResourceManager.GetString("SCSPrecip_Return_Period__yrs_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SCSPrecip_SCS_24_Hr() As String
        Get
            Return ResourceManager.GetString("SCSPrecip_SCS_24_Hr", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property SCSPrecip_SCS_Precipitation_Data____0_() As String
        Get
            Return ResourceManager.GetString("SCSPrecip_SCS_Precipitation_Data____0_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StaElev_Elev() As String
        Get
            Return ResourceManager.GetString("StaElev_Elev", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StaElev_Mannings() As String
        Get
            Return ResourceManager.GetString("StaElev_Mannings", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StaElev_n() As String
        Get
            Return ResourceManager.GetString("StaElev_n", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StaElev_No() As String
        Get
            Return ResourceManager.GetString("StaElev_No", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StaElev_Point() As String
        Get
            Return ResourceManager.GetString("StaElev_Point", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property StaElev_Sta() As String
        Get
            Return ResourceManager.GetString("StaElev_Sta", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property The_project_you_are_editing_has_been_changed_on_disk__Would_you_like_to_reload_this_project_() As String
        Get
            Return ResourceManager.GetString("The_project_you_are_editing_has_been_changed_on_disk__Would_you_like_to_reload_this_project_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property This_executable_can_only_be_run_from_AutoCAD_Civil_3D() As String
        Get
            Return ResourceManager.GetString("This_executable_can_only_be_run_from_AutoCAD_Civil_3D", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TR55_2Yr24HrRain_Text() As String
        Get
            Return ResourceManager.GetString("TR55_2Yr24HrRain_Text", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TR55_Channel_flow_time___() As String
        Get
            Return ResourceManager.GetString("TR55_Channel_flow_time___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TR55_Channel_flow_time____0__min() As String
        Get
            Return ResourceManager.GetString("TR55_Channel_flow_time____0__min", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TR55_Flow_lengths_greater_than_0_1_are_not_applicable_to_sheet_flow_() As String
        Get
            Return ResourceManager.GetString("TR55_Flow_lengths_greater_than_0_1_are_not_applicable_to_sheet_flow_", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TR55_Shallow_conc__flow_time___() As String
        Get
            Return ResourceManager.GetString("TR55_Shallow_conc__flow_time___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TR55_Shallow_conc__flow_time____0__min() As String
        Get
            Return ResourceManager.GetString("TR55_Shallow_conc__flow_time____0__min", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TR55_ShallowChannelFlowLength_Text() As String
        Get
            Return ResourceManager.GetString("TR55_ShallowChannelFlowLength_Text", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TR55_Sheet_flow_time___() As String
        Get
            Return ResourceManager.GetString("TR55_Sheet_flow_time___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TR55_Sheet_flow_time____0__min() As String
        Get
            Return ResourceManager.GetString("TR55_Sheet_flow_time____0__min", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TR55_SheetFlowLength_Text() As String
        Get
            Return ResourceManager.GetString("TR55_SheetFlowLength_Text", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TR55_Time_of_conc___Tc___() As String
        Get
            Return ResourceManager.GetString("TR55_Time_of_conc___Tc___", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TR55_Time_of_conc___Tc____0__min() As String
        Get
            Return ResourceManager.GetString("TR55_Time_of_conc___Tc____0__min", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TR55_Unpaved() As String
        Get
            Return ResourceManager.GetString("TR55_Unpaved", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TR55_WettedPerimeter_Text() As String
        Get
            Return ResourceManager.GetString("TR55_WettedPerimeter_Text", resourceCulture)
        End Get
    End Property

    Friend ReadOnly Property TR55_XSecArea_Text() As String
        Get
            Return ResourceManager.GetString("TR55_XSecArea_Text", resourceCulture)
        End Get
    End Property
End Module
End Namespace
