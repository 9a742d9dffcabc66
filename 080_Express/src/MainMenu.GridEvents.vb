' Handles the MainMenu page's input grid and results grid (GridCR) and its exit menu item, for the
' five task codes kept in Task. Cell buttons on the input grid open secondary calculation dialogs.
' Each dialog is opened after GetChannelData and SaveRow are set, and most are followed by a rerun
' of MainMenu_Activated so the page is redrawn from the stored data. Entering a cell sets which
' cells can be edited, the tooltip text and which picture is shown. Clicking a results row copies
' that row's values into the slot that the plot routines draw.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Drawing.ColorTranslator
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports VB = Microsoft.VisualBasic
Partial Public Class MainMenu
#Region "Declarations"
    Inherits System.Windows.Forms.UserControl

    'type of calculation

    'page has just been entered

    'culvert size cannot meet flow

    'index for picture 

    'displaying culvert data

    'current point index for channel

    'getting data from another section for the current form

    'saving grid row number when secondary calculation is required

    'point number when inlet is on grade

    'to display weir rating curve
#End Region
    ''' <summary>
    ''' Task is matched against the strings "2" to "5" here and against the number 5 in
    ''' Grid_EnterCell, and Option Strict Off lets both comparisons compile through implicit
    ''' conversion.
    ''' </summary>
    Private Sub Grid_CellButtonClick(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles Grid.CellButtonClick
        'displays secondary calculation form
        Select Case Task
            Case CStr(2)
                ' Only user-defined channels have a button here, which opens the station and
                ' elevation dialog.
                If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_User_defined Then
                    GetChannelData = True
                    SaveRow = Grid.Row
                    StaElev.ShowDialog()
                    ' Each dialog set up on activation is disposed on its return, so that its next opening is a new
                    ' window, activated and set up again: under Mono a dialog shown a second time is not activated.
                    StaElev.Dispose()
                    ' On a dialog's return the page is laid out anew from what it stored, as the page's activation did
                    ' when it was a window of its own.
                    MainMenu_Activated(Me, New EventArgs)
                End If
            Case CStr(4)
                ' For task 4 the row of the clicked button picks the dialog. Row 3 opens COMPC and
                ' exits without rerunning MainMenu_Activated, unlike the row 5 dialogs.
                Select Case eventArgs.Row
                    Case 3
                        SaveRow = Grid.Row
                        GetChannelData = True
                        COMPC.ShowDialog()
                        COMPC.Dispose()
                        Exit Sub
                    Case 5
                        ' The Kirpich and Lag methods share the LagKirpich dialog.
                        Select Case TcMethod(Sc)
                            Case ExpressEnums.EnumTcMethod.MainMenu_FAA
                                SaveRow = Grid.Row
                                GetChannelData = True
                                FAA.ShowDialog()
                                FAA.Dispose()
                                MainMenu_Activated(Me, New EventArgs)
                                Exit Sub
                            Case ExpressEnums.EnumTcMethod.ExpressApp_TR55
                                GetChannelData = True
                                SaveRow = Grid.Row
                                TR55.ShowDialog()
                                TR55.Dispose()
                                MainMenu_Activated(Me, New EventArgs)
                                Exit Sub
                            Case ExpressEnums.EnumTcMethod.MainMenu_Kirpich
                                GetChannelData = True
                                SaveRow = Grid.Row
                                LagKirpich.ShowDialog()
                                LagKirpich.Dispose()
                                MainMenu_Activated(Me, New EventArgs)
                                Exit Sub
                            Case ExpressEnums.EnumTcMethod.ExpressApp_Lag
                                ' The Lag method needs a curve number strictly between 0 and 100,
                                ' so 0 and 100 themselves are rejected. On failure no dialog
                                ' opens, and focus moves to row 3, column 2 so the value can be
                                ' corrected.
                                If CN(Sc) <= 0 Or CN(Sc) >= 100 Then
                                    Msg = My.Resources.MainMenu_Valid_Curve_Number_is_required_for_Lag_Method
                                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                    Grid.Col = 2
                                    Grid.Row = 3
                                    Grid.Focus()
                                    Exit Sub
                                Else
                                    GetChannelData = True
                                    SaveRow = Grid.Row
                                    LagKirpich.ShowDialog()
                                    LagKirpich.Dispose()
                                    MainMenu_Activated(Me, New EventArgs)
                                End If
                        End Select
                End Select
        End Select
    End Sub
    Private Sub Grid_ClickEvent(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Grid.Click
        'to display tooltips
        Tips.Text = GetTips(CShort(Grid.Row))
        ' Places the tooltip above the progress bar, with a gap of a quarter of the bar's height.
        ' The value goes through twips and back to pixels. For example, with Top 400, Height 20
        ' and Tips.Height 30, the result is 400 - 5 - 30 = 365.
        Tips.Top = TwipsToPixelsY(PixelsToTwipsY(ProgressBar.Top) - PixelsToTwipsY(ProgressBar.Height) * 0.25 - PixelsToTwipsY(Tips.Height))
    End Sub

    Private Sub Grid_EnterCell(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Grid.EnterCell
        Dim i As Short

        ' Skipped while the page is being activated, so cell changes made during setup do not
        ' reset editing or pictures.
        If Activating Then Exit Sub

        'To display tooltips
        Tips.Text = GetTips(CShort(Grid.Row))
        ' Gives the same position as Grid_ClickEvent, computed directly in pixels.
        Tips.Top = ProgressBar.Top - ProgressBar.Height * 0.25 - Tips.Height

        Select Case Task
            Case CStr(2), CStr(3), CStr(4), CStr(5)
                ' For tasks 2 to 5, row 1 is read-only and every other row can be edited by
                ' keyboard or mouse.
                If Grid.Row = 1 Then
                    Grid.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDNone
                Else
                    Grid.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDKbdMouse
                End If
            Case Else
                Grid.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDKbdMouse
        End Select

        ' This check runs after the block above, so for weirs it overrides row 2. Row 2 can be
        ' edited only for rectangular, compound and V-notch weirs.
        If Task = 5 And Grid.Row = 2 Then
            Select Case WeirType(Sc)
                Case ExpressEnums.EnumWeirType.ExpressApp_Rectangular, ExpressEnums.EnumWeirType.ExpressApp_Compound, ExpressEnums.EnumWeirType.ExpressApp_V_Notch
                    Grid.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDKbdMouse
                Case Else
                    Grid.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDNone
            End Select
        End If

        'to display correct picture when Grid.Row changes
        Select Case Task
            Case CStr(3)
                ' For curb, grate and combination inlets, rows 4 and 8 to 13 show the picture at
                ' index 15 in place of the one at PictureIndex. The other rows show PictureIndex
                ' again.
                If (InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Curb Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Grate Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Combination) And ((Grid.Row >= 8 And Grid.Row <= 13) Or Grid.Row = 4) Then
                    Pic2(15).Left = (Pic1.Width - Pic2(15).Width) * 0.5
                    Pic2(15).Top = (Pic1.Height - Pic2(15).Height) * 0.5
                    Pic2(PictureIndex).Visible = System.Convert.ToBoolean(False)
                    ' Each picture is centred in Pic1 and stays hidden once the inlet has current
                    ' results.
                    Pic2(15).Visible = Not InCurrentCalc(Sc)
                Else
                    Pic2(PictureIndex).Left = (Pic1.Width - Pic2(PictureIndex).Width) * 0.5
                    Pic2(PictureIndex).Top = (Pic1.Height - Pic2(PictureIndex).Height) * 0.5
                    Pic2(15).Visible = System.Convert.ToBoolean(False)
                    Pic2(PictureIndex).Visible = Not InCurrentCalc(Sc)
                End If
            Case CStr(4)
                ' While PCBut is checked, the picture is left as it is.
                If PCBut.Checked = True Then Exit Sub
                Select Case HydType(Sc)
                    Case ExpressEnums.EnumHydType.ExpressApp_SCS
                        ' The SCS hydrograph type uses picture 18 and every other type uses 19.
                        ' That picture replaces PictureIndex only on row 10.
                        i = 18
                    Case Else
                        i = 19
                End Select
                If Grid.Row = 10 Then
                    Pic2(i).Left = (Pic1.Width - Pic2(i).Width) * 0.5
                    Pic2(i).Top = (Pic1.Height - Pic2(i).Height) * 0.5
                    Pic2(PictureIndex).Visible = System.Convert.ToBoolean(False)
                    Pic2(i).Visible = Not HydCurrentCalc(Sc)
                Else
                    Pic2(PictureIndex).Left = (Pic1.Width - Pic2(PictureIndex).Width) * 0.5
                    Pic2(PictureIndex).Top = (Pic1.Height - Pic2(PictureIndex).Height) * 0.5
                    Pic2(i).Visible = System.Convert.ToBoolean(False)
                    Pic2(PictureIndex).Visible = Not HydCurrentCalc(Sc)
                End If
        End Select
    End Sub

    Private Sub Grid_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Grid.Enter
        ' Like Grid_EnterCell, does nothing during activation. Otherwise it shows the tooltip for
        ' the current row when the grid gains focus.
        If Activating Then Exit Sub
        Tips.Text = GetTips(CShort(Grid.Row))
        Tips.Top = TwipsToPixelsY(PixelsToTwipsY(ProgressBar.Top) - PixelsToTwipsY(ProgressBar.Height) * 0.25 - PixelsToTwipsY(Tips.Height))
    End Sub

    Private Sub Grid_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Grid.Leave
        ' Clears the tooltip so that text for a grid row does not remain after focus leaves.
        Tips.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Copies the results of the clicked GridCR row into the slot that the plot routine for the
    ''' task reads, then redraws. Each task has its own row offset, and any negative index is
    ''' clamped to 0.
    ''' </summary>
    Private Sub GridCR_ClickEvent(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles GridCR.Click
        Dim J2 As Short
        Dim J As Integer
        Select Case Task
            Case CStr(1)
                J2 = 0
                ' Without current culvert results nothing is plotted.
                If CurrentCalc(Sc) = False Then Exit Sub
                'to display culvert calculation corresponding to the row selected in the data grid
                J2 = GridCR.RowSel - 2
                If J2 < 0 Then J2 = 0
                ' A row past NPoints does not exit. It only sets ErrorHGL and still calls
                ' PlotCulv.
                If J2 > NPoints Then
                    ErrorHGL = True
                Else
                    ' The values of point J2 are copied into the Sc entries of the section arrays
                    ' that PlotCulv draws.
                    QTop(Sc).EngValue = QT(J2).EngValue
                    QCH(Sc).EngValue = Q(J2).EngValue
                    HGDN(Sc).EngValue = HGD(J2).EngValue
                    HGUP(Sc).EngValue = HGU(J2).EngValue
                    HGJ(Sc).EngValue = HGE(J2).EngValue
                    HGJ1(Sc) = HJ1(J2)
                    HGJ2(Sc) = HJ2(J2)
                    VDN(Sc).EngValue = VelD(J2).EngValue
                    VUP(Sc).EngValue = VelU(J2).EngValue
                    DEPD(Sc) = DD(J2).EngValue
                    DEPU(Sc) = DU(J2).EngValue
                    EGD(Sc) = ED(J2)
                    EGU(Sc) = EU(J2)
                    EGJ(Sc) = EJ(J2)
                    HVJ1(Sc) = VHJ1(J2)
                    HVJ2(Sc) = VHJ2(J2)
                    Jump(Sc) = Jmp(J2)
                    InlControl(Sc) = InlCtl(J2)
                    InletControl(Sc) = InletCtl(J2)
                    JmpLoc(Sc) = JmpL(J2)
                    JmpLen(Sc) = JmpTh(J2)
                    ErrorHGL = NoHGL(J2)
                End If
                PlotCulv()
            Case CStr(2)
                J2 = 0
                ' Without current channel results, the channel is still plotted, but no row is
                ' copied.
                If ChCurrentCalc(Sc) = False Then
                    PlotChannel()
                    Exit Sub
                End If
                'to display channel calculations corresponding to the row selected in the data grid
                J2 = GridCR.RowSel - 1
                If J2 < 0 Then J2 = 0
                ' A row past ChNPoints exits without replotting.
                If J2 > ChNPoints Then Exit Sub
                ChQ(0) = ChQ(J2)
                ChDepth(0) = ChDepth(J2)
                ChArea(0) = ChArea(J2)
                ChVel(0) = ChVel(J2)
                ChWp(0) = ChWp(J2)
                ChYc(0) = ChYc(J2)
                ChTopWid(0) = ChTopWid(J2)
                ChEGL(0) = ChEGL(J2)
                PlotChannel()
            Case CStr(3)
                J2 = 0
                If InCurrentCalc(Sc) = False Then
                    PlotInlet()
                    Exit Sub
                End If
                'to display inlet on grade curves corresponding to the row selected in the data grid
                J2 = GridCR.RowSel - 2
                If J2 < 0 Then J2 = 0
                If J2 > InlNPoints Then Exit Sub
                InlQ(0).EngValue = InlQ(J2).EngValue
                InlQC(0).EngValue = InlQC(J2).EngValue
                InlQBY(0).EngValue = InlQBY(J2).EngValue
                InlISpread(0) = InlISpread(J2)
                InlIDepth(0).EngValue = InlIDepth(J2).EngValue
                InlGSpread(0).EngValue = InlGSpread(J2).EngValue
                InlGDepth(0) = InlGDepth(J2)
                InlBypDepth(0).EngValue = InlBypDepth(J2).EngValue
                InlBypSpread(0).EngValue = InlBypSpread(J2).EngValue
                InlGVel(0).EngValue = InlGVel(J2).EngValue
                InlEff(0) = InlEff(J2)
                PlotInlet()
            Case CStr(4)
                ' Both branches call PlotHyd, so the hydrograph plot does not depend on the row
                ' selected.
                If HydCurrentCalc(Sc) = False Then
                    PlotHyd()
                Else
                    'to display hydrographs corresponding to the row selected in the data grid
                    PlotHyd()
                End If
            Case CStr(5)
                J2 = 0
                If WeirCurrentCalc(Sc) = False Then
                    PlotWeir()
                    Exit Sub
                End If
                'to display rating curve corresponding to the row selected in the data grid
                J2 = GridCR.RowSel - 1
                If J2 < 0 Then J2 = 0
                ' J counts the consecutive entries from index 1 whose flow is not positive. For
                ' example, if WeirQ(1) and WeirQ(2) are 0 and WeirQ(3) is positive, J is 2, and
                ' RowSel 3 gives J2 = 2 + 2 = 4.
                If WeirQ.Length > 1 Then
                    J = 0
                    Do While WeirQ(J + 1).EngValue <= 0
                        J = J + 1
                    Loop
                    J2 = J2 + J
                End If
                If J2 > WeirNPoints Then Exit Sub
                ' The chosen point is copied into index 0 of each weir array, which PlotWeir draws
                ' as the selected point on the rating curve.
                WeirQ(0).EngValue = WeirQ(J2).EngValue
                WeirDepth(0).EngValue = WeirDepth(J2).EngValue
                WeirArea(0).EngValue = WeirArea(J2).EngValue
                WeirVel(0).EngValue = WeirVel(J2).EngValue
                WeirTopWid(0).EngValue = WeirTopWid(J2).EngValue
                WeirEGL(0).EngValue = WeirEGL(J2).EngValue
                PlotWeir()
        End Select
    End Sub

    Public Sub MNUExit_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MNUExit.Click
        ' Closing the form that hosts this user control ends the page together with its host
        ' window.
        Me.ParentForm.Close()
    End Sub

End Class
