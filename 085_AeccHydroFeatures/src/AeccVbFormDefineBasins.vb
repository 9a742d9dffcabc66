' Collects basin contour data, either from the contours of a surface the user picks or from
' polylines the user selects, and turns it into a staged storage table. The table goes into the
' list view of the owning AeccStagedStorage dialog. The Define button gathers PlineData items, and
' ProcessPlines drops duplicates, sorts by elevation and writes one row per contour. Each row
' holds depth, average-end-area volume and conic volume, with running totals. IsUsingContours, set
' by the radio-button handlers, picks the selection path. The precision fields, filled in
' ProcessPlines, drive the format strings from FieldPrecStr and VolPrecStr. The form hides itself
' during drawing selection, then shows either itself or its owner.
Imports AeccHydroFeaturesLib.CoreStuff
Imports AeccHydroFeaturesLib.C3DFuncs
Imports AeccHydroFeaturesLib.SortFunctions

Public Class AeccVbFormDefineBasins
    ''' <summary>
    ''' True selects the surface-contour path in the Define handler, false selects the polyline
    ''' path; the radio handlers and Load keep it in step with the radio buttons.
    ''' </summary>
    Public IsUsingContours As Boolean
    ''' <summary>
    ''' Decimal places for elevations, areas and volumes, read by FieldPrecStr and VolPrecStr; they
    ''' stay zero (whole-number formats) until ProcessPlines fetches the surface precisions.
    ''' </summary>
    Dim elevPrec As Integer
    Dim areaPrec As Integer
    Dim volPrec As Integer

    ''' <summary>
    ''' Returns control to the owning staged storage dialog without building a table; nothing is
    ''' shown again if the owner is not an AeccStagedStorage.
    ''' </summary>
    Private Sub BtnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDone.Click


        'Make the Define Basins dialog invisible and the SSTdialog visible
        Me.Hide()

        Dim self As AeccStagedStorage = TryCast(Me.Owner, AeccStagedStorage)
        If self IsNot Nothing Then
            self.Show()
        End If


    End Sub

    ''' <summary>
    ''' Lets the user pick a surface and has its contours extracted as polylines onto the
    ''' temp-plines work layer, with CheckBox2 passed as the layer-change flag; this form is shown
    ''' again whether or not a surface was chosen.
    ''' </summary>
    Private Sub btnExtractFromSurface_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExtractFromSurface.Click

        'Make the Define Basins dialog invisible
        Me.Hide()

        'Variables
        Dim IsPresent As Boolean
        Dim Message, Msg, ssName As String
        Dim TempPlines As System.Collections.Generic.List(Of PlineData)
        ssName = ""
        Message = ""

        'Select surface from which to take info. into polylines
        Msg = My.Resources.AeccHF_SelectSingleSurface
        ' SelectSurface fills ssName and Message by reference; on failure the warning is shown
        ' only when Message carries text.
        IsPresent = SelectSurface(Msg, ssName, Message)

        'If a surface ss was selected
        If IsPresent = True Then

            TempPlines = New System.Collections.Generic.List(Of PlineData)
            If TempPlines IsNot Nothing Then

                Dim AeccHydC3D As New AeccC3DCOM
                If AeccHydC3D IsNot Nothing Then

                    ' Look at the check boxes
                    Dim ChangeLayer As Boolean = CheckBox2.Checked

                    'make work layer
                    EnsureLayer(My.Resources.AeccHF_TempPlines)

                    ' Extract contour polylines getting data into TempPlines variable
                    AeccHydC3D.GetSurfaceContours(ssName, True, ChangeLayer, My.Resources.AeccHF_TempPlines, TempPlines)

                End If

            End If

        Else

            If Message.Length > 0 Then
                MsgBox(Message, MsgBoxStyle.Exclamation, GetCivilAppName)
            End If

        End If

        'Make the Define Basins dialog visible
        Me.Show()

    End Sub

    Private Sub BtnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnHelp.Click

        AeccC3DCOM.OpenHelp("IDH_AECC_SST_DEFINE_BASIN_FROM_ENTITIES")

    End Sub

    ''' <summary>
    ''' Builds the basin table: gathers polylines by the chosen path, then hands them to
    ''' ProcessPlines; on cancelled or failed selection this form reappears so the user can retry.
    ''' </summary>
    Private Sub CommandButtonDefine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandButtonDef.Click

        Dim IsPresent As Boolean = False
        Dim Message As String = ""

        'Make the Define Basins dialog disappear
        Me.Hide()

        Dim Polylines As New System.Collections.Generic.List(Of PlineData)
        If Polylines IsNot Nothing Then

            'If user elects to select surface from drop down list
            If Me.IsUsingContours = True Then

                Dim Msg As String = My.Resources.AeccHF_SelectSurfaceContainingContours
                Dim SurfaceList As String = ""
                IsPresent = SelectSurface(Msg, SurfaceList, Message)

                If IsPresent = True Then

                    Dim AeccHydC3D As New AeccC3DCOM
                    If AeccHydC3D IsNot Nothing Then

                        ' Get Check Value
                        Dim ChangeLayer As Boolean = CheckBox2.Checked

                        'make work layer
                        EnsureLayer(My.Resources.AeccHF_TempPlines)

                        ' Extract contour polylines getting data into Polylines variable
                        IsPresent = AeccHydC3D.GetSurfaceContours(SurfaceList, True, ChangeLayer, My.Resources.AeccHF_TempPlines, Polylines)

                    End If

                Else

                    If Message.Length > 0 Then
                        MsgBox(Message, MsgBoxStyle.Exclamation, GetCivilAppName)
                    End If

                End If

                'Else if user elects a basin defined with polylines
            Else

                Dim Msg As String = My.Resources.AeccHF_SelectPolylinesRepresentingContours
                Dim Blay As String = Me.TextBoxBlay.Text

                ' The layer named in the text box is ensured before the fallback, so selection is
                ' limited to that layer only when CheckBox2 is ticked and the name is non-empty;
                ' otherwise layer "0" is used.
                EnsureLayer(Blay)

                If CheckBox2.Checked = False Or Blay.Length = 0 Then
                    Blay = "0"
                End If

                IsPresent = SelectPolylines(Msg, True, Blay, Polylines, Message)

                If IsPresent = False Then
                    If Message.Length > 0 Then
                        MsgBox(Message, MsgBoxStyle.Exclamation, GetCivilAppName)
                    End If
                End If

            End If

            If IsPresent = True Then

                ' An empty list can follow a successful selection; the message then depends on the
                ' path, naming a missing surface for contours or missing polylines otherwise.
                If Polylines.Count > 0 Then
                    'Process polylines
                    IsPresent = ProcessPlines(Polylines)
                Else

                    Message = My.Resources.AeccHF_NoPolylinesSelected
                    If Me.IsUsingContours = True Then
                        Message = My.Resources.AeccHF_TinSurfaceNotSelected
                    End If
                    MsgBox(Message, MsgBoxStyle.Exclamation, GetCivilAppName)

                    Me.Show()
                    Exit Sub

                End If

                ' The owner dialog is shown after processing whatever ProcessPlines returned.
                Dim self As AeccStagedStorage = TryCast(Me.Owner, AeccStagedStorage)
                If self IsNot Nothing Then
                    self.Show()
                End If

            Else

                Me.Show()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Polyline mode enables the layer, extraction and temp-layer controls that the contour mode
    ''' greys out.
    ''' </summary>
    Private Sub RBUsePolylines_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBUsePolylines.CheckedChanged
        Me.IsUsingContours = False
        Me.GroupBox2.Enabled = True
        Me.btnExtractFromSurface.Enabled = True
        Me.CheckBox1.Enabled = True
        Me.CheckBox2.Enabled = True
        Me.Label2.Enabled = True
        Me.TextBoxBlay.Enabled = True
    End Sub

    Private Sub RBUseSurfContours_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBUseSurfContours.CheckedChanged
        Me.IsUsingContours = True
        Me.GroupBox2.Enabled = False
        Me.btnExtractFromSurface.Enabled = False
        Me.CheckBox1.Enabled = False
        Me.CheckBox2.Enabled = False
        Me.Label2.Enabled = False
        Me.TextBoxBlay.Enabled = False
    End Sub

    Private Sub TextBoxBasin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxBasin.TextChanged
        Me.TextBoxBasin.Focus()
    End Sub
    ''' <summary>
    ''' Fills the owner's list view from the polylines and returns Flag, which is true once a row is
    ''' written; with no owner it keeps the last duplicate-check value.
    ''' </summary>
    Private Function ProcessPlines(ByVal Polylines As System.Collections.Generic.List(Of PlineData)) As Boolean

        'Declarations
        Dim DeltaArea As Double
        Dim Flag As Boolean = False

        'Set precisions
        Dim aeccHydC3D As New AeccC3DCOM
        Dim IsPresent2 As Boolean
        If aeccHydC3D IsNot Nothing Then
            IsPresent2 = aeccHydC3D.GetSurfacePrecisions(areaPrec, elevPrec, volPrec)
        End If

        ' Row 0 holds elevation, row 1 area and row 2 the first coordinate value; columns are
        ' sized for every input polyline, but only the first Num_Plines are filled after
        ' duplicates are dropped.
        Dim Areas(2, Polylines.Count - 1) As Double
        Dim Elev As Double = 0.0
        Dim Area As Double = 0.0
        Dim Verts As List(Of Double) = Nothing
        Dim Pline As New PlineData

        Dim Num_Plines As Integer = 0

        'Copy Polyline information to Areas array
        For i As Integer = 0 To Polylines.Count - 1

            Pline = Polylines(i)
            Elev = Pline.Elevation
            Area = Pline.Area
            ' Only the first value of the first coordinate list is kept, used solely to tell
            ' duplicates apart.
            Verts = Pline.Coordinates(0)
            Flag = False

            ' A polyline is a duplicate when elevation, area and first coordinate all equal an
            ' earlier kept one. For example, a second contour at elevation 100, area 500 and first
            ' value 10 is skipped, while the same elevation with area 510 is kept.
            If Num_Plines > 0 Then
                For j As Integer = 0 To Num_Plines - 1
                    If (Elev = Areas(0, j) AndAlso Area = Areas(1, j) AndAlso Verts(0) = Areas(2, j)) Then
                        Flag = True
                    End If
                Next
            End If

            If Flag = False Then

                Areas(0, Num_Plines) = Elev
                CmdLine(My.Resources.AeccHF_Poly & " " & CStr(Num_Plines) & " " & My.Resources.AeccHF_Elev & ": " & CStr(Areas(0, Num_Plines)))
                Areas(1, Num_Plines) = Area
                CmdLine(My.Resources.AeccHF_Poly & " " & CStr(Num_Plines) & " " & My.Resources.AeccHF_Area & ": " & CStr(Areas(1, Num_Plines)))
                Areas(2, Num_Plines) = Verts(0)
                Num_Plines = Num_Plines + 1

            End If

        Next

        CmdLine(My.Resources.AeccHF_NumberOfPlinesIs & " " & CStr(Num_Plines))

        'Sort the data in ascending order
        SortByValuesInRow(Areas, 0, 3, Num_Plines)

        'Send data to ListView
        Dim self As AeccStagedStorage = TryCast(Me.Owner, AeccStagedStorage)
        If self IsNot Nothing Then
            'Initialize the listview
            self.LVSSTable.Items.Clear()

            'Make Define Basins Dialog disappear
            Me.Hide()
            Dim Volume As Double = 0.0
            Dim ConicVol As Double = 0.0
            Dim TotalVolume As Double = 0.0
            Dim TotalConicVolume As Double = 0.0
            Dim VolumeStr, ConicVolStr, TotalVolumeStr, TotalConicVolStr As String
            Dim ElevStr As String = ""
            Dim AreaStr As String

            ' Rows come in ascending elevation order after the sort, so each row's depth and
            ' volumes use the row just before it.
            For k As Integer = 0 To Num_Plines - 1

                Area = Areas(1, k)
                Elev = Areas(0, k)
                CmdLine(My.Resources.AeccHF_Poly & " " & CStr(k) & " " & My.Resources.AeccHF_Elev & ": " & CStr(Areas(0, k)) & "     " & My.Resources.AeccHF_Area & ": " & CStr(Areas(1, k)))

                AreaStr = Format$(Area, FieldPrecStr(True))
                ElevStr = Format$(Elev, FieldPrecStr(False))

                Dim strRow As ListViewItem = self.LVSSTable.Items.Add(ElevStr)
                strRow.SubItems.Add(AreaStr)

                ' The lowest contour has no contour below it, so depth is not applicable, enabled
                ' volume columns show zero and the running totals restart at zero.
                If k = 0 Then

                    strRow.SubItems.Add(My.Resources.AeccHF_NotApplicable)

                    'Check which option is selected and display the info.
                    If self.sOption = self.ksBoth Or self.sOption = self.ksAvgArea Then
                        strRow.SubItems.Add(My.Resources.AeccHF_NotApplicable)
                        strRow.SubItems.Add(Format$(0, VolPrecStr))
                    Else
                        strRow.SubItems.Add(My.Resources.AeccHF_NotApplicable)
                        strRow.SubItems.Add(My.Resources.AeccHF_NotApplicable)
                    End If

                    If self.sOption = self.ksBoth Or self.sOption = self.ksConicVol Then
                        strRow.SubItems.Add(My.Resources.AeccHF_NotApplicable)
                        strRow.SubItems.Add(Format$(0, VolPrecStr))
                    Else
                        strRow.SubItems.Add(My.Resources.AeccHF_NotApplicable)
                        strRow.SubItems.Add(My.Resources.AeccHF_NotApplicable)
                    End If

                    Volume = 0.0
                    ConicVol = 0.0
                    TotalVolume = 0.0
                    TotalConicVolume = 0.0
                    Flag = True

                Else

                    'Calculate the vertical change in elevation
                    DeltaArea = (Areas(0, k) - Areas(0, k - 1))
                    ElevStr = Format$(DeltaArea, FieldPrecStr(False))
                    strRow.SubItems.Add(ElevStr)

                    'Calculate volume and conic volume
                    Dim Area1 As Double = Areas(1, k - 1)
                    Dim Area2 As Double = Areas(1, k)
                    ' Average-end-area and conic formulas; e.g. areas 100 and 400 with depth 2
                    ' give (100+400)/2*2 = 500 and (100+400+200)*2/3 ≈ 466.67, the 200 being
                    ' sqrt(100*400).
                    Volume = (Area1 + Area2) / 2 * DeltaArea
                    ConicVol = (Area1 + Area2 + System.Math.Sqrt(Area1 * Area2)) * (DeltaArea / 3)
                    ' Totals accumulate from the lowest contour upward, so each row shows the
                    ' cumulative volume up to its elevation.
                    TotalVolume = TotalVolume + Volume
                    TotalConicVolume = TotalConicVolume + ConicVol
                    VolumeStr = Format$(Volume, VolPrecStr)
                    ConicVolStr = Format$(ConicVol, VolPrecStr)
                    TotalVolumeStr = Format$(TotalVolume, VolPrecStr)
                    TotalConicVolStr = Format$(TotalConicVolume, VolPrecStr)

                    ' Each method fills a pair of columns (incremental, total) and shows
                    ' not-applicable text when the owner's sOption excludes it, so every row keeps
                    ' the same column count.
                    If self.sOption = self.ksBoth Or self.sOption = self.ksAvgArea Then
                        strRow.SubItems.Add(VolumeStr)
                        strRow.SubItems.Add(TotalVolumeStr)
                    Else
                        strRow.SubItems.Add(My.Resources.AeccHF_NotApplicable)
                        strRow.SubItems.Add(My.Resources.AeccHF_NotApplicable)
                    End If

                    If self.sOption = self.ksBoth Or self.sOption = self.ksConicVol Then
                        strRow.SubItems.Add(ConicVolStr)
                        strRow.SubItems.Add(TotalConicVolStr)
                    Else
                        strRow.SubItems.Add(My.Resources.AeccHF_NotApplicable)
                        strRow.SubItems.Add(My.Resources.AeccHF_NotApplicable)
                    End If

                    Flag = True

                End If

            Next k

            ' The temp work layer is removed only in polyline mode and only when CheckBox1 is
            ' ticked.
            If Me.IsUsingContours = False Then
                If Me.CheckBox1.Checked = True Then
                    DeleteLayer(My.Resources.AeccHF_TempPlines)
                End If
            End If

        End If

        Return Flag

    End Function

    ''' <summary>
    ''' Builds a grouped number format with as many decimal zeros as the area or elevation
    ''' precision; e.g. precision 2 gives "###,###,##0.00", and precision 0 or less gives no decimal
    ''' point.
    ''' </summary>
    Private Function FieldPrecStr(ByVal isArea As Boolean) As String
        Dim i, ThePrecision As Integer
        Dim ReturnString As String

        ReturnString = "###,###,##0"
        If isArea Then
            ThePrecision = Me.areaPrec
        Else
            ThePrecision = Me.elevPrec
        End If
        If ThePrecision > 0 Then
            ReturnString = ReturnString & "."
            For i = 1 To ThePrecision
                ReturnString = ReturnString & "0"
            Next i
        End If

        FieldPrecStr = ReturnString
    End Function

    ''' <summary>
    ''' Same scheme for volumes but without thousands grouping; e.g. volPrec 3 gives
    ''' "########0.000".
    ''' </summary>
    Private Function VolPrecStr() As String
        Dim i As Integer
        Dim ReturnString As String

        ReturnString = "########0"
        If Me.volPrec > 0 Then
            ReturnString = ReturnString & "."
            For i = 1 To Me.volPrec
                ReturnString = ReturnString & "0"
            Next i
        End If

        VolPrecStr = ReturnString

    End Function

    ''' <summary>
    ''' First applies the control state matching the designer's radio selection, then forces
    ''' surface-contour mode; setting Checked raises CheckedChanged only if the value actually
    ''' changes.
    ''' </summary>
    Private Sub AeccVbFormDefineBasins_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.IsUsingContours = RBUseSurfContours.Checked
        If Me.IsUsingContours Then
            RBUseSurfContours_CheckedChanged(sender, e)
        Else
            RBUsePolylines_CheckedChanged(sender, e)
        End If

        RBUseSurfContours.Checked = True

    End Sub

    Private Sub TextBoxBasin_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxBasin.Leave
        ' The basin-layer name is derived from the basin name with a fixed resource prefix each
        ' time the basin box loses focus, overwriting any manual edit to TextBoxBlay.
        TextBoxBlay.Text = My.Resources.AeccHF_HHDash & TextBoxBasin.Text
    End Sub
End Class
