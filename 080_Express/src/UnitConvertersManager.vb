' Switches the seven unit structures that keep their own type between English and SI through one
' shared flag; setting IsSI changes each one's shared Type, and with it the Value, Factor and Unit
' that every instance reports.
Option Strict On

Friend Class UnitConvertersManager
    ''' <summary>
    ''' False matches each structure's default English type, and the intensity and velocity
    ''' structures follow LengthIn2CM and LengthFt2M.
    ''' </summary>
    Private Shared s_isSI As Boolean = False
    Public Shared Property IsSI() As Boolean
        Get
            Return UnitConvertersManager.s_isSI
        End Get
        Set(ByVal Value As Boolean)
            ' Types are reassigned only when the flag actually changes. Stored English values are
            ' untouched; only what Value reads and writes is rescaled.
            If s_isSI <> Value Then
                s_isSI = Value
                If s_isSI = True Then
                    AreaAc2Ha.Type = AreaAc2Ha.UnitType.UT_SI_Ha
                    AreaSqft2Sqm.Type = AreaSqft2Sqm.UnitType.UT_SI_sqm
                    VolCuft2Cum.Type = VolCuft2Cum.UnitType.UT_SI_cum
                    FlowCfs2Cms.Type = FlowCfs2Cms.UnitType.UT_SI_cms
                    LengthFt2M.Type = LengthFt2M.UnitType.UT_SI_m
                    LengthIn2MM.Type = LengthIn2MM.UnitType.UT_SI_mm
                    LengthIn2CM.Type = LengthIn2CM.UnitType.UT_SI_cm
                Else
                    AreaAc2Ha.Type = AreaAc2Ha.UnitType.UT_Eng_Acre
                    AreaSqft2Sqm.Type = AreaSqft2Sqm.UnitType.UT_Eng_sqft
                    VolCuft2Cum.Type = VolCuft2Cum.UnitType.UT_Eng_cuft
                    FlowCfs2Cms.Type = FlowCfs2Cms.UnitType.UT_Eng_cfs
                    LengthFt2M.Type = LengthFt2M.UnitType.UT_Eng_ft
                    LengthIn2MM.Type = LengthIn2MM.UnitType.UT_Eng_in
                    LengthIn2CM.Type = LengthIn2CM.UnitType.UT_Eng_in
                End If
            End If
        End Set
    End Property
End Class
