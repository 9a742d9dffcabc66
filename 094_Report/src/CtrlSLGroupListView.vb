' Fills a checkbox ListView with one row per sample line group of each alignment in the drawing,
' so groups can be picked for a report. Initialize first gathers every siteless and site alignment
' into a name-sorted list, then hands off to the base station list control. setupListView reads
' that list to build the columns and rows. When bHaveCorridor is set, only alignments used as a
' corridor baseline get rows, and two extra columns show the baseline profile and the corridor.
' Each row tags its alignment, which the overridden station and alignment accessors read back
' through the ListViewColumn indexes.
Imports Autodesk.AECC.Interop

Friend Class CtrlSLGroupListView
    Inherits CtrlListViewWithStation

    ''' <summary>
    ''' Must be set before setupListView runs, since it decides both the two extra columns and
    ''' whether alignments without a corridor baseline are skipped.
    ''' </summary>
    Public bHaveCorridor As Boolean = False
    ''' <summary>
    ''' Keyed by alignment name, so rows come out in name order; filled by getAlignments and read by
    ''' setupListView and Alignments.
    ''' </summary>
    Private alignments_ As SortedList(Of String, Land.IAeccAlignment)

#Region "Public Function"

    ''' <summary>
    ''' Set ListView property
    ''' </summary>
    Protected Overrides Sub setupListView()
        ' Assign ListView setting
        WinListView.CheckBoxes = True
        WinListView.FullRowSelect = True
        WinListView.MultiSelect = False
        WinListView.HideSelection = False
        WinListView.GridLines = True
        WinListView.View = View.Details

        'Columns
        WinListView.Columns.Add(My.Resources.LocalizedStrings.ListView_Column_Include, 50, HorizontalAlignment.Left)
        WinListView.Columns.Add(My.Resources.LocalizedStrings.ListView_Column_Name, 80, HorizontalAlignment.Left)
        WinListView.Columns.Add(My.Resources.LocalizedStrings.ListView_Column_Description, 80, HorizontalAlignment.Left)
        WinListView.Columns.Add(My.Resources.LocalizedStrings.ListView_Column_StationStart, 80, HorizontalAlignment.Left)
        WinListView.Columns.Add(My.Resources.LocalizedStrings.ListView_Column_StationEnd, 80, HorizontalAlignment.Left)
        WinListView.Columns.Add(My.Resources.LocalizedStrings.ListView_Column_Corridor_SampleLineGroup, 80, HorizontalAlignment.Left)

        If bHaveCorridor Then
            WinListView.Columns.Add(My.Resources.LocalizedStrings.ListView_Column_Profil_Name, 80, HorizontalAlignment.Left)
            WinListView.Columns.Add(My.Resources.LocalizedStrings.ListView_Column_Corridor_Name, 80, HorizontalAlignment.Left)
        End If

        Dim SLG As Land.AeccSampleLineGroup
        Dim Corridor As Roadway.AeccCorridor = Nothing
        Dim Profil As Land.AeccProfile = Nothing
        Dim ProfilTN As Land.AeccProfile = Nothing
        Dim i As Integer
        ' An alignment with three sample line groups yields three rows. They repeat its name,
        ' description and stations, differ only in group name, share the same Tag and all start
        ' checked.
        For Each alignment As Land.IAeccAlignment In alignments_.Values
            If bHaveCorridor Then
                ' Corridor and Profil are overwritten on each successful call, so the values used
                ' below belong to the current alignment; alignments with no matching baseline get
                ' no rows.
                If FindCorridor(alignment, Corridor, Profil, ProfilTN) Then
                    For i = 0 To alignment.SampleLineGroups.Count - 1
                        SLG = alignment.SampleLineGroups.Item(i)
                        Dim lvi As New ListViewItem
                        lvi.SubItems.Add(alignment.Name)
                        lvi.SubItems.Add(alignment.Description)
                        ' Station text is formatted against this alignment and later read back
                        ' through startStationText and endStationText.
                        lvi.SubItems.Add(ReportUtilities.GetStationString(alignment, alignment.StartingStation, Nothing))
                        lvi.SubItems.Add(ReportUtilities.GetStationString(alignment, alignment.EndingStation, Nothing))
                        lvi.SubItems.Add(alignment.SampleLineGroups.Item(i).Name)
                        lvi.SubItems.Add(Profil.Name)
                        lvi.SubItems.Add(Corridor.Name)
                        lvi.Tag = alignment
                        lvi.Checked = True
                        WinListView.Items.Add(lvi)
                    Next
                End If
            Else
                If alignment.SampleLineGroups.Count >= 1 Then
                    For i = 0 To alignment.SampleLineGroups.Count - 1
                        Dim lvi As New ListViewItem
                        lvi.SubItems.Add(alignment.Name)
                        lvi.SubItems.Add(alignment.Description)
                        lvi.SubItems.Add(ReportUtilities.GetStationString(alignment, alignment.StartingStation, Nothing))
                        lvi.SubItems.Add(ReportUtilities.GetStationString(alignment, alignment.EndingStation, Nothing))
                        lvi.SubItems.Add(alignment.SampleLineGroups.Item(i).Name)
                        lvi.Tag = alignment
                        lvi.Checked = True
                        WinListView.Items.Add(lvi)
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Initialize sample line group ListView.
    ''' </summary>
    ''' <param name="oListView">ListView Control</param>
    Public Overrides Sub Initialize(ByVal oListView As ListView, ByVal startStationTextBox As CtrlStationTextBox, ByVal endStationTextBox As CtrlStationTextBox)
        ' Collect alignments from the drawing.
        getAlignments()

        ' getAlignments runs first because setupListView iterates alignments_ and would fail while
        ' it is Nothing.
        MyBase.Initialize(oListView, startStationTextBox, endStationTextBox)

    End Sub

    Public ReadOnly Property Alignments As IList(Of Land.IAeccAlignment)
        Get
            ' SortedList.Values is a read-only view in name order, not a copy.
            Return alignments_.Values
        End Get
    End Property
#End Region

#Region "Get Alignmnet"

    ''' <summary>
    ''' Get the count of alignments in the drawing.
    ''' </summary>
    ''' <returns>alignment count</returns>
    Public Shared Function GetAlignmentCount(Optional ByVal showMsg As Boolean = True) As Integer
        ' Sums siteless alignments and the alignments of every site, the same two sources
        ' getAlignments collects.
        GetAlignmentCount = ReportApplication.AeccXDocument.AlignmentsSiteless.Count
        For Each aeccSite As Land.AeccSite In ReportApplication.AeccXDatabase.Sites
            GetAlignmentCount += aeccSite.Alignments.Count
        Next

        ' The warning appears only when showMsg is True and the total is zero; the count is
        ' returned either way.
        If (showMsg And GetAlignmentCount = 0) Then
            Dim sMsg As String = String.Format(My.Resources.LocalizedStrings.Msg_No_Alignments_In_Drawing, ReportApplication.AeccXDocument.Name)
            ReportUtilities.QUADATORMsgBox(sMsg, Nothing, MsgBoxStyle.OkOnly)
        End If
    End Function

    Private Sub getAlignments()
        ' Rebuilt from scratch on each call, so repeated Initialize calls don't accumulate
        ' entries.
        alignments_ = New SortedList(Of String, Land.IAeccAlignment)
        ' Get all alignments from the drawing.
        Dim profilecoll As Land.AeccAlignmentsSiteless = ReportApplication.AeccXDocument.AlignmentsSiteless
        For Each profile As Land.AeccAlignment In profilecoll
            ' SortedList.Add throws ArgumentException if the name is already present, so two
            ' alignments sharing a name across these collections would stop the load.
            alignments_.Add(profile.Name, profile)
        Next

        For Each aeccSite As Land.AeccSite In ReportApplication.AeccXDatabase.Sites
            Dim coll As Land.AeccAlignmentsSite = aeccSite.Alignments
            ' Add alignments from sites.
            For Each profile As Land.AeccAlignment In coll
                alignments_.Add(profile.Name, profile)
            Next
        Next
    End Sub
#End Region

#Region "Override Functions"

    Protected Overrides Property startStationText(ByVal item As System.Windows.Forms.ListViewItem) As String
        Get
            Try
                ' Index 3 is the start station because SubItems(0) is the Include column. A row
                ' with fewer subitems lands in the Catch, which asserts in debug builds and
                ' returns an empty string.
                Return item.SubItems(ListViewColumn.kStartStation).Text
            Catch ex As Exception
                Debug.Assert(False, ex.Message)
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                ' Failures are asserted in debug builds and otherwise ignored, leaving the cell
                ' unchanged.
                item.SubItems(ListViewColumn.kStartStation).Text = value
            Catch ex As Exception
                Debug.Assert(False, ex.Message)
            End Try
        End Set
    End Property

    Protected Overrides Property endStationText(ByVal item As ListViewItem) As String
        Get
            Try
                ' Reads index 4 under the same rules as startStationText.
                Return item.SubItems(ListViewColumn.kEndStation).Text
            Catch ex As Exception
                Debug.Assert(False, ex.Message)
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            Try
                item.SubItems(ListViewColumn.kEndStation).Text = value
            Catch ex As Exception
                Debug.Assert(False, ex.Message)
            End Try
        End Set
    End Property

    Protected Overrides Function getAssociateAlignment(ByVal item As ListViewItem) As Land.IAeccAlignment
        Try
            ' Tag holds the alignment set in setupListView. A Nothing item, or a Tag that cannot
            ' convert, raises inside the Try and yields Nothing.
            Return item.Tag
        Catch ex As Exception
            Debug.Assert(False, ex.Message)
            Return Nothing
        End Try
    End Function
#End Region


    ''' <summary>
    ''' Reports whether any corridor baseline follows this alignment, matched by name rather than by
    ''' object. No loop exits early, so with several matches the last corridor and baseline profile
    ''' visited win.
    ''' </summary>
    Private Function FindCorridor(ByVal oAlignment As Land.AeccAlignment, ByRef oCorridor As Roadway.AeccCorridor, ByRef oProfilePR As Land.AeccProfile, ByRef oProfileTN As Land.AeccProfile) As Boolean
        Dim bFind As Boolean = False
        Dim aCorridors As Roadway.AeccCorridors
        Dim aCorridor As Roadway.AeccCorridor
        Dim aBaselines As Roadway.AeccBaselines
        Dim aBaseline As Roadway.AeccBaseline

        aCorridors = ReportApplication.AeccXRoadwayDocument.Corridors
        For Each aCorridor In aCorridors
            aBaselines = aCorridor.Baselines
            For Each aBaseline In aBaselines
                If aBaseline.Alignment.Name = oAlignment.Name Then

                    oProfilePR = aBaseline.Profile
                    oCorridor = aCorridor
                    bFind = True
                End If
            Next
        Next

        ' The existing ground profile is sought separately and does not affect the return value.
        ' If none exists, oProfileTN keeps whatever the caller passed in; with several, the last
        ' one is kept.
        Dim c As Land.AeccProfiles
        c = oAlignment.Profiles
        For Each item As Land.AeccProfile In c
            If item.Type = Land.AeccProfileType.aeccExistingGround Then
                oProfileTN = item
            End If
        Next

        Return bFind
    End Function

#Region "ListView Columns"

    ''' <summary>
    ''' Values 0 to 5 double as SubItems indexes; the profile and corridor columns added in corridor
    ''' mode (6 and 7) have no entry.
    ''' </summary>
    Enum ListViewColumn
        kInclude
        kName
        kDescription
        kStartStation
        kEndStation
        kSLGroupName
    End Enum
#End Region

End Class
