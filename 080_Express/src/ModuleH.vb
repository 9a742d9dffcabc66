Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Module ModuleH
	
	''' <summary>
	''' Mirrors the native version-info block as thirteen 32-bit fields. Each version DWORD is split
	''' into two Shorts, low word first, so the size stays 52 bytes and must not change.
	''' </summary>
	Private Structure VS_FIXEDFILEINFO
		Dim dwSignature As Integer
		Dim dwStrucVersion As Integer 'Version structure
		Dim dwFileVersionMSl As Short 'File version integer
		Dim dwFileVersionMSh As Short
		Dim dwFileVersionLSl As Short
		Dim dwFileVersionLSh As Short
		Dim dwProductVersionMSl As Short 'Release version integer of the file
		Dim dwProductVersionMSh As Short
		Dim dwProductVersionLSl As Short
		Dim dwProductVersionLSh As Short
		Dim dwFileFlagsMask As Integer 'Boolean test of file
		Dim dwFileFlags As Integer
		Dim dwFileOS As Integer
		Dim dwFileType As Integer
		Dim dwFileSubtype As Integer
		Dim dwFileDateMS As Integer 'Creation date coded as two integers
		Dim dwFileDateLS As Integer
	End Structure
	
	Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef Dest As Integer, ByRef Src As Integer, ByVal LENGTH As Integer)
	Private Declare Function VerQueryValue Lib "Version.dll"  Alias "VerQueryValueA"(ByRef pBlock As Integer, ByVal lpSubBlock As String, ByRef lplpBuffer As Integer, ByRef puLen As Integer) As Integer
	''' <summary>
	''' ANSI entry points, so String arguments are passed as single-byte code-page text.
	''' </summary>
	Private Declare Function URLDownloadToFile Lib "urlmon" Alias "URLDownloadToFileA" (ByVal pCaller As Integer, ByVal szURL As String, ByVal szFileName As String, ByVal dwReserved As Integer, ByVal lpfnCB As Integer) As Integer
	
	' HTML Help Declarations
	Public Declare Function HtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer
	Private Const HH_DISPLAY_TOPIC As Short = &H0s
	Private Const HH_SET_WIN_TYPE As Short = &H4s
	Private Const HH_GET_WIN_TYPE As Short = &H5s
	Private Const HH_GET_WIN_HANDLE As Short = &H6s
	Private Const HH_DISPLAY_TEXT_POPUP As Short = &HEs 'display string resource id or text in a popup window
	Private Const HH_HELP_CONTEXT As Short = &HFs 'display mapped numeric value in dwData
	Private Const HH_TP_HELP_CONTEXTMENU As Short = &H10s 'text popup help, same as WinHelp HELP_CONTEXTMENU
	Private Const HH_TP_HELP_WM_HELP As Short = &H11s 'text popup help, same as WinHelp HELP_WM_HELP
	
	' Format used in reports
	Public Function FormatTable(ByRef Numbr As Single) As String
		' Returns a format pattern, not a formatted number. For example, 1234.5 gets "#,##0" and
		' prints 1,235, while 12.3456 gets "0.00" and prints 12.35. Negatives take "0.000". Case
		' Else is reached only by NaN, which fails every comparison.
		Select Case Numbr
			Case Is >= 1000
				FormatTable = "#,##0"
			Case Is >= 100
				FormatTable = "0.0"
			Case Is >= 10
				FormatTable = "0.00"
			Case Is < 10
				FormatTable = "0.000"
			Case Else
				FormatTable = String.Empty
		End Select
	End Function
	
	
	''' <summary>
	''' ContextID is read from outside this module and must hold a topic id mapped in the help file.
	''' No return type is declared, so the result comes back as Object.
	''' </summary>
	Public Function HH_HELP_Click(ByRef ProgWindow As Integer, ByRef HelpFile As String)
		' Pop up HTML help screen at required area.
		HH_HELP_Click = HtmlHelp(ProgWindow, HelpFile, HH_HELP_CONTEXT, ContextID)
	End Function
	
	' Display help window as a whole
	Public Function HH_DISPLAY_Click(ByRef ProgWindow As Integer, ByRef HelpFile As String)
		' dwData 0 with HH_DISPLAY_TOPIC opens the file's default topic.
		HH_DISPLAY_Click = HtmlHelp(ProgWindow, HelpFile, HH_DISPLAY_TOPIC, 0)
		
	End Function
	' KEEP- May want to distribute additional file to user.
	Public Function DownloadFile(ByRef URL As String, ByRef LocalFilename As String) As Boolean
		Dim Ret As Integer
		' Runs synchronously with no progress callback. Only S_OK returns True; any other result
		' leaves the default False.
		Ret = URLDownloadToFile(0, URL, LocalFilename, 0, 0)
		If Ret = 0 Then DownloadFile = True
	End Function
End Module
