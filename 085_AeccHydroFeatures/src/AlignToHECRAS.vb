' Collects a surface, a site, an alignment used as the river reach, a sample line group, a river
' name and optional left and right bank picks, then passes them to ExportHECRASInfo to write a
' .geo file. The combo boxes form a cascade: choosing a site reloads its alignments, and choosing
' an alignment reloads its sample line groups and drops any bank picks. Export is enabled only
' when both a surface and a section group are present. Each interactive pick hides the dialog
' while the user selects in the drawing and shows it again afterwards. Bank use is kept in the
' shared flag C3DFuncs.IsUsingBanks rather than on the form. With text comparison set, the "="
' matches of picked names against list items ignore case.
Option Compare Text

Imports AeccHydroFeaturesLib
Imports AeccHydroFeaturesLib.CoreStuff
Imports AeccHydroFeaturesLib.Utility
Imports AeccHydroFeaturesLib.C3DFuncs


Public Class AlignToHECRAS

#Region "Private Constants"
    '-- The ShowWindow API defines
    Const SW_SHOW As Int32 = 5                 '-- Displays a window in its current size  and location.
    Const SW_SHOWDEFAULT As Int32 = 10         '-- Sets the show state based on the SW_* value specified in the STARTUPINFO structure passed to the CreateProcess function by the program that started the application.
    Const SW_SHOWMAXIMIZED As Int32 = 3        '-- Maximizes the specified window.
    Const SW_SHOWMINIMIZED As Int32 = 2        '-- Activates the window and display it as a minimized window.
    Const SW_SHOWMINNOACTIVE As Int32 = 7      '-- Displays the window as a minimized window.
    Const SW_SHOWNA As Int32 = 8               '-- Displays the window in its current state.
    Const SW_SHOWNOACTIVATE As Int32 = 4       '-- Displays a window in its most recent size  and location.
    Const SW_SHOWNORMAL As Int32 = 1           '-- Activates and displays a window.
#End Region

#Region "API Calls"
    '-- Start indicator is actually an integer value returned  from the shellExecute call.
    '-- Starting in 32bit environments this shows if loading  the file succeeded or failed.
    '-- This function elicits from the OS the associated program with the file  extension  and
    '-- loads the file with the appropriate parameters  and options...
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Long, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal ShowCmd As Long) As Long
#End Region

    Private j As Integer = 0
    Private k As Integer = 0

    '-- #1
    Private Sub AlignToHECRAS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '-- This now populates the dialog...
        '-- First we are going to load the Surface combo box
        Dim Dummy As String
        Dim Sites As String()
        Dim Surfaces As String()
        ' Each SelectedIndex = 0 assignment below fires the matching SelectedIndexChanged handler.
        ' So selecting the first site loads its alignments, which in turn loads their section
        ' groups.
        Surfaces = LoadC3DObjectList(eC3DObjectType.kSurfaces)
        If Surfaces.Length > 0 Then
            Me.SurfaceCB.Items.AddRange(Surfaces)
            Me.SurfaceCB.SelectedIndex = 0
        End If
        Me.SiteCB.Items.Clear()
        Sites = LoadC3DObjectList(eC3DObjectType.kSites)
        If Sites.Length > 0 Then
            Me.SiteCB.Items.AddRange(Sites)
            Me.SiteCB.SelectedIndex = 0
        End If
        ' The none entry lets the user choose no site. It is added only once, even if the site
        ' list already contains it.
        Dummy = GetNoneName()
        If Me.SiteCB.Items.Contains(Dummy) = False Then
            Me.SiteCB.Items.Add(Dummy)
        End If
        ' When the none entry is the current site, alignments are loaded without a site filter.
        If Me.SiteCB.Text = Dummy Then
            Me.ReachAlignCB.Items.Clear()
            Dim Reaches As String()
            Reaches = LoadC3DObjectList(eC3DObjectType.kAlignments)
            If Reaches.Length > 0 Then
                Me.ReachAlignCB.Items.AddRange(Reaches)
                Me.ReachAlignCB.SelectedIndex = 0
            End If
        End If
        ' Bank use always starts off, so both bank toggles stay disabled until CHKBanks is
        ' checked.
        C3DFuncs.IsUsingBanks = False
        Me.TB_LeftBank.Enabled = C3DFuncs.IsUsingBanks
        Me.TB_RightBank.Enabled = C3DFuncs.IsUsingBanks
    End Sub

    '-- #2
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Me.Close()
    End Sub

    '-- #3
    Private Sub BNHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BNHelp.Click
        AeccC3DCOM.OpenHelp("IDH_AECC_EXTENSION_HEC_RAS_EXPORT_ALIGNMENT")
    End Sub

    '-- #4
    Private Sub UserForm_QueryClose(ByVal Cancel As Integer, ByVal CloseMode As Integer)
        '-----------------------------------------------
        '-- Displays AEC Reports help
        Dim Title As String, File As String
        ' Builds a compiled-help address of the form "<help file>::/<topic>.HTM" and passes it to
        ' ReportsHtmlHelp with context 0.
        Dim lHelpContext As Long
        File = My.Resources.AeccHF_HECRAS_HelpFilename
        lHelpContext = 0&
        Title = getReportsHelpFile(File) & _
                  "::/IDH_AECC_EXTENSION_HEC_RAS_EXPORT_ALIGNMENT.HTM"
        ReportsHtmlHelp(lHelpContext, Title, 18, 0)
    End Sub


    '-- #5
    Private Sub Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Export.Click
        ' The dialog is hidden for the whole save-and-export sequence and always shown again at
        ' the end, whatever the result.
        Me.Hide()
        Dim ErrorMessage As String
        Dim GeoFilename As String = ""
        Dim ExportPath As String
        Dim DwgPath As String = GetDwgPath()
        ' A path of three characters or fewer, such as "C:\" or an empty path, gets no HECRAS
        ' subfolder. The file dialog then starts in that path unchanged.
        If DwgPath.Length > 3 Then
            DwgPath &= "\HECRAS\"
            System.IO.Directory.CreateDirectory(DwgPath)
        End If

        ' Despite the variable names, ErrorMessage carries the .geo file-filter resource and
        ' ExportPath carries the export prompt resource passed to ShowFileDlg.
        ErrorMessage = My.Resources.AeccHF_GeoFileFilters
        ExportPath = My.Resources.AeccHF_ExportDataToGeoFile
        Dim SS As String = AeccShowCommonDialogs.ShowFileDlg(Me, False, ErrorMessage, DwgPath, ExportPath)
        ' A returned name of three characters or fewer counts as a cancelled dialog, and nothing
        ' is exported.
        If SS.Length > 3 Then
            SS = FRS(SS, ".geo", "")
            GeoFilename = SS & ".geo"
            If GeoFilename.Length > 3 Then
                Dim Reach As String = Me.ReachAlignCB.Text
                Dim Result As Boolean
                Dim RiverName As String = Me.EBRiverName.Text
                Dim Site As String = SiteCB.Text
                Dim SectionGroup As String = Me.SectGrpCB.Text
                Dim Surface As String = Me.SurfaceCB.Text
                ' Result is not checked, so the dialog reappears whether or not the export
                ' succeeded.
                Result = ExportHECRASInfo(GeoFilename, RiverName, Surface, Reach, Site, SectionGroup)
            End If
        End If
        Me.Show()
    End Sub

    '-- #6
    Private Sub CHKBanks_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHKBanks.CheckedChanged
        ' Writes the checkbox state into the shared flag that the export reads, and enables the
        ' bank toggles to match.
        C3DFuncs.IsUsingBanks = CHKBanks.Checked
        Me.TB_LeftBank.Enabled = C3DFuncs.IsUsingBanks
        Me.TB_RightBank.Enabled = C3DFuncs.IsUsingBanks
    End Sub


    '-- #7
    Private Sub TB_LeftBank_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TB_LeftBank.CheckedChanged
        BankSelector(0, TB_LeftBank)
    End Sub

    '-- #8
    Private Sub TB_RightBank_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TB_RightBank.CheckedChanged
        BankSelector(1, TB_RightBank)
    End Sub

    '-- Toggles bank selection for the left and right banks.  Left=0, right=1.
    Public Sub BankSelector(ByVal Index As Integer, ByVal TgBtn As CheckBox)
        ' A failed pick sets Checked to False, which fires CheckedChanged again and reaches the
        ' Else branch. That clears the selection set for Index. Setting Checked to True on an
        ' already checked box raises no event.
        If TgBtn.Checked = True Then
            Me.Hide()
            Dim ErrorMessage As String = ""
            Dim isOk As Boolean
            Dim LeftBankPrompt As String = My.Resources.AeccHF_SelectSinglePlineOrAlignment
            ' Index selects the bank slot, 0 for left and 1 for right, that receives the picked
            ' polyline or alignment.
            isOk = SelectSinglePolylineOrAlignment(LeftBankPrompt, Index, ErrorMessage)
            If isOk = True Then
                TgBtn.Checked = True
            Else
                TgBtn.Checked = False
                If ErrorMessage.Length > 0 Then
                    ' An empty ErrorMessage after a failed pick means no message is shown, for
                    ' example when the pick was cancelled.
                    MsgBox(ErrorMessage, MsgBoxStyle.Exclamation, GetCivilAppName)
                End If
            End If
            Me.Show()
        Else
            ClearSelectionSet(Index)
        End If
    End Sub

    ''' <summary>
    ''' Clears both bank slots directly. Unchecking a toggle that was checked also fires its
    ''' handler, which clears that slot a second time.
    ''' </summary>
    Private Sub ClearBanks()
        ClearSelectionSet(0)
        ClearSelectionSet(1)
        Me.TB_LeftBank.Checked = False
        Me.TB_RightBank.Checked = False
    End Sub

    Private Sub SectGrpCB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SectGrpCB.SelectedIndexChanged
    End Sub

    '-- Starts all picks from the dialog...
    Private Sub BNPickSurface_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BNPickSurface.Click
        Me.Hide()
        Dim HandlerPrompt, ErrorMessage As String
        Dim SelectedSurface As String = ""
        Dim Pick As Boolean
        HandlerPrompt = My.Resources.AeccHF_SelectSingleSurface
        ErrorMessage = ""
        Pick = SelectSurface(HandlerPrompt, SelectedSurface, ErrorMessage)
        If Pick = True Then
            Dim Next_Surface As Integer
            Dim Number_Items As Integer = Me.SurfaceCB.Items.Count
            Next_Surface = 0
            ' If no item matches the picked surface, Next_Surface stays 0 and the first surface is
            ' selected.
            For Index As Integer = 0 To Number_Items - 1
                If Me.SurfaceCB.GetItemText(Me.SurfaceCB.Items(Index)) = SelectedSurface Then
                    Next_Surface = Index
                    Exit For
                End If
            Next Index
            Me.SurfaceCB.SelectedIndex = Next_Surface
            ' Assigning SelectedIndex fires the handler only when the index changes. This explicit
            ' call refreshes the section groups even when the same surface was picked again, so
            ' the handler may run twice.
            Call SurfaceCB_SelectedIndexChanged(sender, e)
        Else
            If ErrorMessage.Length > 0 Then
                MsgBox(ErrorMessage, MsgBoxStyle.Exclamation, GetCivilAppName)
            End If
        End If
        Me.Show()
    End Sub

    Private Sub SurfaceCB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurfaceCB.SelectedIndexChanged
        Dim bEnabled As Boolean
        ' Export is possible only when a section group is present. When it is, the reach handler
        ' reloads the groups and drops any bank picks.
        bEnabled = (Me.SectGrpCB.Text.Length > 0)
        Me.Export.Enabled = bEnabled
        If bEnabled = True Then
            Call ReachAlignCB_SelectedIndexChanged(sender, e)
        End If
    End Sub

    Private Sub SurfaceCB_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurfaceCB.DropDown
        ' The surface list is rebuilt each time it opens, so the selection resets to the first
        ' surface. With no surfaces at all, the dialog warns and closes.
        Me.SurfaceCB.Items.Clear()
        Dim Surfaces As String()
        Surfaces = LoadC3DObjectList(eC3DObjectType.kSurfaces)
        If Surfaces.Length = 0 Then
            MsgBox(My.Resources.AeccHF_NoSurfaces_Exiting, vbExclamation, Application.ProductName)
            Me.Close()
            Exit Sub
        End If
        Me.SurfaceCB.Items.AddRange(Surfaces)
        Me.SurfaceCB.SelectedIndex = 0
    End Sub

    Private Sub SiteCB_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteCB.DropDown
        '-- This is already set up in the LOAD event, no need to add anything
    End Sub

    Private Sub SiteCB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiteCB.SelectedIndexChanged
        Me.ReachAlignCB.Items.Clear()
        Dim Reaches As String()
        ' Reaches are filtered by the current site text. If the site has none, the alignment list
        ' is left empty.
        Reaches = LoadC3DObjectList(eC3DObjectType.kAlignments, Me.SiteCB.Text)
        If Reaches.Length > 0 Then
            Me.ReachAlignCB.Items.AddRange(Reaches)
            Me.ReachAlignCB.SelectedIndex = 0
        End If
    End Sub

    Private Sub ReachAlignCB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReachAlignCB.SelectedIndexChanged
        If Me.ReachAlignCB.Text Is Nothing Then
            Exit Sub
        End If
        Me.SectGrpCB.Items.Clear()
        Me.Export.Enabled = False
        Dim SectionGroups As String()
        ' Section groups depend on both the site and the alignment, so they are reloaded whenever
        ' the alignment changes.
        SectionGroups = LoadC3DObjectList(eC3DObjectType.kSampleLineGroup, Me.SiteCB.Text, Me.ReachAlignCB.Text)
        If SectionGroups.Length > 0 Then
            Me.SectGrpCB.Items.AddRange(SectionGroups)
            Me.SectGrpCB.SelectedIndex = 0
            ' Export needs both a section group, present here, and a non-empty surface name.
            Me.Export.Enabled = (Me.SurfaceCB.Text.Length > 0)
            ' Bank picks are cleared whenever a new group list loads. If no groups are found,
            ' earlier picks remain and Export stays disabled.
            Call ClearBanks()
        End If
    End Sub

    Private Sub BNPickReach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BNPickReach.Click
        Me.Hide()
        Dim HandlerPrompt, SelectedAlignment, ErrorMessage As String
        Dim SelectedParentSite As String = ""
        Dim Pick As Boolean
        Dim frst As Integer

        SelectedAlignment = ""
        HandlerPrompt = My.Resources.AeccHF_SelectSingleAlignment
        ErrorMessage = ""
        ' The site count is read before the pick, so the search covers the sites listed when the
        ' dialog was hidden.
        frst = Me.SiteCB.Items.Count

        Pick = SelectAlignment(HandlerPrompt, SelectedAlignment, SelectedParentSite, ErrorMessage)
        If Pick = True Then
            Dim SiteIndex As Integer = 0
            For Index As Integer = 0 To frst - 1
                If Me.SiteCB.GetItemText(Me.SiteCB.Items(Index)) = SelectedParentSite Then
                    SiteIndex = Index
                    Exit For
                End If
            Next Index

            Me.SiteCB.SelectedIndex = SiteIndex
            ' The call forces the alignment list to load for the picked site even when SiteIndex
            ' equals the current index, because then no event fires.
            Call SiteCB_SelectedIndexChanged(sender, e)

            frst = Me.ReachAlignCB.Items.Count
            ' As with the site, an unmatched alignment name falls back to the first item.
            Dim ReachIndex As Integer = 0
            For Index As Integer = 0 To frst - 1
                If Me.ReachAlignCB.GetItemText(Me.ReachAlignCB.Items(Index)) = SelectedAlignment Then
                    ReachIndex = Index
                    Exit For
                End If
            Next Index
            Me.ReachAlignCB.SelectedIndex = ReachIndex
        Else
            If ErrorMessage.Length > 0 Then
                MsgBox(ErrorMessage, MsgBoxStyle.Exclamation, GetCivilAppName)
            End If
        End If
        ' This runs whether or not the pick succeeded. So a cancelled pick still reloads the
        ' section groups and, if any are found, clears the bank picks.
        Call ReachAlignCB_SelectedIndexChanged(sender, e)
        Me.Show()
    End Sub

End Class
