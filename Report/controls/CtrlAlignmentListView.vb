Imports Autodesk.AECC.Interop.Land
Imports ReportApplication = Autodesk.ADSK.LandXDEHtml.Application

''' <summary>
''' The drawing's alignments (siteless first, then those of each site), one checked row each:
''' name, description, start and end station; the row's Tag is the alignment.
''' </summary>
Public Class CtrlAlignmentListView
    Inherits CtrlListViewWithStation

    ''' <summary>The drawing's alignments, siteless first.</summary>
    Protected Shared Function DrawingAlignments() As List(Of AeccAlignment)
        Dim alignments As New List(Of AeccAlignment)(ReportApplication.AeccXDocument.AlignmentsSiteless.Cast(Of AeccAlignment)())
        For Each site As AeccSite In ReportApplication.AeccXDatabase.Sites
            alignments.AddRange(site.Alignments.Cast(Of AeccAlignment)())
        Next
        Return alignments
    End Function

    ''' <summary>The column of the start station; the end station is the next.</summary>
    Protected Overridable ReadOnly Property StartColumn() As Integer
        Get
            Return 3
        End Get
    End Property

    ''' <summary>A checklist in details view with these columns (the first holds the box).</summary>
    Protected Sub SetUpColumns(ByVal ParamArray names() As String)
        WinListView.CheckBoxes = True
        WinListView.FullRowSelect = True
        WinListView.MultiSelect = False
        WinListView.HideSelection = False
        WinListView.View = View.Details
        For Each name As String In names
            WinListView.Columns.Add(name, If(WinListView.Columns.Count = 0, 50, 100), HorizontalAlignment.Left)
        Next
    End Sub

    ''' <summary>A checked row: the texts, then the stations as the alignment writes them.</summary>
    Protected Sub AddRow(ByVal tag As Object, ByVal alignment As AeccAlignment, ByVal startStation As Double, ByVal endStation As Double, ByVal ParamArray texts() As String)
        Dim item As New ListViewItem
        For Each text As String In texts
            item.SubItems.Add(text)
        Next
        item.SubItems.Add(ReportUtilities.GetStationString(alignment, startStation, Nothing))
        item.SubItems.Add(ReportUtilities.GetStationString(alignment, endStation, Nothing))
        item.Tag = tag
        item.Checked = True
        WinListView.Items.Add(item)
    End Sub

    Protected Overrides Sub setupListView()
        SetUpColumns("Include", "Name", "Description", "Start Station", "End Station")
        For Each alignment As AeccAlignment In DrawingAlignments()
            AddRow(alignment, alignment, alignment.StartingStation, alignment.EndingStation, alignment.Name, alignment.Description)
        Next
    End Sub

    Protected Overrides Property startStationText(ByVal item As ListViewItem) As String
        Get
            Return item.SubItems(StartColumn).Text
        End Get
        Set(ByVal value As String)
            item.SubItems(StartColumn).Text = value
        End Set
    End Property

    Protected Overrides Property endStationText(ByVal item As ListViewItem) As String
        Get
            Return item.SubItems(StartColumn + 1).Text
        End Get
        Set(ByVal value As String)
            item.SubItems(StartColumn + 1).Text = value
        End Set
    End Property

    Protected Overrides Function getAssociateAlignment(ByVal item As ListViewItem) As IAeccAlignment
        Return item.Tag
    End Function
End Class
