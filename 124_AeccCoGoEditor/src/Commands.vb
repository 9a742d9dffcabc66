' Registers two commands, each of which opens a modal dialog, and prints a loading message when
' the extension starts. AutoCAD calls Initialize and Terminate through IExtensionApplication,
' while the shared command methods run independently of that instance.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Runtime.InteropServices


Public Class CoGoEditor : Implements IExtensionApplication

    Public Sub Initialize() Implements IExtensionApplication.Initialize

        Dim oDoc As Document = Application.DocumentManager.MdiActiveDocument
        ' When no document is active there is no Editor to write to, so the message is skipped.
        If oDoc Is Nothing Then Return
        Dim oEdit As Editor = oDoc.Editor
        oEdit.WriteMessage(My.Resources.Resources.AECCTRT_STR_LOADING_COORDINATE_GEOMETRY_EDITOR & vbCrLf)

    End Sub

    Public Sub Terminate() Implements IExtensionApplication.Terminate
    End Sub

    ''' <summary>
    ''' The arguments give the command group, the global name, the resource id of the localized
    ''' name, and the Modal flag, which keeps the command from starting while another command is
    ''' active.
    ''' </summary>
    <CommandMethod("AeccCoGoEditor", "AeccCoGoEditor", "AECCTRT_STR_COGOEDITOR", CommandFlags.Modal)> _
    Public Shared Sub AeccTraverse()
        Dim ofrmUI As New DialogBase
        ' Blocks until the dialog closes.
        Application.ShowModalDialog(ofrmUI)
    End Sub
    <CommandMethod("AeccCoGoEditor", "AeccRPNCalc", "AECCTRT_STR_RPNCALC", CommandFlags.Modal)> _
    Public Shared Sub AeccRPNCalculator()

        Dim ofrm As New FormRPNCalc
        Application.ShowModalDialog(ofrm)

    End Sub

    
End Class

Namespace Global.Autodesk.Aecc
''' <summary>
''' Constants describing the assembly. Nothing in this file reads them.
''' </summary>
Friend Module AssemblyInformation

  Public Const BuildTag As String = "C3D_12Main_Prod64_1619.0"
  Public Const Comments As String = ""
  Public Const CompanyName As String = "Autodesk, Inc."
  Public Const ProductName As String = "AutoCAD Civil 3D"
  Public Const ProductVersion As String = "9.0.1619.0"
  Public Const LegalTrademarks As String = ""
  Public Const CopyrightNotice As String = "©Autodesk, Inc. 1998-2011. All rights reserved."
  Public Const FileVersion As String = "9.0.1619.0"

End Module
End Namespace
