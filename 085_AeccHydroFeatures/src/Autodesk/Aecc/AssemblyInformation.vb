Imports AeccHydroFeatures.Autodesk
Namespace Autodesk.Aecc
	''' <summary>
	''' Holds assembly metadata as compile-time constants; as a Module, its members are shared and
	''' usable without instantiation.
	''' </summary>
	Module AssemblyInformation
		Public Const BuildTag As String = "C3D_12Main_Prod64_1619.0"
		Public Const Comments As String = ""
		Public Const CompanyName As String = "Example Corporation"
		Public Const ProductName As String = "AutoCAD Civil 3D"
		Public Const ProductVersion As String = "9.0.1619.0"
		Public Const LegalTrademarks As String = ""
		''' <summary>
		''' The underscore continuation joins the next line into this single constant string.
		''' </summary>
		Public Const CopyrightNotice As String = _
			"©Example Corporation 1998-2011. All rights reserved."
		''' <summary>
		''' Holds the same value as ProductVersion.
		''' </summary>
		Public Const FileVersion As String = "9.0.1619.0"
	End Module
End Namespace
