' Decides whether the main menu may close, and when running from C3D it also shuts the program
' down. Before any save prompt it rewrites Express.ini in LocalRootFolderExpress with the current
' design defaults, IDF coefficients, intensity tables and precipitation data. If INeedSaved is set
' the user is asked whether to save. Cancel returns False and keeps the program open; every other
' path inside C3D ends the process with End.
#Region "Option Explicit and Imports...."

Option Explicit On
Imports System.IO
Imports Express.ExpressEnums
Imports Express.UnitConvertersManager
Imports Express.Circular_Shapes
Imports System.Runtime.CompilerServices
Imports Express.Helpers
Imports System.Management
#End Region

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl
#Region "Members"

#Region " Events "
#End Region 'Events

#End Region 'Members
    Public Function ReadyToClose() As Boolean
        ' Outside C3D nothing is written and no prompt appears, so closing is simply allowed.
        If (m_bRunningFromC3D = False) Then
            Return True
        End If

        Module3.SetInletDefaults()
        ' Minor and Revision are joined with no dot, so version 2.1 with revision 4 gives "2.14".
        Dim sAppVersion As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & My.Application.Info.Version.Revision
        ' OpenMode.Output truncates any existing file, so the whole file is rebuilt on each close
        ' and the order of the writes below is its layout.
        FileOpen(1, LocalRootFolderExpress & "\Express.ini", OpenMode.Output)
        HHWriteLine(1, "Hydraflow Express initialization file. Version " & sAppVersion)
        HHWriteLine(1, "Design velocity(ft/s) = ", VD)
        HHWriteLine(1, "Min Pipe Size(in) = ", MNPS)
        HHWriteLine(1, "Max Pipe Size(in) = ", MXPS)
        HHWriteLine(1, "Omit 21-Inch Pipes ", OMIT21)
        HHWriteLine(1, "Omit 27-Inch Pipes ", OMIT27)
        HHWriteLine(1, "Omit 33-Inch Pipes ", OMIT33)
        HHWriteLine(1, "Min Design Slope(%) = ", MinSlope)
        HHWriteLine(1, "Standard Curb Height(ft) = ", CurbHeight)
        HHWriteLine(1, "Default Inlet n-value = ", NVI)
        HHWriteLine(1, "Depth Used to Design Grate Inlets(ft) = ", DesignD)
        HHWriteLine(1, "Default Inlet Length = ", DInletLength)
        HHWriteLine(1, "Default Throat Height = ", DThroatHt)
        HHWriteLine(1, "Default Grate Area = ", DGrateArea)
        HHWriteLine(1, "Default Grate Width = ", DGrateWidth)
        HHWriteLine(1, "Default Grate Length = ", DGrateLength)
        HHWriteLine(1, "Default Cross Slope Sx = ", DSx)
        HHWriteLine(1, "Default Cross Slope Sw = ", DSw)
        HHWriteLine(1, "Default Gutter Width = ", DGutterWidth)
        HHWriteLine(1, "Default Local Depression = ", DDepression)
        HHWriteLine(1, "Default Gutter n-value = ", DGutterNv)
        HHWriteLine(1, IDFTITLE)
        HHWriteLine(1, IsSI)
        HHWriteLine(1, EnumToString(GetType(EnumIDFType), IDFType, False))
        HHWriteLine(1, B1.Value, B2.Value, B3.Value, B5.Value, B10.Value, B25.Value, B50.Value, B100.Value)

        ' The D, E and F rows write intensities computed from each object's polynomial, not a
        ' stored field.
        HHWriteLine(1, D1.GetIntensityValueByPoly(), D2.GetIntensityValueByPoly(), D3.GetIntensityValueByPoly(), D5.GetIntensityValueByPoly(), D10.GetIntensityValueByPoly(), _
                        D25.GetIntensityValueByPoly(), D50.GetIntensityValueByPoly(), D100.GetIntensityValueByPoly())

        HHWriteLine(1, E1.GetIntensityValueByPoly(), E2.GetIntensityValueByPoly(), E3.GetIntensityValueByPoly(), E5.GetIntensityValueByPoly(), E10.GetIntensityValueByPoly(), _
            E25.GetIntensityValueByPoly(), E50.GetIntensityValueByPoly(), E100.GetIntensityValueByPoly())

        HHWriteLine(1, F1.GetIntensityValueByPoly(), F2.GetIntensityValueByPoly(), F3.GetIntensityValueByPoly(), F5.GetIntensityValueByPoly(), F10.GetIntensityValueByPoly(), _
            F25.GetIntensityValueByPoly(), F50.GetIntensityValueByPoly(), F100.GetIntensityValueByPoly())

        Dim I As Short
        ' Rows are indexed from 1 to IDF; if IDF is below 1, no rows are written.
        For I = 1 To IDF
            HHWriteLine(1, MIN5(I).Value, MIN15(I).Value, MIN30(I).Value, MIN60(I).Value)
        Next
        HHWriteLine(1, "Hydraflow Express Precipitation Data")
        HHWriteLine(1, PRECIPTITLE)
        For I = 1 To IDF
            HHWriteLine(1, SCSP(I).Value, SCS6(I).Value)
        Next
        ' FileClose with no arguments closes every file opened by FileOpen, including file number
        ' 1.
        FileClose()
        If INeedSaved Then
            Msg = String.Format(My.Resources.MainMenu_Save_changes_to__0___, Title) 'Save changes to " (title)
            Beep()
            ' OkCancel (1) Or AbortRetryIgnore (2) gives 3, the Yes/No/Cancel button set, which is
            ' why Yes and Cancel are the cases tested.
            Select Case MsgBox(Msg, MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, My.Resources.MainMenu_Save_changes)
                Case MsgBoxResult.Cancel
                    ' The ini file has already been written here; only the close is cancelled.
                    Return False
                Case MsgBoxResult.Yes
                    If FILN <> String.Empty Then
                        Call SaveFile()
                        End
                    Else
                        ' With no file name, the Save As handler is called directly, and the
                        ' program ends afterwards whatever the user does in that dialog.
                        Call MNUSaveAs_Click(MNUSaveAs, New System.EventArgs)
                        End
                    End If
                ' No, or any other answer, ends the program without saving.
                Case Else
                    End
            End Select
        End If
        End
        Return True
    End Function
End Class
