' Registers the AutoCAD command ReportFraTest, in group ReportCommandFra2, which creates a
' DitchFra and calls Draw on it.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil
Imports Autodesk.Civil.Runtime
Imports Autodesk.Civil.DatabaseServices

Public Class ReportCommand
    Friend Const CmdReportPoly2Mass As String = "ReportFraTest"
    Const ReportCommandGroupName As String = "ReportCommandFra2"

    <CommandMethod(ReportCommandGroupName, CmdReportPoly2Mass, CommandFlags.Modal)> _
    Public Shared Sub ReportCommandFra2()

        ' Draw is inherited; DitchFra itself defines only the Implement overrides.
        Dim ditch As New DitchFra
        ditch.Draw()

    End Sub 'ReportPoly2Mass

End Class
