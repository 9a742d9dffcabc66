' Lets the user pick the source for a breakline check: survey database projects, survey figures
' that are breaklines, or TIN surfaces. It fills one shared list view with the matching objects.
' Each radio button's CheckedChanged handler clears that list view and rebuilds its columns and
' rows, so the list always shows the mode selected last. In project and surface modes each row
' holds the underlying object in Tag and can be ticked. In figure mode rows hold only the figure
' name and have no checkboxes. readyToCreate and progressSteps both read this same list view, so
' their answers depend on the current mode and rows.
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Survey
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Windows.Forms

''' <summary>
''' Control的方法用来在Form中填写要检查的内容
''' </summary>
Public Class BreakingCheckList

#Region "  方法  "

    ''' <summary>
    ''' 判断是否已经填写完整，可以创建报告了
    ''' </summary>
    Public Function readyToCreate() As Boolean
        ' Starts as True and is turned off only by a failing branch, so when no radio button is
        ' checked no branch runs and the result stays True.
        readyToCreate = True

        If (Me.Radio_SurveyFig.Checked) Then
            ' Figure mode shows no checkboxes, so any listed figure counts. An empty list means no
            ' breakline figure was found in the active drawing.
            If (Me.ListView_CheckSource.Items.Count = 0) Then
                ReportUtilities.QUADATORMsgBox(My.Resources.LocalizedStrings.BreakingCheckList_Msg_NoSurveyFig)
                readyToCreate = False
            End If
        ElseIf (Me.Radio_Surface.Checked) Then
            ' Surface and project modes need at least one ticked row; a populated list with
            ' nothing ticked is refused.
            If (Me.ListView_CheckSource.CheckedItems.Count = 0) Then
                ReportUtilities.QUADATORMsgBox(My.Resources.LocalizedStrings.BreakingCheckList_Msg_NoSurface)
                readyToCreate = False
            End If
        ElseIf (Me.Radio_SurveyDB.Checked) Then
            If (Me.ListView_CheckSource.CheckedItems.Count = 0) Then
                ReportUtilities.QUADATORMsgBox(My.Resources.LocalizedStrings.BreakingCheckList_Msg_NoSurveyDB)
                readyToCreate = False
            End If
        End If
    End Function

    ''' <summary>
    ''' 统计出循环的步数，计算进度
    ''' </summary>
    Public Function progressSteps() As Integer
        ' Figure mode counts as a fixed two steps, however many figures are listed.
        If (Me.Radio_SurveyFig.Checked) Then
            Return 2
        Else
            ' Two steps per ticked row; for example, three ticked surfaces give 3 * 2 = 6.
            Return Me.ListView_CheckSource.CheckedItems.Count * 2
        End If
    End Function

#End Region


#Region "  事件处理"

    ''' <summary>
    ''' 以Survey Database为基础时，枚举当前Active Document中的所有Project
    ''' </summary>
    Private Sub Radio_SurveyDB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio_SurveyDB.CheckedChanged
        Dim mProject As IAeccSurveyProject
        ' CheckedChanged also fires when this button is cleared, so the rebuild runs only for the
        ' button being selected.
        If (Radio_SurveyDB.Checked) Then
            ' 可以勾选
            CheckBox1.Enabled = True

            ' 设置ListView的样子
            ListView_CheckSource.Clear()
            ' The Clear call above removes the columns as well as the rows, so the columns are
            ' added again below for this mode.
            ListView_CheckSource.View = View.Details
            ListView_CheckSource.CheckBoxes = True
            ListView_CheckSource.FullRowSelect = True
            ListView_CheckSource.MultiSelect = True
            ListView_CheckSource.AutoArrange = False
            ' The first column holds only the checkbox. The item's own text is left empty, so the
            ' name and path added through SubItems land in the second and third columns.
            ListView_CheckSource.Columns.Add(My.Resources.LocalizedStrings.BreakingCheckList_Column_Include, 50, HorizontalAlignment.Left)
            ListView_CheckSource.Columns.Add(My.Resources.LocalizedStrings.BreakingCheckList_Column_Name, 100, HorizontalAlignment.Left)
            ListView_CheckSource.Columns.Add(My.Resources.LocalizedStrings.BreakingCheckList_Column_Path, 150, HorizontalAlignment.Left)


            ' 枚举当前Database中所有Project，并在ListView中显示
            mProject = ReportUtilities.AeccSurveyDoc.CurrentProject

            Dim newListView As ListViewItem

            For Each project As IAeccSurveyProject In ReportUtilities.AeccSurveyDoc.Projects

                newListView = New ListViewItem
                ' Keeping the project object in Tag lets later code read the ticked projects
                ' straight from the rows.
                newListView.Tag = project
                newListView.SubItems.Add(project.Name)
                newListView.SubItems.Add(project.Path)
                ListView_CheckSource.Items.Add(newListView)

            Next
        End If
    End Sub

    ''' <summary>
    ''' 以Survey Database中的figure为基础时，枚举当前Active Document中****project中的***figure
    ''' </summary>
    Private Sub Radio_SurveyFig_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio_SurveyFig.CheckedChanged
        If (Radio_SurveyFig.Checked) Then
            ' This mode shows no checkboxes, so the select-all box is disabled.
            CheckBox1.Enabled = False

            Dim sProject As IAeccSurveyProject
            Dim sFigure As IAeccSurveyFigure
            Dim newListView As ListViewItem
            ListView_CheckSource.Clear()
            ListView_CheckSource.View = View.Details
            ListView_CheckSource.CheckBoxes = False
            ListView_CheckSource.FullRowSelect = True
            ListView_CheckSource.MultiSelect = True
            ListView_CheckSource.AutoArrange = False
            ListView_CheckSource.Columns.Add(My.Resources.LocalizedStrings.BreakingCheckList_Column_Name, 100, HorizontalAlignment.Left)
            ListView_CheckSource.Columns.Add(My.Resources.LocalizedStrings.BreakingCheckList_Column_Description, 150, HorizontalAlignment.Left)

            ' 枚举当前Database中所有Project中所有的breakline
            For Each sProject In ReportUtilities.AeccSurveyDoc.Projects
                ' Each project is opened before its figures are read and closed in Finally, so a
                ' failure while enumerating figures still closes it. An exception from OpenEx
                ' itself happens before the Try, so Close is not reached.
                sProject.OpenEx(True)
                Try
                For Each sFigure In sProject.Figures
                    ' Only figures that are breaklines and are present in the active drawing's
                    ' database are listed; all other figures are skipped.
                    If (sFigure.IsBreakline() And sFigure.IsInDrawing(ReportUtilities.AeccDb)) Then
                        newListView = New ListViewItem
                        ' Unlike the other modes, the name goes into the item text and no Tag is
                        ' set, so these rows carry only the figure name.
                        newListView.Text = sFigure.Name
                        ListView_CheckSource.Items.Add(newListView)
                    End If
                Next
                Finally
                    sProject.Close()
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' 以Surface为基础时，枚举当前Active Document中的所有Surface
    ''' </summary>
    Private Sub Radio_Surface_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio_Surface.CheckedChanged
        If (Radio_Surface.Checked) Then
            ' 可以勾选
            CheckBox1.Enabled = True

            ' 设置ListView的样子
            ListView_CheckSource.Clear()
            ListView_CheckSource.View = View.Details
            ListView_CheckSource.CheckBoxes = True
            ListView_CheckSource.FullRowSelect = True
            ListView_CheckSource.MultiSelect = True
            ListView_CheckSource.AutoArrange = False
            ListView_CheckSource.Columns.Add(My.Resources.LocalizedStrings.BreakingCheckList_Column_Include, 50, HorizontalAlignment.Left)
            ListView_CheckSource.Columns.Add(My.Resources.LocalizedStrings.BreakingCheckList_Column_Name, 100, HorizontalAlignment.Left)
            ListView_CheckSource.Columns.Add(My.Resources.LocalizedStrings.BreakingCheckList_Column_Description, 150, HorizontalAlignment.Left)


            Dim surface As Land.IAeccSurface
            Dim newListView As ListViewItem

            ' 枚举当前Database中所有的surface
            For Each surface In ReportUtilities.AeccDb.Surfaces
                ' 在列表中列出所有可用的Surface
                If (surface.Type = Land.AeccSurfaceType.aeccSurfaceTypeTin) Then
                    ' Only TIN surfaces are listed, so an empty list can mean the drawing has no
                    ' TIN surface even if it has surfaces of other types.
                    newListView = New ListViewItem
                    ' As in project mode, Tag holds the surface object, and the empty item text
                    ' leaves the first column for the checkbox.
                    newListView.Tag = surface
                    newListView.SubItems.Add(surface.DisplayName)
                    newListView.SubItems.Add(surface.Description)
                    ListView_CheckSource.Items.Add(newListView)
                End If

            Next

        End If
    End Sub

    Private Sub BreakingCheckList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The designer also creates the control, and this check keeps it from reaching the drawing
        ' there.
        If Me.DesignMode = False Then
            ' When this option was not already checked, selecting it raises its CheckedChanged
            ' handler, which fills the list with projects as the control loads.
            Radio_SurveyDB.Checked = True
            Group_List.Text = My.Resources.LocalizedStrings.BreakingCheckList_Group_Title
            Radio_SurveyDB.Text = My.Resources.LocalizedStrings.BreakingCheckList_Radio_SurveyDB
            Radio_SurveyFig.Text = My.Resources.LocalizedStrings.BreakingCheckList_Radio_SurveyFig
            Radio_Surface.Text = My.Resources.LocalizedStrings.BreakingCheckList_Radio_Surface
            ToolTipCheckList.SetToolTip(Radio_SurveyDB, My.Resources.LocalizedStrings.BreakingCheckList_ToolTip_SurveyDB)
            ToolTipCheckList.SetToolTip(Radio_SurveyFig, My.Resources.LocalizedStrings.BreakingCheckList_ToolTip_SurveyFig)
            ToolTipCheckList.SetToolTip(Radio_Surface, My.Resources.LocalizedStrings.BreakingCheckList_ToolTip_Surface)
        End If
    End Sub

    ''' <summary>
    ''' 选中ListView中的checkbox时，勾选或者去掉所有的选择
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Dim i As ListViewItem
        For Each i In ListView_CheckSource.Items
            ' Sets every row to match the box, overriding any rows the user ticked or cleared one
            ' by one.
            i.Checked = CheckBox1.Checked
        Next
    End Sub
#End Region
End Class
