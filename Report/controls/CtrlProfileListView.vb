Imports Autodesk.AECC.Interop.Land

''' <summary>
''' The drawing's finished-ground profiles, one checked row each: profile, alignment, description,
''' start and end station (the profile's); the row's Tag is the profile.
''' </summary>
Public Class CtrlProfileListView
    Inherits CtrlAlignmentListView

    ''' <summary>The profiles of a type in every alignment of the drawing.</summary>
    Private Shared Function Profiles(ByVal type As AeccProfileType) As List(Of AeccProfile)
        Return DrawingAlignments().SelectMany(Function(a) a.Profiles.Cast(Of AeccProfile)()).Where(Function(p) p.Type = type).ToList()
    End Function

    ''' <summary>How many profiles of the type the drawing has; with none, says so when asked.</summary>
    Public Shared Function GetProfileCount(ByVal type As AeccProfileType, ByVal showMessage As Boolean) As Integer
        Dim count As Integer = Profiles(type).Count
        If count = 0 AndAlso showMessage Then
            ReportUtilities.QUADATORMsgBox("The drawing has no profile of this kind.", Nothing, MsgBoxStyle.OkOnly)
        End If
        Return count
    End Function

    Protected Overrides ReadOnly Property StartColumn() As Integer
        Get
            Return 4
        End Get
    End Property

    Protected Overrides Sub setupListView()
        SetUpColumns("Include", "Profile", "Alignment", "Description", "Start Station", "End Station")
        For Each profile As AeccProfile In Profiles(AeccProfileType.aeccFinishedGround)
            AddRow(profile, profile.Alignment, profile.StartingStation, profile.EndingStation, profile.Name, profile.Alignment.Name, profile.Description)
        Next
    End Sub

    Protected Overrides Function getAssociateAlignment(ByVal item As ListViewItem) As IAeccAlignment
        Return CType(item.Tag, AeccProfile).Alignment
    End Function
End Class
