' Builds the context help text for the main menu's input grid: given a grid row number, GetTips
' returns a wrapped resource string describing what that row expects. The outer Select on Task
' picks one of five input sections (culverts, channels, inlets, hydrographs and storage, weirs),
' and the inner Select on Row picks the tip. Many rows mean different things depending on the
' section's current choices, so the code also reads arrays such as LType, ChType, InlType, INLSAG,
' HydType, TcMethod, DIST and WeirType at index Sc; these must hold the current selections before
' the call. Every chosen string goes through WrapText with the progress bar's width before it is
' returned.
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Drawing2D

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

    Private f As Pen
#Region " Code for tooltip window "
#Region " Check for Use HelpTips "
    ''' <summary>
    ''' Row is only read and never assigned, so passing it ByRef leaves the caller's variable
    ''' unchanged. Row 0, any row outside a section's handled range, and any Task value other than
    ''' "1" to "5" all give String.Empty. Every other result is text returned by WrapText.
    ''' </summary>
    Public Function GetTips(ByRef Row As Short) As String
        ' The width is read once at entry, so every WrapText call in one lookup uses the same
        ' value, and the tip layout follows the current width of ProgressBar rather than a fixed
        ' size.
        Dim nWidth As Integer = ProgressBar.Width

        ' Every Case branch below, including each Case Else, assigns this variable, so no path
        ' reaches the Return with it unset.
        Dim tmpString As String ' help string to pass to the HelpTips window

        ' Task is compared against the text values "1" through "5"; anything else falls to the
        ' final Case Else and produces an empty tip.
        Select Case Task
            ' Culvert rows 1 to 17. Only row 7 depends on a current selection (the barrel shape);
            ' every other row returns a fixed tip.
            Case "1" ' Run routine for pipes section
                Select Case Row ' Row marker from which row double clicked from the flex
                    ' Row 0 gets no tip in any of the five sections.
                    Case 0 ' Blank row, do nothing.
                        tmpString = String.Empty
                    Case 1 'Enter a downstream invert elevation
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_downstream_invert_elevation_, nWidth)
                    Case 2 'Enter a culvert length
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_culvert_length_, nWidth)
                    Case 3 'Enter a slope
                        ' Rows 3 and 4 are presented as alternatives: each tip says the other
                        ' value is computed when this one is omitted, and that zero requests a
                        ' design.
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Optional__Enter_the_invert_slope_in_percent__Hydraflow_will_automatically_compute_Inv_Elev_Up__Enter_zero_to_design_, nWidth)
                    Case 4 'Enter an up invert elevation
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Optional__Enter_the_upstream_invert_elevation__Hydraflow_will_automatically_compute_Slope_if_omitted__Enter_zero_to_design_, nWidth)
                    Case 5 ' Enter a Rise or height
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Optional__Enter_the_pipe_barrel_height_or_Rise_in_inches__Enter_zero_to_design_circular_section_, nWidth)
                    Case 6 'Select a Pipe shape
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Select_the_barrel_shape__Design_options_available_for_Circular_only_, nWidth)
                    Case 7 'Enter a Span or Width
                        ' Row 7 text depends on LType(Sc): circular barrels get the optional span
                        ' tip, arches get the rule that span equals twice the rise, and every
                        ' other shape gets the plain span prompt. For example, with an arch
                        ' selected the user sees the 2 x Rise rule instead of the optional-design
                        ' text.
                        Select Case Module1.LType(Sc)
                            Case ExpressEnums.EnumLType.ExpressApp_Cir
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Optional__Enter_the_pipe_barrel_width_or_Span_in_inches__Enter_zero_to_design_circular_section_, nWidth)
                            Case ExpressEnums.EnumLType.ExpressApp_Arch
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_Span_or_width_of_the_barrel__Must_be_equal_to_2_x_Rise_for_arch_pipes_, nWidth)
                            Case Else
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_pipe_barrel_width_or_Span_in_inches_, nWidth)
                        End Select
                    Case 8 'pick a number of barrels
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Select_the_number_of_pipes_or_barrels__Four_max_, nWidth)
                    Case 9 ' enter a material roughness (Manning's n)
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_Manning_s_roughness_coefficient__n_, nWidth)
                    Case 10 '  Select a Pipe edge
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Select_the_edge_type_for_the_upstream_end_, nWidth)
                    Case 11 ' Enter elevation of embankment
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_elevation_for_the_top_of_the_embankment__Must_be_above_pipe_crown_, nWidth)
                    Case 12 ' Enter width of embankment
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_width_of_the_top_of_embankment__Must_be_less_than_culvert_length_, nWidth)
                    Case 13 ' Enter length of crest
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_length_of_the_embankment_crest__Used_as_the_weir_crest_length_for_overtopping_flow_, nWidth)
                    Case 14 ' Enter a rating Qmin
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_smallest_Q_to_be_used_for_the_rating_calculations_, nWidth)
                    Case 15 ' Enter a rating Qmax
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_largest_Q_to_be_used_for_the_rating_calculations__Set_to_Q_Min_to_analyze_a_single_flow_rate_, nWidth)
                    Case 16 ' Enter a rating Qincr
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_incremental_Q_to_be_used_for_the_rating_calculations__Default___1_0_, nWidth)
                    Case 17 ' Enter or pick elevation for for beginning HGL
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Select_a_starting_HG__Tailwater__elevation_or_enter_a_known_elevation_, nWidth)
                    ' Rows past 17 in this section have no tip.
                    Case Else 'Do nothing if row is invalid
                        tmpString = String.Empty
                End Select
            ' Channel rows 1 to 9. Rows 2, 3, 4, 7 and 9 change meaning with the selected channel
            ' shape or method, so their tip must follow ChType(Sc) or ChMethod(Sc) rather than the
            ' row number alone.
            Case "2" ' Run routine for channel section
                Select Case Row ' Row marker from which row double clicked from the flex
                    Case 0 ' Blank row, do nothing.
                        tmpString = String.Empty
                    Case 1 ' Select a shape of channel
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Choose_Channel_section_type_, nWidth)
                    Case 2 ' Enter bottom width of channel
                        ' For gutters this row holds the roadway cross slope Sx instead of a
                        ' bottom width. Triangular, circular and user-defined shapes report that
                        ' the item is not required, and any ChType not listed gives an empty tip.
                        Select Case ChType(Sc)
                            Case ExpressEnums.EnumChType.ExpressApp_Rectangular, ExpressEnums.EnumChType.ExpressApp_Trapezoidal
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_bottom_width_of_the_channel_, nWidth)
                            Case ExpressEnums.EnumChType.ExpressApp_Gutter
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_roadway_cross_slope__Sx_in_ft_ft_, nWidth)
                            Case ExpressEnums.EnumChType.ExpressApp_Triangular, ExpressEnums.EnumChType.ExpressApp_Circular, ExpressEnums.EnumChType.ExpressApp_User_defined ' Do nothing for this selection
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_for_this_section_type_, nWidth)
                            Case Else 'Do nothing if row is invalid
                                tmpString = String.Empty
                        End Select
                    Case 3 'Enter left & right side slopes
                        ' Side slopes apply only to triangular and trapezoidal channels. A gutter
                        ' reuses the row for its gutter cross slope Sw, so this one row number can
                        ' yield three different texts depending on shape.
                        Select Case ChType(Sc)
                            Case ExpressEnums.EnumChType.ExpressApp_Triangular, ExpressEnums.EnumChType.ExpressApp_Trapezoidal
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_left_and_right_side_slopes__z_1__for_the_channel__Separate_values_with_a_semicolon__For_example__2_3_, nWidth)
                            Case ExpressEnums.EnumChType.ExpressApp_Rectangular, ExpressEnums.EnumChType.ExpressApp_Circular, ExpressEnums.EnumChType.ExpressApp_User_defined ' Do nothing for this selection
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_for_this_section_type_, nWidth)
                            Case ExpressEnums.EnumChType.ExpressApp_Gutter
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_gutter_cross_slope__Sw__in_ft_ft_, nWidth)
                            Case Else 'Do nothing if row is invalid
                                tmpString = String.Empty
                        End Select
                    Case 4 'Channel depth for calculations
                        ' Row 4 has four meanings: total depth for the rectangular, triangular and
                        ' trapezoidal shapes, gutter width for gutters, diameter for circular
                        ' sections, and the station/elevation/n editor prompt for user-defined
                        ' sections.
                        Select Case ChType(Sc)
                            Case ExpressEnums.EnumChType.ExpressApp_Rectangular, ExpressEnums.EnumChType.ExpressApp_Triangular, ExpressEnums.EnumChType.ExpressApp_Trapezoidal
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_total_depth_to_be_analyzed_for_the_channel_, nWidth)
                            Case ExpressEnums.EnumChType.ExpressApp_Gutter
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_width_of_the_gutter_section_pertaining_to_slope__Sx_, nWidth)
                            Case ExpressEnums.EnumChType.ExpressApp_Circular
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_diameter_of_the_circular_section_in_feet_, nWidth)
                            Case ExpressEnums.EnumChType.ExpressApp_User_defined
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Click_the_ellipsis_________to_enter_Sta__Elev__n_value_data_for_this_channel_, nWidth)
                            Case Else 'Do nothing if row is invalid
                                tmpString = String.Empty
                        End Select
                    Case 5 ' Enter an invert elevation
                        ' This tip does not vary with shape, even though user-defined sections
                        ' supply the invert from their own data.
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_invert_elevation__Will_be_extracted_from_User_defined_section_types_, nWidth)
                    Case 6 ' Channel slope
                        tmpString = WrapText(My.Resources.Resources.ExpressApp_Enter_the_slope_of_the_channel_in_percent_______Must_be_greater_than_zero_, nWidth)
                    Case 7
                        ' User-defined channels take their roughness from the station/elevation/n
                        ' data, so they get the ellipsis prompt; all other shapes get the single
                        ' Manning's n prompt.
                        Select Case ChType(Sc)
                            Case ExpressEnums.EnumChType.ExpressApp_User_defined ' For user defined channels show the Rough Coefficients screen
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Click_the_ellipsis_________to_enter_Sta__Elev__n_value_data_for_this_channel_, nWidth)
                            Case Else
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_Manning_s_roughness_coefficient__n__for_the_channel_, nWidth)
                        End Select
                    Case 8 'Calculation method
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Select_the_calculation_method__Q_vs_Depth_will_produce_a_rating_curve_, nWidth)
                    Case 9 'Which depends on the calculation method
                        ' Depends on ChMethod(Sc): Q vs Depth asks for the number of rating
                        ' points, Known Q asks for a flow, and any other method falls through to
                        ' the known-depth prompt rather than to an empty tip.
                        Select Case ChMethod(Sc)
                            Case ExpressEnums.EnumChMethod.ExpressApp_Q_vs_Depth 'Create a rating table
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_number_of_increments_or_points_to_be_created_for_the_rating_table__Default___10__Cannot_exceed_50_, nWidth)
                            Case ExpressEnums.EnumChMethod.ExpressApp_Known_Q 'Known flow rate
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_a_known_flow_rate_in_cfs_, nWidth)
                            Case Else
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_a_known_depth_in_feet_, nWidth)
                        End Select
                    Case Else 'Do nothing if row is invalid
                        tmpString = String.Empty
                End Select
            ' Inlet rows 1 to 15. Most rows split on InlType(Sc), and rows 5, 12 and 13 also or
            ' only check INLSAG(Sc), so both the inlet type and its location must be current
            ' before the call.
            Case "3" ' Run routine for inlets section
                Select Case Row ' Row marker from which row double clicked from the flex
                    Case 0 ' Blank row, do nothing.
                        tmpString = String.Empty
                    Case 1 ' Select a type of inlet
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Choose_Inlet_type_, nWidth)
                    Case 2 ' Select an inlet location
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Select_inlet_location__Sag_or_On_grade__Sag_only_for_Drop_Curb_inlets_, nWidth)
                    Case 3 ' Enter a Total Length L
                        ' Curb-opening length applies to the three types that have a curb opening:
                        ' curb, drop curb and combination. Every other type is told the item is
                        ' not required.
                        Select Case InlType(Sc)
                            Case ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Drop_Curb, ExpressEnums.EnumInlType.ExpressApp_Combination
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_total_length__L__of_the_curb_opening__Enter_zero_for_design_, nWidth)
                            Case Else
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_for_this_inlet_type_, nWidth)
                        End Select
                    Case 4 ' Enter a Vt
                        ' Throat height uses the same three-type rule as the curb-opening length
                        ' on row 3.
                        Select Case InlType(Sc)
                            Case ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Drop_Curb, ExpressEnums.EnumInlType.ExpressApp_Combination
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_vertical_throat_height_of_the_curb_opening_in_inches__Measured_from_projection_of_slope__Sx_, nWidth)
                            Case Else
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_for_this_inlet_type_, nWidth)
                        End Select
                    Case 5 'Enter a Grate area
                        ' Grate area needs two tests. Curb, slotted and drop curb inlets are
                        ' excluded first; among the remaining types only sag inlets get the
                        ' prompt. For example, a grate inlet on grade reaches the inner Else and
                        ' is told the item is not required for inlets on grade.
                        Select Case InlType(Sc)
                            Case ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Slotted, ExpressEnums.EnumInlType.ExpressApp_Drop_Curb
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_for_this_inlet_type_, nWidth)
                            Case Else
                                If INLSAG(Sc) = ExpressEnums.EnumINLSAG.ExpressApp_Sag Then
                                    tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_clear_opening_area_for_the_grate_in_sqft__Enter_zero_for_design_, nWidth)
                                Else
                                    tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_for_inlets_on_grade_, nWidth)
                                End If
                        End Select
                    Case 6 'Enter Grate Width
                        ' Curb and drop curb inlets are the only types excluded from the grate
                        ' width prompt; slotted inlets still get it.
                        Select Case InlType(Sc)
                            Case ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Drop_Curb
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_for_this_inlet_type_, nWidth)
                            Case Else
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_width__W__of_the_grate_in_ft_, nWidth)
                        End Select
                    Case 7 'Enter Grate or Slot length
                        ' Curb and drop curb have no grate or slot. Slotted inlets are asked for
                        ' slot length, and all remaining types are asked for grate length.
                        Select Case InlType(Sc)
                            Case ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Drop_Curb
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_for_this_inlet_type_, nWidth)
                            Case ExpressEnums.EnumInlType.ExpressApp_Slotted
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_length_of_the_slot_in_ft__Enter_zero_for_design_, nWidth)
                            Case Else
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_length_of_the_grate_in_ft__Enter_zero_for_design_, nWidth)
                        End Select
                    Case 8 'Gutter Cross Slope
                        ' Rows 8, 9 and 10 share one type rule: only curb, grate and combination
                        ' inlets take these gutter inputs.
                        Select Case InlType(Sc)
                            Case ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Grate, ExpressEnums.EnumInlType.ExpressApp_Combination
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_cross_slope_of_the_gutter__Sw__in_ft_ft_, nWidth)
                            Case Else
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_for_this_inlet_type_, nWidth)
                        End Select
                    Case 9 ' Roadway Cross Slope
                        Select Case InlType(Sc)
                            Case ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Grate, ExpressEnums.EnumInlType.ExpressApp_Combination
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_cross_slope_of_the_roadway__Sx__in_ft_ft_, nWidth)
                            ' Unlike rows 8 and 10, the other types still use row 9, so they get
                            ' the perpendicular cross slope prompt instead of the not-required
                            ' text.
                            Case Else
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_perpendicular_cross_slope__Sx__in_ft_ft_, nWidth)
                        End Select
                    Case 10 'Gutter Depression 
                        Select Case InlType(Sc)
                            Case ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Grate, ExpressEnums.EnumInlType.ExpressApp_Combination
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_local_gutter_depression_at_the_inlet_face_in_inches__Measured_down_from_projection_of_Sx_, nWidth)
                            Case Else
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_for_this_inlet_type_, nWidth)
                        End Select
                    Case 11 'Gutter Width W
                        ' Drop grates reuse the gutter width row for a bottom width tied to the
                        ' grate width. The remaining types, such as slotted and drop curb, get the
                        ' not-required text.
                        Select Case InlType(Sc)
                            Case ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Grate, ExpressEnums.EnumInlType.ExpressApp_Combination 'Allow data entry
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_width_of_the_gutter_section_, nWidth)
                            Case ExpressEnums.EnumInlType.ExpressApp_Drop_Grate ' Show grate width
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_bottom_width_of_the_gutter_section__Must_be____Grate_Width_, nWidth)
                            Case Else
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_for_this_inlet_type_, nWidth)
                        End Select
                    Case 12 'Longitudinal gutter Slope
                        ' Sag inlets never need a longitudinal slope. On grade, drop curb inlets
                        ' are also excluded, so the prompt appears only for the other types on
                        ' grade. Example: a curb inlet on grade shows the slope prompt, while the
                        ' same inlet in sag shows the sag message.
                        Select Case INLSAG(Sc)
                            Case ExpressEnums.EnumINLSAG.ExpressApp_Sag
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_for_inlets_on_sag_, nWidth)
                            Case Else ' INLSAG.ExpressApp_OnGrade
                                If InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Curb Then
                                    tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_for_this_inlet_type_, nWidth)
                                Else
                                    tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_longitudinal_gutter_slope_in_percent______, nWidth)
                                End If
                        End Select
                    Case 13 'Enter Manning's n
                        ' Manning's n for the gutter is asked for only when the inlet is not in
                        ' sag; the inlet type plays no part here.
                        Select Case INLSAG(Sc)
                            Case ExpressEnums.EnumINLSAG.ExpressApp_Sag
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_for_inlets_on_sag_, nWidth)
                            Case Else ' INLSAG.ExpressApp_OnGrade
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_Manning_s_roughness_coefficient__n__for_the_gutter_, nWidth)
                        End Select
                    Case 14 'Pick a flow Qmin
                        ' Whatever this row holds, the tip shown is the calculation-method
                        ' description, and it does not depend on any selection.
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Select_the_calculation_method__Q_vs_Depth_will_produce_a_rating_curve_at_0_25_cfs_increments_, nWidth)
                    Case 15 'Enter the Qmax depth
                        ' Unlike channel and weir row 9, an InlMethod other than Q vs Depth or
                        ' Known Q yields an empty tip here rather than a known-depth prompt.
                        Select Case InlMethod(Sc)
                            Case ExpressEnums.EnumInlMethod.ExpressApp_Q_vs_Depth
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_maximum_depth_in_inches_to_be_used_for_the_rating_table__Default___6_, nWidth)
                            Case ExpressEnums.EnumInlMethod.ExpressApp_Known_Q
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_a_known_flow_rate_in_cfs_, nWidth)
                            Case Else
                                tmpString = String.Empty
                        End Select
                    Case Else 'Do nothing if row is invalid
                        tmpString = String.Empty
                End Select
            ' Hydrograph and storage rows 1 to 10. The text depends on HydType(Sc) and
            ' TcMethod(Sc), and for SCS hydrographs also on DIST(Sc).
            Case "4" ' Run routine for hydrographs and storage section
                Select Case Row ' Row marker from which row double clicked from the flex
                    Case 0 ' Blank row, do nothing.
                        tmpString = String.Empty
                    Case 1 ' Select a hydrograph method (MRM, SCS, etc...)
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Choose_Hydrograph_method_, nWidth)
                    Case 2 ' Enter drainage area
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_drainage_area_in_acres__Enter_zero_for_composite_C_CN_Area_, nWidth)
                    Case 3 ' Enter Composite data for RM or CN
                        ' SCS hydrographs use a curve number; rational and modified rational use a
                        ' runoff coefficient. Any other type starts from an empty string, which
                        ' matters for the step below.
                        Select Case HydType(Sc)
                            Case ExpressEnums.EnumHydType.ExpressApp_SCS ' Enter the Curve Number for SCS
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_curve_number__CN_, nWidth)
                            Case ExpressEnums.EnumHydType.ExpressApp_Rational, ExpressEnums.EnumHydType.ExpressApp_Mod_Rational ' Enter a RM
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_runoff_coefficient__C_, nWidth)
                            Case Else
                                tmpString = String.Empty
                        End Select
                        ' The composite-data hint is appended when the drainage area is zero, or
                        ' when the first composite entry has both an area and a CN above zero.
                        ' With AR = 0 the hint is added even if no composite entries exist. With
                        ' AR = 5, CompA = 2 and CompCN = 80 it is also added. With AR = 5 and
                        ' CompA = 0 it is not. Or and And evaluate every operand, so CompA(Sc, 1)
                        ' and CompCN(Sc, 1) are read whenever this row is handled.
                        If (AR(Sc).EngValue = 0 Or (CompA(Sc, 1).EngValue > 0 And CompCN(Sc, 1) > 0)) Then
                            ' The already wrapped text is joined to the hint and wrapped again as
                            ' one string. For a HydType not listed above, the hint appears alone.
                            tmpString = WrapText(tmpString & My.Resources.Resources.MainMenu__Click_the_ellipsis_________to_open_Composite_data_screen_, nWidth)
                        End If
                    Case 4 'Select a Tc method
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Select_the_Tc_calculation_method_, nWidth)
                    Case 5 ' Enter Tc or show button for more involved tc methods
                        ' Only the user-entered Tc method takes a typed value; every other method
                        ' points to the Tc data screen.
                        If TcMethod(Sc) = ExpressEnums.EnumTcMethod.MainMenu_User Then
                            tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_time_of_concentration_in_whole_minutes_, nWidth)
                        Else
                            tmpString = WrapText(My.Resources.Resources.MainMenu_Click_the_ellipsis_________to_open_Tc_data_screen_, nWidth)
                        End If
                    Case 6 'Dist.
                        ' Only SCS hydrographs choose a distribution; the rational types use IDF
                        ' curves instead, and any other type gets no tip.
                        Select Case HydType(Sc)
                            Case ExpressEnums.EnumHydType.ExpressApp_SCS 'SCS
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Select_the_storm_distribution__Synthetic_uses_IDF_curves_, nWidth)
                            Case ExpressEnums.EnumHydType.ExpressApp_Rational, ExpressEnums.EnumHydType.ExpressApp_Mod_Rational
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required__Uses_IDF_curves_, nWidth)
                            Case Else
                                tmpString = String.Empty
                        End Select
                    Case 7
                        ' For SCS the tip depends on the distribution. A synthetic storm asks for
                        ' a duration, while the named distributions report a fixed duration,
                        ' preceded by the distribution's display name from EnumFuncs.EnumToString.
                        ' For example, a Type II selection produces that name followed by the
                        ' 24-hour text.
                        Select Case HydType(Sc)
                            Case ExpressEnums.EnumHydType.ExpressApp_SCS
                                Select Case DIST(Sc)
                                    Case ExpressEnums.EnumDIST.ExpressApp_Synthetic

                                        tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_total_storm_duration_in_hours_, nWidth)
                                    Case ExpressEnums.EnumDIST.ExpressApp_SCS_6_Hr
                                        tmpString = WrapText(EnumFuncs.EnumToString(GetType(ExpressEnums.EnumDIST), DIST(Sc), True) & My.Resources.Resources.MainMenu__storm_duration_is_6_hours_, nWidth)
                                    Case ExpressEnums.EnumDIST.ExpressApp_Type_I, ExpressEnums.EnumDIST.ExpressApp_Type_IA, ExpressEnums.EnumDIST.ExpressApp_Type_II, ExpressEnums.EnumDIST.ExpressApp_Type_III
                                        tmpString = WrapText(EnumFuncs.EnumToString(GetType(ExpressEnums.EnumDIST), DIST(Sc), True) & My.Resources.Resources.MainMenu__storm_duration_is_24_hours_, nWidth)
                                    Case Else
                                        tmpString = String.Empty
                                End Select

                            Case ExpressEnums.EnumHydType.ExpressApp_Mod_Rational, ExpressEnums.EnumHydType.ExpressApp_Rational
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_, nWidth)
                            Case Else
                                tmpString = String.Empty
                        End Select
                    Case 8 ' Enter Factors FL or RLF or SDF
                        ' Row 8 holds a different factor for each hydrograph type: a shape factor
                        ' for SCS, a receding limb factor for rational, and a storm duration
                        ' factor for modified rational.
                        Select Case HydType(Sc)
                            Case ExpressEnums.EnumHydType.ExpressApp_SCS
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_Shape_Factor__Default_is_484_, nWidth)
                            Case ExpressEnums.EnumHydType.ExpressApp_Rational
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_Receding_Limb_Factor__RLF__Default_is_1_0_, nWidth)
                            Case ExpressEnums.EnumHydType.ExpressApp_Mod_Rational
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_Storm_Duration_Factor__Default_is_1_0___Will_design_for_maximum_storage_if_set_to_zero__Must_specify_Target_Q__0__, nWidth)
                            Case Else
                                tmpString = String.Empty
                        End Select

                    Case 9 'Select Rainfall Frequency in years
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Select_the_return_period_in_years_, nWidth)
                    Case 10 'Enter target outflow
                        ' The target outflow tip is fixed; no check against the inflow peak
                        ' happens in this method.
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Optional__Enter_a_target_outflow_to_determine_required_storage__Must_be___Peak_Q_of_inflow_hydrograph_, nWidth)
                    Case Else 'Do nothing if row is invalid
                        tmpString = String.Empty
                End Select
            ' Weir rows 1 to 9, driven by WeirType(Sc), and for row 9 by WeirMethod(Sc).
            Case "5"
                Select Case Row ' Row marker from which row double clicked from the flex
                    Case 0 ' Blank row, do nothing.
                        tmpString = String.Empty
                    Case 1 ' Select the weir type
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Choose_Weir_type_, nWidth)
                    Case 2 ' Is it sharp crested
                        ' Rectangular, V-notch and compound weirs let the user choose the crest
                        ' type; trapezoidal, proportional and circular weirs are reported as sharp
                        ' crested only.
                        Select Case WeirType(Sc)
                            Case ExpressEnums.EnumWeirType.ExpressApp_Rectangular, ExpressEnums.EnumWeirType.ExpressApp_V_Notch, ExpressEnums.EnumWeirType.ExpressApp_Compound
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Select_the_type_of_crest_, nWidth)
                            Case ExpressEnums.EnumWeirType.ExpressApp_Trapezoidal, ExpressEnums.EnumWeirType.ExpressApp_Proportional, ExpressEnums.EnumWeirType.ExpressApp_Circular
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Sharp_crested_only_, nWidth)
                            Case Else
                                tmpString = String.Empty
                        End Select
                    Case 3 ' Enter bottom width
                        ' Row 3 is a length for most weirs, a diameter for circular weirs and an
                        ' angle for V-notch weirs, so the unit the user enters changes with the
                        ' type.
                        Select Case WeirType(Sc)
                            Case ExpressEnums.EnumWeirType.ExpressApp_Rectangular, ExpressEnums.EnumWeirType.ExpressApp_Trapezoidal, ExpressEnums.EnumWeirType.ExpressApp_Compound, ExpressEnums.EnumWeirType.ExpressApp_Proportional
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_total_bottom_length_of_the_weir_in_feet_, nWidth)
                            Case ExpressEnums.EnumWeirType.ExpressApp_Circular
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_diameter_in_feet_, nWidth)
                            Case ExpressEnums.EnumWeirType.ExpressApp_V_Notch
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_weir_angle_in_degrees__Cannot_exceed_120_, nWidth)
                            Case Else
                                tmpString = String.Empty
                        End Select
                    Case 4 'Enter Total Depth
                        ' Only circular weirs carry the depth limit relative to the diameter in
                        ' their tip.
                        If WeirType(Sc) = ExpressEnums.EnumWeirType.ExpressApp_Circular Then
                            tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_total_depth_in_feet__Cannot_exceed_1_2_Diameter_, nWidth)
                        Else
                            tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_total_depth_in_feet_, nWidth)
                        End If
                    Case 5 'Enter lower bottom or side
                        ' Row 5 has a type-specific meaning: lower bottom length for compound
                        ' weirs, side slope for trapezoidal weirs and depth a for proportional
                        ' weirs. V-notch, rectangular and circular weirs do not use it.
                        Select Case WeirType(Sc)
                            Case ExpressEnums.EnumWeirType.ExpressApp_V_Notch, ExpressEnums.EnumWeirType.ExpressApp_Rectangular, ExpressEnums.EnumWeirType.ExpressApp_Circular
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_, nWidth)
                            Case ExpressEnums.EnumWeirType.ExpressApp_Compound
                                tmpString = WrapText(My.Resources.Resources.ExpressApp_Enter_the_lower_bottom_length__x__in_feet__Must_be___Bottom_Length_, nWidth)
                            Case ExpressEnums.EnumWeirType.ExpressApp_Trapezoidal
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_weir_side_slope__z_1__Cannot_exceed_4_1__Cipoletti__, nWidth)
                            Case ExpressEnums.EnumWeirType.ExpressApp_Proportional
                                tmpString = WrapText(My.Resources.Resources.ExpressApp_Enter_depth__a__in_feet__Q_is_linearly_proportional_to_y_when_y___1_2a_, nWidth)
                            Case Else
                                tmpString = String.Empty
                        End Select
                    Case 6
                        ' Only compound weirs use row 6, for their lower depth; every other type
                        ' gets the not-required text.
                        Select Case WeirType(Sc)
                            Case ExpressEnums.EnumWeirType.ExpressApp_Compound 'Compound weir
                                tmpString = WrapText(My.Resources.Resources.ExpressApp_Enter_the_lower_depth__a__in_feet__Must_be___Total_Depth_, nWidth)
                            Case Else
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Item_not_required_, nWidth)
                        End Select
                    Case 7 ' Enter CW
                        ' The coefficient tip is the same for every weir type; the default it
                        ' mentions is not computed here.
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_weir_coefficient__Cw__Default_is_automatically_provided_for_the_weir_type_selected__Can_be_overwritten__Zero_to_reset_, nWidth)
                    Case 8 ' Select a method of calculation
                        tmpString = WrapText(My.Resources.Resources.MainMenu_Select_the_calculation_method__Q_vs_Depth_will_produce_a_rating_curve_, nWidth)
                    Case 9 'Select an appropriate method
                        ' Same three-way split as channel row 9: a rating point count, a known
                        ' flow, or a known depth for any other method.
                        Select Case WeirMethod(Sc)
                            Case ExpressEnums.EnumWeirMethod.ExpressApp_Q_vs_Depth
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_the_number_of_increments_or_points_to_be_created_for_the_rating_table__Default___10__Cannot_exceed_50_, nWidth)
                            Case ExpressEnums.EnumWeirMethod.ExpressApp_Known_Q
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_a_known_flow_rate_in_cfs_, nWidth)
                            Case Else
                                tmpString = WrapText(My.Resources.Resources.MainMenu_Enter_a_known_depth_in_feet_, nWidth)
                        End Select
                    Case Else 'Do nothing if row is invalid
                        tmpString = String.Empty
                End Select
            ' A Task value outside "1" to "5" produces no tip.
            Case Else
                tmpString = String.Empty
        End Select
        ' String.Empty marks a row without help. Every non-empty result has passed through
        ' WrapText at least once, and the composite case on hydrograph row 3 has passed through it
        ' twice.
        Return tmpString
    End Function
#End Region


#End Region


End Class
