Namespace Autodesk.Aecc
''' <summary>
''' FileVersion and ProductVersion hold the same text, and build 1619 also appears in BuildTag.
''' Nothing links these constants, so each one is edited by hand. Being Const, they are copied into
''' every place in the assembly that uses them.
''' </summary>
Friend Module AssemblyInformation

    ''' <summary>
    ''' Holds the current build release/instance
    ''' ex: From trunk, GOLD release, ENU-English regional-read-write, deliverable
    ''' AECC_09.0_final_02_ENU_EXE.exe
    ''' "09.0_final_02" is the BuildTag
    ''' </summary>
    Public Const BuildTag As String = "C3D_12Main_Prod64_1619.0"


    ''' <summary>
    ''' Describes the assembly. Something like "France, Production, Some special thing"
    ''' </summary>
    Public Const Comments As String = ""

    ''' <summary>
    ''' The company that was responsible for the asssembly
    ''' </summary>
    Public Const CompanyName As String = "Autodesk, Inc."

    ''' <summary>
    ''' The more user friendly name, without trademark indicators
    ''' </summary>
    Public Const ProductName As String = "AutoCAD Civil 3D"

    ''' <summary>
    ''' The more user friendly version of the assembly
    ''' </summary>
    Public Const ProductVersion As String = "9.0.1619.0"

    ''' <summary>
    ''' Legal trademarks for the assembly
    ''' </summary>
    Public Const LegalTrademarks As String = ""

    ''' <summary>
    ''' Copyright info for the assembly
    ''' </summary>
    Public Const CopyrightNotice As String = "©Autodesk, Inc. 1998-2011. All rights reserved."

    ''' <summary>
    ''' The file version of the assembly
    ''' </summary>
    Public Const FileVersion As String = "9.0.1619.0"


End Module
End Namespace
