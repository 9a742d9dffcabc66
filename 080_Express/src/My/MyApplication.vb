' Reads up to three positional startup arguments (an authorization code, a registry key path and a
' file name), initializes the menu structures, then either sets up the Civil 3D launch state or
' shows a message. Only a code accepted by IsCodeValid sets the root folders from the registry and
' the FILN file name.
Option Strict On
Option Explicit On

Namespace My
    
    Partial Friend Class MyApplication
        
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' Counts argument positions from one; any argument after the third is ignored.
            Dim nIndex As Integer = 1
            Dim lAuthorizationCode As UInt64 = 0
            Dim CommandLine As String = String.Empty
            Dim sRegLoc As String = "Software\Autodesk\AutoCAD\R18.1\QUADATOR-9001:409"
            Dim sArg As String
            Dim sRegValue As String
            For Each sArg In e.CommandLine
                Select Case nIndex
                    Case 1 ' Authorization code
                        lAuthorizationCode = System.Convert.ToUInt64(sArg)
                    Case 2 ' Reg location key
                        sRegLoc = sArg
                    Case 3
                        CommandLine = sArg
                End Select
                nIndex += 1
            Next

            ' Initialize the MainMenu object structures
            InitializeAtStartUp()

            If IsCodeValid(lAuthorizationCode) Then
                Express.MainMenu.m_bRunningFromC3D = True
                ' The executable is run from C3D.
                ' See if there is a corresponding registry entry
                ' under Software\Autodesk\AutoCAD\RXX.X\QUADATOR-XXXX
                ' There must be a LocalRootFolder entry
                sRegValue = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & sRegLoc, "LocalRootFolder", Nothing))
                ' In VB an empty string also equals Nothing, so a missing or empty value keeps the
                ' default folders.
                If sRegValue <> Nothing Then
                    ' No separator is added, so "C:\Data\" yields "C:\Data\HHApps\Express".
                    LocalRootFolder = sRegValue & "HHApps"
                    LocalRootFolderExpress = LocalRootFolder & "\Express"
                    LocalRootFolderIDF = LocalRootFolder & "\IDF"
                End If
                ' FILN is left unchanged when no third argument was passed or it fails validation.
                If IsEXPFilenameValid(CommandLine) Then FILN = CommandLine
            Else
                MsgBox(My.Resources.This_executable_can_only_be_run_from_AutoCAD_Civil_3D, MsgBoxStyle.MsgBoxSetForeground)
            End If
        End Sub
    End Class
    
End Namespace
