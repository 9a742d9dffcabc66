' Holds the option codes that describe a calculation: culvert barrel shapes, channel, inlet and
' weir types and methods, rainfall distributions, hydrograph and intensity types, inlet edges,
' weir crests, starting conditions, time of concentration methods and solution kinds. Every enum
' starts with NONE = 0, so an unassigned variable reads NONE, and its other members run from 1
' upward in order. Inserting or reordering a member shifts the numbers of the members after it,
' which changes any value already stored or compared by number.
Option Strict Off
Option Explicit On
Module ExpressEnums

    Public Enum EnumLType
        NONE = 0
        ExpressApp_Cir = 1
        ExpressApp_Arch = 2
        ExpressApp_Ell = 3
        ExpressApp_Box = 4
    End Enum
	
    ''' <summary>
    ''' EnumTask and EnumSolType both use 1 to 5 in the same order, culvert, channel, inlet, then
    ''' the fourth kind, then weir, so a value can pass between them by number.
    ''' </summary>
    Public Enum EnumTask
        NONE = 0
        MainMenu_Culverts = 1
        MainMenu_Channels = 2
        MainMenu_Inlets = 3
        MainMenu_Hydrology = 4
        MainMenu_Weirs = 5
    End Enum
	
    ''' <summary>
    ''' EnumChMethod and EnumWeirMethod share the same three codes; EnumInlMethod keeps only the
    ''' first two, so it has no known-depth case.
    ''' </summary>
    Public Enum EnumChMethod
        NONE = 0
        ExpressApp_Q_vs_Depth = 1
        ExpressApp_Known_Q = 2
        ExpressApp_Known_Depth = 3
    End Enum
	
    ''' <summary>
    ''' User_defined is the highest code, 6.
    ''' </summary>
    Public Enum EnumChType
        NONE = 0
        ExpressApp_Rectangular = 1
        ExpressApp_Triangular = 2
        ExpressApp_Trapezoidal = 3
        ExpressApp_Circular = 4
        ExpressApp_Gutter = 5
        ExpressApp_User_defined = 6
    End Enum
	
    ''' <summary>
    ''' Code 8 marks that no distribution input is needed, as against NONE = 0, which means nothing
    ''' was chosen.
    ''' </summary>
    Public Enum EnumDIST
        NONE = 0
        ExpressApp_SCS_6_Hr = 1
        ExpressApp_Synthetic = 2
        ExpressApp_Type_I = 3
        ExpressApp_Type_IA = 4
        ExpressApp_Type_II = 5
        ExpressApp_Type_III = 6
        MainMenu_Type_II_FL = 7
        ExpressApp_Unnecessay_Input = 8
    End Enum
	
    ''' <summary>
    ''' Code 4 has a long sentence-like member name, and any reference to it must spell that name
    ''' exactly.
    ''' </summary>
    Public Enum EnumHydType
        NONE = 0
        ExpressApp_SCS = 1
        ExpressApp_Mod_Rational = 2
        ExpressApp_Rational = 3
        Module4_Keep_this_code_for_now__It_uses_a_straight_line_approach_ = 4
    End Enum
	
    Public Enum EnumIDFType
        NONE = 0
        ExpressApp_FHA = 1
        idfcoeff_Poly = 2
    End Enum
	
    Public Enum EnumInlType
        NONE = 0
        ExpressApp_Drop_Curb = 1
        ExpressApp_Drop_Grate = 2
        ExpressApp_Slotted = 3
        ExpressApp_Curb = 4
        ExpressApp_Grate = 5
        ExpressApp_Combination = 6
    End Enum
	
    Public Enum EnumInlMethod
        NONE = 0
        ExpressApp_Q_vs_Depth = 1
        ExpressApp_Known_Q = 2
    End Enum
	
    Public Enum EnumINLEDGE
        NONE = 0
        ExpressApp_Mitered = 1
        ExpressApp_Projecting = 2
        MainMenu_Sq_Edge = 3
        MainMenu_Beveled = 4
    End Enum
	
    Public Enum EnumINLSAG
        NONE = 0
        ExpressApp_Sag = 1
        MainMenu_On_grade = 2
    End Enum
	
    ''' <summary>
    ''' The same member name can carry different numbers in different enums: Circular is 2 here but
    ''' 4 in EnumChType, and Rectangular is 1 in both.
    ''' </summary>
    Public Enum EnumWeirType
        NONE = 0
        ExpressApp_Rectangular = 1
        ExpressApp_Circular = 2
        ExpressApp_Compound = 3
        ExpressApp_V_Notch = 4
        ExpressApp_Trapezoidal = 5
        ExpressApp_Proportional = 6
    End Enum
	
    Public Enum EnumWeirMethod
        NONE = 0
        ExpressApp_Q_vs_Depth = 1
        ExpressApp_Known_Q = 2
        ExpressApp_Known_Depth = 3
    End Enum
	
    Public Enum EnumWeirCrest
        NONE = 0
        ExpressApp_Sharp = 1
        MainMenu_Broad = 2
    End Enum
	
    ''' <summary>
    ''' The codes run from 1 to 4, and ExpressApp__dc_D__2 holds code 1.
    ''' </summary>
    Public Enum EnumStartHG
        NONE = 0
        ExpressApp__dc_D__2 = 1
        ExpressApp_Critical = 2
        ExpressApp_Normal = 3
        ExpressApp_Crown = 4
    End Enum
	
    ''' <summary>
    ''' The prefixes alternate between ExpressApp_ and MainMenu_, but the numbers still run 1 to 5
    ''' in declaration order.
    ''' </summary>
    Public Enum EnumTcMethod
        NONE = 0
        ExpressApp_Lag = 1
        MainMenu_FAA = 2
        MainMenu_User = 3
        ExpressApp_TR55 = 4
        MainMenu_Kirpich = 5
    End Enum
	
    ''' <summary>
    ''' The solution a page shows, numbered as the Task codes "1" to "5".
    ''' </summary>
    Public Enum EnumSolType
        NONE = 0
        mnCulvert = 1
        mnChannel = 2
        mnInlet = 3
        mnHydraulics = 4
        mnWeir = 5
    End Enum

    Public Enum EnumSHALLOWVEL
        NONE = 0
        ExpressApp_Paved = 1
        TR55_Unpaved = 2
    End Enum
	
End Module
