' Registers three modal AutoCAD commands in the AeccHydroFeatures group, and each one opens a
' single dialog modally. Floating windows are turned off before each ShowDialog call and turned
' back on after the dialog closes.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AECC.Interop.UiLand

Public Class AeccCmdHydroFeatures
	''' <summary>
	''' The arguments are the command group, the global command name, the resource id for the local
	''' name, and Modal, which stops the command from running transparently inside another command.
	''' </summary>
	<CommandMethod("AeccHydroFeatures", "AeccStageStorage", "AeccHF_Cmd_StageStorage", CommandFlags.Modal)> _
	Public Shared Sub CommandStageStorage()
		Dim dlg As AeccStagedStorage = New AeccStagedStorage
		If dlg IsNot Nothing Then
			AeccShowCommonDialogs.EnableFloatingWindow(False)
			dlg.ShowDialog()
			AeccShowCommonDialogs.EnableFloatingWindow(True)
		End If
	End Sub

	<CommandMethod("AeccHydroFeatures", "AeccExportHECRAS", "AeccHF_Cmd_ExportHECRAS", CommandFlags.Modal)> _
	Public Shared Sub CommandExportHECRAS()
		Dim dlg As AlignToHECRAS = New AlignToHECRAS
		If dlg IsNot Nothing Then
			AeccShowCommonDialogs.EnableFloatingWindow(False)
			dlg.ShowDialog()
			AeccShowCommonDialogs.EnableFloatingWindow(True)
		End If
	End Sub

	<CommandMethod("AeccHydroFeatures", "AeccImportHECRAS", "AeccHF_Cmd_ImportHECRAS", CommandFlags.Modal)> _
	Public Shared Sub CommandImportHECRAS()
		Dim dlg As AeccHECRASImport = New AeccHECRASImport
		If dlg IsNot Nothing Then
			AeccShowCommonDialogs.EnableFloatingWindow(False)
			dlg.ShowDialog()
			AeccShowCommonDialogs.EnableFloatingWindow(True)
		End If
	End Sub

End Class
