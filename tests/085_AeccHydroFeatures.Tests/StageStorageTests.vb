Imports Autodesk.AutoCAD.DatabaseServices
Imports Xunit
Imports S = Session

' basin.txt: surface "Pond" (handle 100), a pit z = 100 + max(|x-50|,|y-50|)/10 on a 10-unit grid,
' and closed polylines 101-103: squares of 20, 40 and 60 units at elevations 101, 102 and 103.
' The stand-in's surface precisions: elevation 3 places, area and volume 2.
Public Class StageStorageTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder under a fresh GUID, so the report files of one test
    ''' never meet another's; the constructor creates it and Dispose removes it.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "hf-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete is needed because the tests leave files in the folder, such as
        ' pond.txt and pond.AeccSST.
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' Flattens the LVSSTable list view into one string per row, with all subitem texts joined by "
    ''' | ", so a whole row can be compared with one expected string. SubItems(0) is the item's own
    ''' text, so the elevation comes first.
    ''' </summary>
    Private Shared Function Rows(form As Form) As String()
        Return S.Control(Of ListView)(form, "LVSSTable").Items.Cast(Of ListViewItem)().
            Select(Function(i) String.Join(" | ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text))).ToArray()
    End Function

    ''' <summary>
    ''' Each On names a form and the steps taken on it, in the order the forms are expected to show:
    ''' the stage-storage dialog, the basin dialog, the stage-storage dialog again, a message box
    ''' and the stage-storage dialog a last time.
    ''' </summary>
    <Fact>
    Public Sub BasinFromPolylinesFillsTheTableWritesTheReportAndInsertsTheDrawingTable()
        Dim shown As String() = Nothing
        Dim report As String = Path.Combine(folder, "pond")
        Dim session As New Session
        ' The polylines are picked as 103, 101, 102, so the table has to sort them by elevation.
        ' The report path is passed without an extension, and 200,0 is the insertion point that
        ' the drawing table is checked against.
        session.On("AeccStagedStorage", Sub(f)
                                            S.Control(Of TextBox)(f, "TextBoxTitle").Text = "Pond A"
                                            S.Click(f, "BNDefineBasin")
                                        End Sub).
            On("AeccVbFormDefineBasins", Sub(f)
                                             S.Control(Of RadioButton)(f, "RBUsePolylines").Checked = True
                                             S.Click(f, "CommandButtonDef")
                                         End Sub).
            On("AeccStagedStorage", Sub(f)
                                        ' The rows are read before the report is written, so they
                                        ' show the table as first computed. Row 103 traced:
                                        ' average end (1600 + 3600) / 2 * 1 = 2600 and 1000 + 2600
                                        ' = 3600. Conic (1600 + 3600 + √(1600·3600) = 2400) / 3 =
                                        ' 2533.33, and 933.33 + 2533.33 = 3466.67.
                                        shown = Rows(f)
                                        S.Click(f, "BNReport")
                                    End Sub).
            On("MessageBoxForm", AddressOf S.Ok).
            On("AeccStagedStorage", Sub(f)
                                        S.Click(f, "CommandButtonTable")
                                        S.Click(f, "BNCancel")
                                    End Sub).
            Run(S.Script("basin.txt", "AeccStageStorage", "103 101 102", report, "200,0"))

        ' Sorted by elevation; average end area (400 + 1600) / 2 * 1 = 1000, conic
        ' (400 + 1600 + 800) / 3 = 933.33.
        Assert.Equal({"101.000 | 400.00 | AeccHF_NotApplicable | AeccHF_NotApplicable | 0.00 | AeccHF_NotApplicable | 0.00",
                      "102.000 | 1,600.00 | 1.000 | 1000.00 | 1000.00 | 933.33 | 933.33",
                      "103.000 | 3,600.00 | 1.000 | 2600.00 | 3600.00 | 2533.33 | 3466.67"}, shown)
        ' The report gets ".txt" added to the given path. The title typed into the dialog is its
        ' first line, and the last line carries the same values as the last list row, separated by
        ' two tabs.
        Dim lines As String() = File.ReadAllLines(report & ".txt")
        Assert.Equal("Pond A", lines(0))
        Assert.Equal(String.Join(vbTab & vbTab, "103.000", "3,600.00", "1.000", "2600.00", "3600.00", "2533.33", "3466.67"), lines.Last())

        ' The drawing table holds the title in row 0 and the column headings in row 1, with line
        ' breaks inside a heading. Rows 2 to 4 hold elevations 101 to 103, so cell (4, 6) is the
        ' conic total of the last row.
        Using tr As Transaction = S.Database.TransactionManager.StartTransaction()
            Dim table As Table = S.Entities(Of Table)(tr).Single()
            Assert.Equal("(200,0,0)", table.Position.ToString())
            Assert.Equal("Stage/Storage Table", table.Cells(0, 0).Contents(0).Value)
            Assert.Equal("Conic" & vbNewLine & "Total Vol." & vbNewLine & "(Cu.Ft.)", table.Cells(1, 6).Contents(0).Value)
            Assert.Equal("3466.67", table.Cells(4, 6).Contents(0).Value)
        End Using
    End Sub

    ''' <summary>
    ''' Surface handle 100 is given instead of polylines, so the basin comes from the surface's
    ''' contours. The areas are not fixed here: the total is recomputed from whatever areas the
    ''' table shows.
    ''' </summary>
    <Fact>
    Public Sub BasinFromSurfaceContoursListsTheContoursInElevationOrder()
        Dim shown As String() = Nothing
        Dim session As New Session
        session.On("AeccStagedStorage", Sub(f) S.Click(f, "BNDefineBasin")).
            On("AeccVbFormDefineBasins", Sub(f) S.Click(f, "CommandButtonDef")).
            On("AeccStagedStorage", Sub(f)
                                        shown = Rows(f)
                                        S.Click(f, "BNCancel")
                                    End Sub).
            Run(S.Script("basin.txt", "AeccStageStorage", "100"))

        ' The major contour (105) is extracted before the minor ones (101-104).
        Assert.Equal({"101.000", "102.000", "103.000", "104.000", "105.000"}, shown.Select(Function(r) r.Split("|"c)(0).Trim()))
        ' Each row is split on "|" and trimmed, giving columns of elevation, area, interval,
        ' incremental and total average-end volume, and so on.
        Dim cells As String()() = shown.Select(Function(r) r.Split("|"c).Select(Function(c) c.Trim()).ToArray()).ToArray()
        Dim total As Double = 0
        ' The contours are 1 apart, which the elevation check above confirms, so each step adds
        ' only the mean of two neighbouring areas. For example, 400 and 1600 give 1000. CDbl reads
        ' the grouped "1,600.00" under the test culture.
        For k As Integer = 1 To cells.Length - 1
            total += (CDbl(cells(k - 1)(1)) + CDbl(cells(k)(1))) / 2
        Next
        ' The sum is formatted like the table and compared with the last row's cumulative
        ' average-end-area volume.
        Assert.Equal(total.ToString("0.00"), cells.Last()(4))
    End Sub

    ''' <summary>
    ''' The manual rows are typed with 12 before 10, and the saved file lists 10 first. With average
    ''' end area chosen, the saved conic cells are only placeholders.
    ''' </summary>
    <Fact>
    Public Sub ManualDataSavedWithAverageEndAreaIsRecomputedWhenOpened()
        Dim table As String = Path.Combine(folder, "pond")
        Dim reopened As String() = Nothing
        Dim session As New Session
        session.On("AeccStagedStorage", Sub(f)
                                            S.Control(Of TextBox)(f, "TextBoxTitle").Text = "Pond B"
                                            S.Control(Of RadioButton)(f, "OptionButtonAvg").Checked = True
                                            S.Control(Of RadioButton)(f, "RBManual").Checked = True
                                            S.Click(f, "BNDefineBasin")
                                        End Sub).
            On("AeccVbFormEnterBasinData", Sub(f)
                                               ' Entered highest first: each row keeps its own area and volumes.
                                               S.Control(Of TextBox)(f, "TextBoxE1").Text = "12"
                                               ' TextBoxE1 and TextBoxA1 are the elevation and area
                                               ' of the first row, and E2 and A2 those of the
                                               ' second.
                                               S.Control(Of TextBox)(f, "TextBoxA1").Text = "2000"
                                               S.Control(Of TextBox)(f, "TextBoxE2").Text = "10"
                                               S.Control(Of TextBox)(f, "TextBoxA2").Text = "1000"
                                               S.Click(f, "BtnDone")
                                           End Sub).
            On("AeccStagedStorage", Sub(f)
                                        ' With FILEDIA at 0 the save and open prompts read their
                                        ' names from the script: table for Save, where the
                                        ' extension is added, then table.AeccSST for Open.
                                        S.Click(f, "CommandButtonSave")
                                        ' The list is emptied before Open, so the rows read
                                        ' afterwards can only come from the file.
                                        S.Control(Of ListView)(f, "LVSSTable").Items.Clear()
                                        S.Click(f, "CommandButtonOpen")
                                        reopened = Rows(f)
                                        S.Click(f, "BNCancel")
                                    End Sub).
            Run("SETVAR", "FILEDIA", "0", "AeccStageStorage", table, table & ".AeccSST")

        ' Title, project, description, then seven lines a row; the conic pair is a placeholder
        ' when only average end area is chosen.
        Assert.Equal({"Pond B", "", "",
                      "10", "1000", "AeccHF_NotApplicable", "AeccHF_NotApplicable", "0", "########", "########",
                      "12", "2000", "2.000", "3000.00", "3000.00", "########", "########"}, File.ReadAllLines(table & ".AeccSST"))
        ' Opening recomputes every volume column from the elevations and areas.
        Assert.Equal("12 | 2000 | 2.000 | 3000.00 | 3000.00 | 2942.81 | 2942.81", reopened.Last())
    End Sub
End Class
