Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

''' <summary>
''' Modeless window of ExportCFLS: lists the corridors of the active drawing and exports the
''' feature lines of the chosen one as 3D polylines in model space.
''' </summary>
Public Class FRM_ExportCorridorFL

    Private Sub FRM_ExportCorridorFL_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            For Each id As ObjectId In CivilApplication.ActiveDocument.CorridorCollection
                Dim oCorridor As Corridor = tr.GetObject(id, OpenMode.ForRead)
                CBO_Corridors.Items.Add(oCorridor.Name)
            Next
        End Using
        If CBO_Corridors.Items.Count > 0 Then CBO_Corridors.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Every feature line of every code on the corridor's main baselines gives its 3D polylines.
    ''' The window is modeless, so the drawing is locked while it changes.
    ''' </summary>
    Private Sub BTN_Export_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BTN_Export.Click
        If CBO_Corridors.SelectedItem Is Nothing Then Exit Sub
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim iCount As Integer = 0
        Using docLock As DocumentLock = doc.LockDocument()
            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                For Each id As ObjectId In CivilApplication.ActiveDocument.CorridorCollection
                    Dim oCorridor As Corridor = tr.GetObject(id, OpenMode.ForRead)
                    If oCorridor.Name = CBO_Corridors.SelectedItem.ToString() Then
                        For Each oBaseline As Baseline In oCorridor.Baselines
                            For Each oCollection As FeatureLineCollection In oBaseline.MainBaselineFeatureLines.FeatureLineCollectionMap
                                For Each oFeatureLine As CorridorFeatureLine In oCollection
                                    iCount = iCount + oFeatureLine.ExportAsPolyline3dCollection().Count
                                Next
                            Next
                        Next
                    End If
                Next
                tr.Commit()
            End Using
        End Using
        doc.Editor.WriteMessage(vbLf & iCount & " 3D polylines exported from corridor " & CBO_Corridors.SelectedItem.ToString() & vbLf)
    End Sub

    Private Sub BTN_Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BTN_Close.Click
        Me.Close()
    End Sub
End Class
