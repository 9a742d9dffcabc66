''' <summary>
''' Manual basin definition: up to nine contour elevations with their areas. OK fills the owner's
''' staged storage table with the rows whose elevation and area are both given and recomputes it.
''' </summary>
Public Class AeccVbFormEnterBasinData

    Private Sub BtnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDone.Click

        Me.Hide()
        Dim self As AeccStagedStorage = TryCast(Me.Owner, AeccStagedStorage)
        If self IsNot Nothing Then
            Try
                Dim Elevations() As TextBox = {TextBoxE1, TextBoxE2, TextBoxE3, TextBoxE4, TextBoxE5, TextBoxE6, TextBoxE7, TextBoxE8, TextBoxE9}
                Dim Areas() As TextBox = {TextBoxA1, TextBoxA2, TextBoxA3, TextBoxA4, TextBoxA5, TextBoxA6, TextBoxA7, TextBoxA8, TextBoxA9}
                self.LVSSTable.Items.Clear()
                For i As Integer = 0 To Elevations.Length - 1
                    If Elevations(i).Text.Length > 0 And Areas(i).Text.Length > 0 Then
                        ' Seven cells per row, as CalcSST and the other table users index them.
                        Dim lvl As ListViewItem = self.LVSSTable.Items.Add(Elevations(i).Text)
                        lvl.SubItems.Add(Areas(i).Text)
                        For k As Integer = 2 To 6
                            lvl.SubItems.Add("")
                        Next
                    End If
                Next
                self.CalcSST()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, AeccHydroFeaturesLib.C3DFuncs.GetCivilAppName)
            End Try
            self.Show()
        End If

    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click

        Me.Hide()
        Dim self As AeccStagedStorage = TryCast(Me.Owner, AeccStagedStorage)
        If self IsNot Nothing Then
            self.Show()
        End If

    End Sub

    Private Sub BtnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnHelp.Click

        AeccC3DCOM.OpenHelp("IDH_AECC_SST_DEFINE_BASIN_FROM_ENTERED_DATA")

    End Sub

End Class
