Imports Autodesk.AECC.Interop.Land

''' <summary>
''' A list view of report sources, each row with a start and an end station. Selecting a row shows
''' its stations in the two station boxes; a station typed there goes back into the selected row,
''' kept within its alignment. Subclasses fill the list and say where the stations and the
''' alignment of a row are.
''' </summary>
Public MustInherit Class CtrlListViewWithStation
    Public WinListView As ListView

    Private WithEvents m_StartStation As CtrlStationTextBox
    Private WithEvents m_EndStation As CtrlStationTextBox

    Public Overridable Sub Initialize(ByVal oListView As ListView, ByVal startStationTextBox As CtrlStationTextBox, ByVal endStationTextBox As CtrlStationTextBox)
        WinListView = oListView
        m_StartStation = startStationTextBox
        m_EndStation = endStationTextBox
        setupListView()
        AddHandler WinListView.SelectedIndexChanged, AddressOf SelectionChanged
        If WinListView.Items.Count > 0 Then WinListView.Items(0).Selected = True
        SelectionChanged(WinListView, EventArgs.Empty)
    End Sub

    Protected MustOverride Sub setupListView()

    Protected MustOverride Property startStationText(ByVal item As ListViewItem) As String

    Protected MustOverride Property endStationText(ByVal item As ListViewItem) As String

    Protected MustOverride Function getAssociateAlignment(ByVal item As ListViewItem) As IAeccAlignment

    Public Function StartRawStation(ByVal item As ListViewItem) As Double
        Return ReportUtilities.GetRawStation(startStationText(item), getAssociateAlignment(item).StationIndexIncrement, Nothing)
    End Function

    Public Function EndRawStation(ByVal item As ListViewItem) As Double
        Return ReportUtilities.GetRawStation(endStationText(item), getAssociateAlignment(item).StationIndexIncrement, Nothing)
    End Function

    Private ReadOnly Property SelectedItem() As ListViewItem
        Get
            If WinListView.SelectedItems.Count = 0 Then Return Nothing
            Return WinListView.SelectedItems(0)
        End Get
    End Property

    Private Sub SelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As ListViewItem = SelectedItem
        m_StartStation.Enabled = item IsNot Nothing
        m_EndStation.Enabled = item IsNot Nothing
        If item Is Nothing Then Exit Sub
        m_StartStation.Text = startStationText(item)
        m_EndStation.Text = endStationText(item)
    End Sub

    ''' <summary>The station typed for the selected row, within its alignment, as the alignment
    ''' writes it; a text that is no station gives back the row's.</summary>
    Private Function Station(ByVal item As ListViewItem, ByVal text As String, ByVal current As String) As String
        Dim alignment As IAeccAlignment = getAssociateAlignment(item)
        Dim raw As Double
        Try
            raw = ReportUtilities.GetRawStation(text, alignment.StationIndexIncrement, Nothing)
        Catch ex As FormatException
            Return current
        End Try
        raw = Math.Max(alignment.StartingStation, Math.Min(alignment.EndingStation, raw))
        Return ReportUtilities.GetStationString(alignment, raw, Nothing)
    End Function

    Private Sub StationChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_StartStation.StationChanged, m_EndStation.StationChanged
        Dim item As ListViewItem = SelectedItem
        If item Is Nothing Then Exit Sub
        If sender Is m_StartStation Then
            startStationText(item) = Station(item, m_StartStation.Text, startStationText(item))
        Else
            endStationText(item) = Station(item, m_EndStation.Text, endStationText(item))
        End If
        SelectionChanged(WinListView, e)
    End Sub
End Class
