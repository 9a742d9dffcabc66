' Builds a grid of per-column display settings for one of five table kinds, chosen by the integer
' passed to the constructor. The constructor keeps the caller's settings collection, creates the
' designer controls and then calls one builder. Each builder adds a fixed number of rows and
' writes a label into each row's first cell. Only the closure builder reads the collection: it
' looks up six keyed ColumnSettings entries and copies them into the remaining cells through
' SetRow.
Imports System.Windows.Forms

Public Class ColumnSettingsForm
    ''' <summary>
    ''' Refers to the caller's own Collection object rather than a copy, so the form and its caller
    ''' share it.
    ''' </summary>
    Public cTempSettings As Collection
    Public Sub New(ByVal iPart As Integer, ByVal cSettings As Collection)
        cTempSettings = cSettings
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Values outside 0 to 4 match no case and leave the grid without rows.
        Select Case iPart
            Case 0
                newClosure()
            Case 1
                newPoints()
            Case 2
                newInput()
            Case 3
                newTraverse()
            Case 4
                newAdjustment()
        End Select
        ' Add any initialization after the InitializeComponent() call.

    End Sub


    Private Sub newClosure()
        ' The rows are addressed by indexes 0 to 5 below, which assumes the grid was empty before
        ' these six were added.
        dgColumns.Rows.Add(6)
        With dgColumns.Rows(0)
            .Cells(0).Value = "Length"
            ' A keyed Collection lookup throws if the key is absent, so the caller's collection
            ' must hold all six closure keys.
            SetRow(dgColumns.Rows(0), cTempSettings("closureLength"))
        End With
        With dgColumns.Rows(1)
            .Cells(0).Value = "Error"
            SetRow(dgColumns.Rows(1), cTempSettings("closureError"))
        End With
        With dgColumns.Rows(2)
            .Cells(0).Value = "part"
            SetRow(dgColumns.Rows(2), cTempSettings("closurePart"))
        End With
        With dgColumns.Rows(3)
            .Cells(0).Value = "y"
            SetRow(dgColumns.Rows(3), cTempSettings("closureNorth"))
        End With
        With dgColumns.Rows(4)
            .Cells(0).Value = "x"
            SetRow(dgColumns.Rows(4), cTempSettings("closureEast"))
        End With
        With dgColumns.Rows(5)
            .Cells(0).Value = "Direction"
            SetRow(dgColumns.Rows(5), cTempSettings("closureDirection"))
        End With

    End Sub

    Private Sub newPoints()
        ' For this part only the label cell of each row is filled, and the other cells keep their
        ' defaults.
        dgColumns.Rows.Add(2)
        With dgColumns.Rows(0)
            .Cells(0).Value = "pob"
        End With
        With dgColumns.Rows(1)
            .Cells(0).Value = "poc"
        End With

    End Sub

    Private Sub newInput()
        dgColumns.Rows.Add(6)
        With dgColumns.Rows(0)
            .Cells(0).Value = "Side"
        End With
        With dgColumns.Rows(1)
            .Cells(0).Value = "Angle"
        End With
        With dgColumns.Rows(2)
            .Cells(0).Value = "distance"
        End With
        With dgColumns.Rows(3)
            .Cells(0).Value = "radius"
        End With
        With dgColumns.Rows(4)
            .Cells(0).Value = "da"
        End With
        With dgColumns.Rows(5)
            .Cells(0).Value = "discription"
        End With
    End Sub
    Private Sub newTraverse()
        dgColumns.Rows.Add(6)
        With dgColumns.Rows(0)
            .Cells(0).Value = "side"
        End With
        With dgColumns.Rows(1)
            .Cells(0).Value = "direction"
        End With
        With dgColumns.Rows(2)
            .Cells(0).Value = "angle"
        End With
        With dgColumns.Rows(3)
            .Cells(0).Value = "distance"
        End With
        With dgColumns.Rows(4)
            .Cells(0).Value = "x"
        End With
        With dgColumns.Rows(5)
            .Cells(0).Value = "y"
        End With
    End Sub
    Private Sub newAdjustment()
        dgColumns.Rows.Add(8)
        With dgColumns.Rows(0)
            .Cells(0).Value = "side"
        End With
        With dgColumns.Rows(1)
            .Cells(0).Value = "bearing"
        End With
        With dgColumns.Rows(2)
            .Cells(0).Value = "distance"
        End With
        With dgColumns.Rows(3)
            .Cells(0).Value = "dy"
        End With
        With dgColumns.Rows(4)
            .Cells(0).Value = "dx"
        End With
        With dgColumns.Rows(5)
            .Cells(0).Value = "da"
        End With
        With dgColumns.Rows(6)
            .Cells(0).Value = "x"
        End With
        With dgColumns.Rows(7)
            .Cells(0).Value = "y"
        End With
    End Sub

    ''' <summary>
    ''' Writes cells one to four of a row from a single setting: the display name, the result of
    ''' Utilities.setPrecision for the stored percision, an empty string, and the show flag. The row
    ''' must have at least five cells.
    ''' </summary>
    Private Sub SetRow(ByVal orow As DataGridViewRow, ByVal oSetting As ColumnSettings)
        orow.Cells(1).Value = oSetting.displayName
        orow.Cells(2).Value = Utilities.setPrecision(oSetting.percision)
        orow.Cells(3).Value = ""
        orow.Cells(4).Value = oSetting.show
    End Sub

    Private Sub ColumnSettingsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub buttonDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonDown.Click

    End Sub
End Class


''' <summary>
''' Holds public fields only. This form reads displayName, percision and show.
''' </summary>
Public Class ColumnSettings
    Public name As String
    Public displayName As String
    Public percision As Integer
    Public format As Integer
    Public show As Boolean


End Class
