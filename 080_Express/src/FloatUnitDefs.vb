''' <summary>
''' Stores a length in inches whatever unit is selected. Value reads and writes in the selected
''' unit, EngValue in inches. The selected unit is shared by every instance, so switching Type
''' changes what Value returns for existing instances without touching the stored inches.
''' </summary>
Public Structure LengthIn2MM
    Private m_value As Single
    ''' <summary>
    ''' Indexed by the UnitType value, so array order must match enum order. Factor is
    ''' millimetres per inch: setting Value to 50.8 in SI mode stores 2.0, and reading gives
    ''' 50.8 again.
    ''' </summary>
    Private Shared s_factors() As Single = {1.0F, 25.4F}
    ''' <summary>
    ''' Shared initializers run once, on first use of the type, so the unit strings keep the
    ''' resource culture in effect at that moment. A later culture change does not update Unit.
    ''' </summary>
    Private Shared s_unitStrings() As String = {My.Resources.ExpressApp_in, My.Resources.ExpressApp_mm}

    Enum UnitType
        UT_Eng_in
        UT_SI_mm
    End Enum

    Private Shared s_unitType As UnitType = UnitType.UT_Eng_in

    'These are shared members because they operate on ALL objects of the type
    'The old GUI, ut_case, had variables which were always in agreement with the class members in the new
    '   SystemInterface unitConvert.vb module converter class
    Public Shared Property Type() As UnitType
        Get
            Return s_unitType
        End Get
        Set(ByVal value As UnitType)
            ' Only the two UnitType members are valid. Any other value makes Factor, Unit and
            ' Value throw IndexOutOfRangeException on the array lookup.
            s_unitType = value ' this should be an enumeration of possible values supported by this class
        End Set
    End Property
    Public Shared ReadOnly Property Factor() As Single
        Get
            Return s_factors(s_unitType)
        End Get
    End Property

    Public Shared ReadOnly Property Unit() As String
        Get
            Return s_unitStrings(s_unitType)
        End Get
    End Property

    'These are object memebers because they operate on a specific instantiated object, such that X.Value and Y.Value could be used simultaneously with different values

    'Obtain an input in UT_xxxxxxxxxxx unit and convert it to English by dividing by the class member "factor"
    Public Property Value() As Single

        'Convert back to UT_xxxxxx unit from English by multiplying by the class member "Factor"
        Get
            Return m_value * s_factors(s_unitType)
        End Get
        Set(ByVal Value As Single)
            ' The division and the later multiplication are in Single, so a value written and
            ' read back in SI mode can differ in the last digits.
            m_value = Value / s_factors(s_unitType)
        End Set
    End Property

    Public Property EngValue() As Single
        Get
            Return m_value
        End Get
        Set(ByVal Value As Single)
            m_value = Value
        End Set
    End Property

End Structure

''' <summary>
''' Same scheme with centimetres: 2.54 cm per inch, so 5.08 in SI mode stores 2.0. Its unit
''' selection is separate from LengthIn2MM and must be switched on its own.
''' </summary>
Public Structure LengthIn2CM
    Private m_value As Single
    Private Shared s_factors() As Single = {1.0F, 2.54F}
    Private Shared s_unitStrings() As String = {My.Resources.ExpressApp_in, My.Resources.ExpressApp_cm}

    Enum UnitType
        UT_Eng_in
        UT_SI_cm
    End Enum

    Private Shared s_unitType As UnitType = UnitType.UT_Eng_in

    'These are shared members because they operate on ALL objects of the type
    'The old GUI, ut_case, had variables which were always in agreement with the class members in the new
    '   SystemInterface unitConvert.vb module converter class
    Public Shared Property Type() As UnitType
        Get
            Return s_unitType
        End Get
        Set(ByVal value As UnitType)
            s_unitType = value ' this should be an enumeration of possible values supported by this class
        End Set
    End Property
    Public Shared ReadOnly Property Factor() As Single
        Get
            Return s_factors(s_unitType)
        End Get
    End Property

    Public Shared ReadOnly Property Unit() As String
        Get
            Return s_unitStrings(s_unitType)
        End Get
    End Property

    'These are object memebers because they operate on a specific instantiated object, such that X.Value and Y.Value could be used simultaneously with different values

    'Obtain an input in UT_xxxxxxxxxxx unit and convert it to English by dividing by the class member "factor"
    Public Property Value() As Single

        'Convert back to UT_xxxxxx unit from English by multiplying by the class member "Factor"
        Get
            Return m_value * s_factors(s_unitType)
        End Get
        Set(ByVal Value As Single)
            m_value = Value / s_factors(s_unitType)
        End Set
    End Property

    Public Property EngValue() As Single
        Get
            Return m_value
        End Get
        Set(ByVal Value As Single)
            m_value = Value
        End Set
    End Property

End Structure

''' <summary>
''' Stores square feet. At 0.092903 square metres per square foot, 10 sqft reads as 0.92903 sqm
''' in SI mode.
''' </summary>
Public Structure AreaSqft2Sqm
    Private m_value As Single
    Private Shared s_factors() As Single = {1.0F, 0.092903F}
    Private Shared s_unitStrings() As String = {My.Resources.ExpressApp_sqft, My.Resources.ExpressApp_sqm}

    Enum UnitType
        UT_Eng_sqft
        UT_SI_sqm
    End Enum

    Private Shared s_unitType As UnitType = UnitType.UT_Eng_sqft

    'These are shared members because they operate on ALL objects of the type
    'The old GUI, ut_case, had variables which were always in agreement with the class members in the new
    '   SystemInterface unitConvert.vb module converter class
    Public Shared Property Type() As UnitType
        Get
            Return s_unitType
        End Get
        Set(ByVal value As UnitType)
            s_unitType = value ' this should be an enumeration of possible values supported by this class
        End Set
    End Property
    Public Shared ReadOnly Property Factor() As Single
        Get
            Return s_factors(s_unitType)
        End Get
    End Property

    Public Shared ReadOnly Property Unit() As String
        Get
            Return s_unitStrings(s_unitType)
        End Get
    End Property

    'These are object memebers because they operate on a specific instantiated object, such that X.Value and Y.Value could be used simultaneously with different values

    'Obtain an input in UT_xxxxxxxxxxx unit and convert it to English by dividing by the class member "factor"
    Public Property Value() As Single

        'Convert back to UT_xxxxxx unit from English by multiplying by the class member "Factor"
        Get
            Return m_value * s_factors(s_unitType)
        End Get
        Set(ByVal Value As Single)
            m_value = Value / s_factors(s_unitType)
        End Set
    End Property

    Public Property EngValue() As Single
        Get
            Return m_value
        End Get
        Set(ByVal Value As Single)
            m_value = Value
        End Set
    End Property

End Structure

''' <summary>
''' Stores acres. At 0.40468565 hectares per acre, 100 ac reads as about 40.47 ha in SI mode.
''' </summary>
Public Structure AreaAc2Ha
    Private m_value As Single
    Private Shared s_factors() As Single = {1.0F, 0.40468565F}
    Private Shared s_unitStrings() As String = {My.Resources.ExpressApp_ac, My.Resources.ExpressApp_ha}

    Enum UnitType
        UT_Eng_Acre
        UT_SI_Ha
    End Enum

    Private Shared s_unitType As UnitType = UnitType.UT_Eng_Acre

    'These are shared members because they operate on ALL objects of the type
    'The old GUI, ut_case, had variables which were always in agreement with the class members in the new
    '   SystemInterface unitConvert.vb module converter class
    Public Shared Property Type() As UnitType
        Get
            Return s_unitType
        End Get
        Set(ByVal value As UnitType)
            s_unitType = value ' this should be an enumeration of possible values supported by this class
        End Set
    End Property
    Public Shared ReadOnly Property Factor() As Single
        Get
            Return s_factors(s_unitType)
        End Get
    End Property

    Public Shared ReadOnly Property Unit() As String
        Get
            Return s_unitStrings(s_unitType)
        End Get
    End Property

    'These are object memebers because they operate on a specific instantiated object, such that X.Value and Y.Value could be used simultaneously with different values

    'Obtain an input in UT_xxxxxxxxxxx unit and convert it to English by dividing by the class member "factor"
    Public Property Value() As Single

        'Convert back to UT_xxxxxx unit from English by multiplying by the class member "Factor"
        Get
            Return m_value * s_factors(s_unitType)
        End Get
        Set(ByVal Value As Single)
            m_value = Value / s_factors(s_unitType)
        End Set
    End Property

    Public Property EngValue() As Single
        Get
            Return m_value
        End Get
        Set(ByVal Value As Single)
            m_value = Value
        End Set
    End Property

End Structure


''' <summary>
''' Stores cubic feet, at 0.028317 cubic metres per cubic foot.
''' </summary>
Public Structure VolCuft2Cum
    Private m_value As Single
    Private Shared s_factors() As Single = {1.0F, 0.028317F}
    Private Shared s_unitStrings() As String = {My.Resources.ExpressApp_cuft, My.Resources.ExpressApp_cum}

    Enum UnitType
        UT_Eng_cuft
        UT_SI_cum
    End Enum

    Private Shared s_unitType As UnitType = UnitType.UT_Eng_cuft

    'These are shared members because they operate on ALL objects of the type
    'The old GUI, ut_case, had variables which were always in agreement with the class members in the new
    '   SystemInterface unitConvert.vb module converter class
    Public Shared Property Type() As UnitType
        Get
            Return s_unitType
        End Get
        Set(ByVal value As UnitType)
            s_unitType = value ' this should be an enumeration of possible values supported by this class
        End Set
    End Property
    Public Shared ReadOnly Property Factor() As Single
        Get
            Return s_factors(s_unitType)
        End Get
    End Property

    Public Shared ReadOnly Property Unit() As String
        Get
            Return s_unitStrings(s_unitType)
        End Get
    End Property

    'These are object memebers because they operate on a specific instantiated object, such that X.Value and Y.Value could be used simultaneously with different values

    'Obtain an input in UT_xxxxxxxxxxx unit and convert it to English by dividing by the class member "factor"
    Public Property Value() As Single

        'Convert back to UT_xxxxxx unit from English by multiplying by the class member "Factor"
        Get
            Return m_value * s_factors(s_unitType)
        End Get
        Set(ByVal Value As Single)
            m_value = Value / s_factors(s_unitType)
        End Set
    End Property

    Public Property EngValue() As Single
        Get
            Return m_value
        End Get
        Set(ByVal Value As Single)
            m_value = Value
        End Set
    End Property

End Structure

''' <summary>
''' Has no unit selection of its own; factor and unit follow LengthIn2CM. The per-hour part is
''' the same on both sides, so the length factor alone converts: 1 in/hr reads as 2.54 cm/hr in
''' SI mode.
''' </summary>
Public Structure IntensityInhr2Cmhr
    Private m_value As Single
    Public Shared ReadOnly Property Factor() As Single
        Get
            Return LengthIn2CM.Factor
        End Get
    End Property

    Public Shared ReadOnly Property Unit() As String
        Get
            ' The hour string is read from resources on every call, but the length part comes
            ' from the strings LengthIn2CM cached at first use.
            Return LengthIn2CM.Unit + "/" & My.Resources.ExpressApp_hr
        End Get
    End Property

    'These are object memebers because they operate on a specific instantiated object, such that X.Value and Y.Value could be used simultaneously with different values

    'Obtain an input in UT_xxxxxxxxxxx unit and convert it to English by dividing by the class member "factor"
    Public Property Value() As Single

        'Convert back to UT_xxxxxx unit from English by multiplying by the class member "Factor"
        Get
            Return m_value * Factor
        End Get
        Set(ByVal Value As Single)
            m_value = Value / Factor
        End Set
    End Property

    Public Property EngValue() As Single
        Get
            Return m_value
        End Get
        Set(ByVal Value As Single)
            m_value = Value
        End Set
    End Property

End Structure

''' <summary>
''' Stores feet. At 0.3048 metres per foot, 10 ft reads as 3.048 m in SI mode.
''' </summary>
Public Structure LengthFt2M
    Private m_value As Single
    Private Shared s_factors() As Single = {1.0F, 0.3048F}
    Private Shared s_unitStrings() As String = {My.Resources.ExpressApp_ft, My.Resources.ExpressApp_m}

    Enum UnitType
        UT_Eng_ft
        UT_SI_m
    End Enum

    Private Shared s_unitType As UnitType = UnitType.UT_Eng_ft

    'These are shared members because they operate on ALL objects of the type
    'The old GUI, ut_case, had variables which were always in agreement with the class members in the new
    '   SystemInterface unitConvert.vb module converter class
    Public Shared Property Type() As UnitType
        Get
            Return s_unitType
        End Get
        Set(ByVal value As UnitType)
            s_unitType = value ' this should be an enumeration of possible values supported by this class
        End Set
    End Property


    Public Shared ReadOnly Property Factor() As Single
        Get
            Return s_factors(s_unitType)
        End Get
    End Property


    Public Shared ReadOnly Property Unit() As String
        Get
            Return s_unitStrings(s_unitType)
        End Get
    End Property

    'These are object memebers because they operate on a specific instantiated object, such that X.Value and Y.Value could be used simultaneously with different values

    'Obtain an input in UT_xxxxxxxxxxx unit and convert it to English by dividing by the class member "factor"
    Public Property Value() As Single

        'Convert back to UT_xxxxxx unit from English by multiplying by the class member "Factor"
        Get
            Return m_value * s_factors(s_unitType)
        End Get
        Set(ByVal Value As Single)
            m_value = Value / s_factors(s_unitType)
        End Set
    End Property

    Public Property EngValue() As Single
        Get
            Return m_value
        End Get
        Set(ByVal Value As Single)
            m_value = Value
        End Set
    End Property

End Structure

''' <summary>
''' Stores cubic feet per second. The per-second part cancels, so the factor equals the
''' VolCuft2Cum factor 0.028317. Its unit selection is separate from VolCuft2Cum.
''' </summary>
Public Structure FlowCfs2Cms
    Private m_value As Single
    Private Shared s_factors() As Single = {1.0F, 0.028317F}
    Private Shared s_unitStrings() As String = {My.Resources.ExpressApp_cfs, My.Resources.ExpressApp_cms}

    Enum UnitType
        UT_Eng_cfs
        UT_SI_cms
    End Enum

    Private Shared s_unitType As UnitType = UnitType.UT_Eng_cfs

    'These are shared members because they operate on ALL objects of the type
    'The old GUI, ut_case, had variables which were always in agreement with the class members in the new
    '   SystemInterface unitConvert.vb module converter class
    Public Shared Property Type() As UnitType
        Get
            Return s_unitType
        End Get
        Set(ByVal value As UnitType)
            s_unitType = value ' this should be an enumeration of possible values supported by this class
        End Set
    End Property
    Public Shared ReadOnly Property Factor() As Single
        Get
            Return s_factors(s_unitType)
        End Get
    End Property

    Public Shared ReadOnly Property Unit() As String
        Get
            Return s_unitStrings(s_unitType)
        End Get
    End Property

    'These are object memebers because they operate on a specific instantiated object, such that X.Value and Y.Value could be used simultaneously with different values

    'Obtain an input in UT_xxxxxxxxxxx unit and convert it to English by dividing by the class member "factor"
    Public Property Value() As Single

        'Convert back to UT_xxxxxx unit from English by multiplying by the class member "Factor"
        Get
            Return m_value * s_factors(s_unitType)
        End Get
        Set(ByVal Value As Single)
            m_value = Value / s_factors(s_unitType)
        End Set
    End Property

    Public Property EngValue() As Single
        Get
            Return m_value
        End Get
        Set(ByVal Value As Single)
            m_value = Value
        End Set
    End Property

End Structure

''' <summary>
''' Follows LengthFt2M for factor and unit, so 10 ft/s reads as 3.048 m/s in SI mode.
''' </summary>
Public Structure VelFts2Ms

    Private m_value As Single
    Public Shared ReadOnly Property Factor() As Single
        Get
            Return LengthFt2M.Factor
        End Get
    End Property

    Public Shared ReadOnly Property Unit() As String
        Get
            Return LengthFt2M.Unit + "/" + System.Convert.ToString(My.Resources.ExpressApp_s)
        End Get
    End Property

    'These are object memebers because they operate on a specific instantiated object, such that X.Value and Y.Value could be used simultaneously with different values

    'Obtain an input in UT_xxxxxxxxxxx unit and convert it to English by dividing by the class member "factor"
    Public Property Value() As Single

        'Convert back to UT_xxxxxx unit from English by multiplying by the class member "Factor"
        Get
            Return m_value * Factor
        End Get
        Set(ByVal Value As Single)
            m_value = Value / Factor
        End Set
    End Property

    Public Property EngValue() As Single
        Get
            Return m_value
        End Get
        Set(ByVal Value As Single)
            m_value = Value
        End Set
    End Property

End Structure
