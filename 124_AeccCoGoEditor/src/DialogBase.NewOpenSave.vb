' Implements the constructor, close handling and the New, Open, Save and Save As commands of the
' traverse editor dialog. The constructor copies output formats from the settings form and the
' drawing's ambient settings into shared fields, builds the traverse object, and seeds the points
' and scale grids before ClearGrid resets them. g_txtTrvFilename is the shared current file:
' ClearGrid empties it, the two dialog helpers fill it through ByRef only when the user confirms,
' and Save prompts only while it is empty. Open clears the editor before choosing a file, then
' picks a reader by extension.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class DialogBase
    Inherits System.Windows.Forms.Form

    Public g_dblScaleFactor As Double = 1.0
    Public g_dblRotationAngle As Double = 0.0

    Private g_bMouseClicked As Boolean = False
    Private g_bNewRow As Boolean = False
    Private g_iLastRow As Integer = 0
    Private g_iLastColumn As Integer = 0
    Private g_bSuspendUpdate As Boolean = False
    Private g_bDataGridChanged As Boolean = False

    ''' <summary>
    ''' Shared format values are filled once per dialog construction from the settings form, so
    ''' every instance overwrites them with the current combo selections.
    ''' </summary>
    Public Shared g_formatDist As String = ""
    Public Shared g_formatCoordXY As String = ""
    ''' <summary>
    ''' Precisions are taken from the combo SelectedIndex, so the third entry in the list gives a
    ''' precision of 2.
    ''' </summary>
    Public Shared g_formatDirectionPrec As Integer = 1
    Public Shared g_formatAnglePrec As Integer = 1
    Public Shared g_sDirection1 As String = ""
    Public Shared g_sDirection2 As String = ""

    Public Shared g_bUpdatePolyline As Boolean = False
    Public Shared g_oidPolyline As ObjectId

    Public Sub New()
        Try
            InitializeComponent()
            g_reportForm = New TraverseReports()
            g_settingsForm = New SettingsForm()

            ' The shared polyline id is reset on each new dialog.
            g_oidPolyline = Nothing

            ' get current user settings
            g_formatCoordXY = g_settingsForm.cboCoordXY.Text
            g_formatDist = g_settingsForm.cboDistance.Text
            ' SelectedIndex is -1 when the combo has no selection, and that value is stored
            ' unchanged.
            g_formatAnglePrec = g_settingsForm.cboAngle.SelectedIndex
            g_formatDirectionPrec = g_settingsForm.cboDirection.SelectedIndex

            'the width of the traverse worksheet line numbers is fixed since it is not a variable width font
            Me.gridTraverseData.RowHeadersWidth = 25

            ' The traverse is created and given this form as host before ClearGrid runs, because
            ' ClearGrid calls EraseTraverse on it.
            g_Traverse = New Traverse()
            g_Traverse.SetHost(Me)

            ' toolstrip zoom button
            Me.ZoomDropDownList.DefaultItem = Me.ZoomExtentsToolStripMenuItem
            Me.ZoomDropDownList.Image = Me.ZoomExtentsToolStripMenuItem.Image
            Me.ZoomDropDownList.ToolTipText = Me.ZoomExtentsToolStripMenuItem.ToolTipText

            ' this fills the default points grid
            Me.dataGridPoints.Rows.Add(2)
            Me.ScaleRotateDataGridView.Rows.Add(1)

            Me.ScaleRotateDataGridView_SetRowColor(Color.LightGray)
            ' Column 0 holds the fixed row labels, which ClearGrid never resets.
            Me.dataGridPoints.Item(0, 0).Value = My.Resources.AECCTRT_STR_POINT_OF_BEGINNING
            Me.dataGridPoints.Item(0, 1).Value = My.Resources.AECCTRT_STR_POINT_OF_CLOSURE
            Me.dataGridPoints.CurrentCell = Me.dataGridPoints.Item(1, 0)
            Me.ClearGrid()

            ' format traverse report
            Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
            ' Report precisions come from the drawing's ambient settings, separate from the user's
            ' choices on the settings form read above.
            Dim amb As Autodesk.Civil.Settings.SettingsAmbient = civDoc.Settings.DrawingSettings.AmbientSettings
            g_sCoordFormat = Utilities.setPrecision(
                             CType(amb.Coordinate, Autodesk.Civil.Settings.SettingsAmbient.SettingsUnitlessNumber).Precision.Value)
            g_sDistFormat = Utilities.setPrecision(
                            CType(amb.Distance, Autodesk.Civil.Settings.SettingsAmbient.SettingsUnitlessNumber).Precision.Value)

            ' Direction and angle keep the raw precision number rather than a format string.
            g_iDirection = CType(amb.Direction, Autodesk.Civil.Settings.SettingsAmbient.SettingsUnitlessNumber).Precision.Value
            g_iAngle = CType(amb.Angle, Autodesk.Civil.Settings.SettingsAmbient.SettingsUnitlessNumber).Precision.Value

        Catch
            Utilities.PrintError("error: new dialog base")
        End Try
    End Sub

    Private Sub DialogBase_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' make sure the traverse is erased from the graphic if the dialog is closed
        g_Traverse.EraseTraverse(False)
        ' Forces a redraw so the erased graphics disappear before the dialog goes away.
        Application.UpdateScreen()
    End Sub

    ''' <summary>
    ''' Returns True and updates the caller's filename and the window title only when the user
    ''' confirms; on cancel the filename passed in is left untouched.
    ''' </summary>
    Private Overloads Function FileSaveAsDialog(ByRef strTraverseFilename As String) As Boolean

        Dim fileInf As IO.FileInfo

        ' display save file dialog
        If strTraverseFilename <> "" Then
            fileInf = New IO.FileInfo(strTraverseFilename)
            Me.SaveFileDialog1.InitialDirectory = fileInf.DirectoryName
        Else
            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            If acDoc.Database.Filename = "" Then
                Me.SaveFileDialog1.InitialDirectory = "c:\"
            Else
                fileInf = New IO.FileInfo(acDoc.Database.Filename)
                Me.SaveFileDialog1.InitialDirectory = fileInf.DirectoryName
            End If
        End If

        ' The .trvx filter is listed first, so it is the default, and AddExtension appends that
        ' extension when the user types a bare name.
        Me.SaveFileDialog1.Filter = My.Resources.AECCTRT_STR_TRAVERSE_X_FILES & " (*.trvx)|*.trvx|" & My.Resources.AECCTRT_STR_TRAVERSE_FILES & " (*.trv)|*.trv"
        Me.SaveFileDialog1.Title = My.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR
        Me.SaveFileDialog1.AddExtension = True

        If Me.SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' set the text file name
            strTraverseFilename = Me.SaveFileDialog1.FileName.ToString()

            fileInf = New IO.FileInfo(strTraverseFilename)
            Me.Text = My.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR & " - " & fileInf.Name

            Return True
        End If

        Return False
    End Function

    Private Sub SaveAsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsButton.Click
        ' Saving happens only if a file was chosen.
        If FileSaveAsDialog(g_txtTrvFilename) Then
            Me.g_Traverse.Save(Me.g_txtTrvFilename)
        End If
    End Sub

    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        Try
            ' A prompt appears only when no file is current; afterwards Save writes straight to
            ' the remembered name.
            If g_txtTrvFilename = "" Then
                Dim fileInf As String = ""
                If Not FileSaveAsDialog(g_txtTrvFilename) Then
                    Return
                End If
            End If

            Me.g_Traverse.Save(Me.g_txtTrvFilename)
        Catch
            Utilities.PrintError("save button")
        End Try
    End Sub

    ''' <summary>
    ''' Same contract as FileSaveAsDialog, and the current name is also preselected in the dialog.
    ''' </summary>
    Private Overloads Function FileOpenDialog(ByRef strTraverseFilename As String) As Boolean
        Me.OpenFileDialog1.Title = My.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR
        Me.OpenFileDialog1.Filter = My.Resources.AECCTRT_STR_TRAVERSE_X_FILES & " (*.trvx)|*.trvx|" & My.Resources.AECCTRT_STR_TRAVERSE_FILES & " (*.trv)|*.trv"
        Me.OpenFileDialog1.FileName = strTraverseFilename

        Dim fileInf As IO.FileInfo

        If strTraverseFilename <> "" Then
            fileInf = New IO.FileInfo(strTraverseFilename)
            Me.OpenFileDialog1.InitialDirectory = fileInf.DirectoryName
        Else
            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument

            ' An unsaved drawing has an empty Filename, which makes the FileInfo constructor
            ' throw, so the catch falls back to c:\.
            Try
                fileInf = New IO.FileInfo(acDoc.Database.Filename)
                Me.OpenFileDialog1.InitialDirectory = fileInf.DirectoryName
            Catch
                Me.OpenFileDialog1.InitialDirectory = "c:\"
            End Try
        End If

        Me.OpenFileDialog1.Multiselect = False

        If Me.OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' set the text file name
            strTraverseFilename = Me.OpenFileDialog1.FileName.ToString()

            fileInf = New IO.FileInfo(strTraverseFilename)
            Me.Text = My.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR & " - " & fileInf.Name

            Return True
        End If

        Return False
    End Function

    Private Sub ClearGrid()
        Try
            ' Emptying the filename makes the next Save ask for a name.
            g_txtTrvFilename = ""
            ' g_bClearing is raised only while the grids are rewritten below.
            g_bClearing = True
            Me.gridTraverseData.Rows.Clear()

            ' Pending cell edits are ended first so that a committed edit cannot replace the
            ' values written next.
            Me.dataGridPoints.EndEdit()
            ' reset points grid
            Me.dataGridPoints.Item(1, 0).Value = ""
            Me.dataGridPoints.Item(1, 1).Value = ""
            Me.dataGridPoints.Item(3, 0).Value = ""
            Me.dataGridPoints.Item(3, 1).Value = ""
            Me.dataGridPoints.Item(4, 0).Value = ""
            Me.dataGridPoints.Item(4, 1).Value = ""

            ' reset the scale grid
            Me.ScaleRotateDataGridView.EndEdit()
            ' The scale row is returned to a check value of False, a scale text of 1.000 and
            ' 0.000000 in column 6, all written as strings.
            Me.ScaleRotateDataGridView.Item(0, 0).Value = False
            Me.ScaleRotateDataGridView.Item(1, 0).Value = "1.000"
            Me.ScaleRotateDataGridView.Item(2, 0).Value = ""
            Me.ScaleRotateDataGridView.Item(4, 0).Value = ""
            Me.ScaleRotateDataGridView.Item(6, 0).Value = "0.000000"
            g_bClearing = False

            Me.Text = My.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR
            ' The drawn traverse is erased and the list is refilled with 0 only after the grids
            ' are reset.
            g_Traverse.EraseTraverse(False)
            fillTraverseList(0)
        Catch
            Utilities.PrintError("error ClearGrid")
        End Try
    End Sub

    Private Sub NewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewButton.Click
        Try
            ' A grid with one row or fewer is cleared without prompting, because no confirmation
            ' is asked.
            If Me.gridTraverseData.RowCount > 1 Then
                Dim bClear As Integer = MsgBox(My.Resources.AECCTRT_STR_EXISTING_DATA_LOST & vbCrLf & My.Resources.AECCTRT_STR_DO_YOU_CONTINUE, MsgBoxStyle.YesNo, My.Resources.AECCTRT_STR_NEW_TRAVERSE)
                If bClear = MsgBoxResult.Yes Then
                    ClearGrid()
                End If
            End If
        Catch
            Utilities.PrintError("error new button")
        End Try
    End Sub

    Private Sub OpenButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenButton.Click
        Try
            Dim userResult As MsgBoxResult = MsgBoxResult.No
            Dim fileInf As IO.FileInfo

            ' Confirmation is asked when a file is loaded or the grid holds more than one row.
            If Trim(g_txtTrvFilename) <> "" OrElse (Me.gridTraverseData.RowCount > 1) Then
                userResult = MsgBox(My.Resources.AECCTRT_STR_EXISTING_DATA_LOST & vbCrLf & My.Resources.AECCTRT_STR_DO_YOU_CONTINUE, MsgBoxStyle.YesNo, My.Resources.AECCTRT_STR_LOAD_TRAVERSE_FROM_FILE)
                If userResult <> MsgBoxResult.Yes Then Exit Sub
            End If

            ' The editor is cleared before the file dialog opens, so cancelling leaves an empty
            ' editor with no filename.
            ClearGrid()

            If FileOpenDialog(g_txtTrvFilename) = False Then
                g_reportForm.SetTxtOutput(My.Resources.AECCTRT_STR_TRAVERSE_FILE_NAME_NOT_GIVEN)
                Exit Sub
            End If

            ' check for new or old file format
            fileInf = New IO.FileInfo(g_txtTrvFilename)
            ' The comparison ignores case, so Job.TRV goes to ReadOldFile while .trvx and every
            ' other extension go to ReadNewFile.
            If fileInf.Extension.ToLower() = ".trv" Then
                ReadOldFile()
            Else
                ReadNewFile()
            End If
        Catch
            Utilities.PrintError("open file")
        End Try
    End Sub

End Class
