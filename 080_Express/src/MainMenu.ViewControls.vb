' These handlers tie the main control's task tabs, section-type radio buttons, scroll bars, spin
' buttons and zoom buttons to shared view state, then redraw through the plot routine that matches
' Task. Task holds the active task as a string from "1" to "5", and every task dispatch compares
' against CStr of those numbers. The view window SX1, SX2, SY1 and SY2, with SY1 as the upper
' edge, is shared: scrolling and zooming rewrite it before replotting. Changing task or section
' type clears the zoom flags and RunButClicked, and a section change also empties that task's
' result arrays and marks the scenario's current calculation false before the grid, report and
' plot are rebuilt.
Option Strict Off
Option Explicit On
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Selecting all text on entry means typing replaces the whole name instead of inserting into
    ''' it.
    ''' </summary>
    Private Sub ScenarioName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScenarioName.Enter
        ScenarioName.SelectAll()
    End Sub

    Private Sub ScenarioName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScenarioName.Leave

        ' InStr returns 0 when no double quote is present. Otherwise the message is shown, focus
        ' returns to the box and the exit leaves the stored name unchanged.
        If InStr(ScenarioName.Text, """") > 0 Then
            Msg = My.Resources.MainMenu_Cannot_use_quotation_marks_in_names_
            MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
            ScenarioName.Focus()
            Exit Sub
        End If
        ' Only the name variable for the active task is updated. A Task value outside "1" to "5"
        ' stores nothing.
        Select Case Task
            Case CStr(1)
                CulvName = ScenarioName.Text
            Case CStr(2)
                ChannelName = ScenarioName.Text
            Case CStr(3)
                InletName = ScenarioName.Text
            Case CStr(4)
                HydName = ScenarioName.Text
            Case CStr(5)
                WeirName = ScenarioName.Text
        End Select
    End Sub

    ''' <summary>
    ''' Moves the horizontal window while keeping its width. Example: SX1 = 0, SX2 = 100,
    ''' InitialScrollSX2 = 100 and a scroll value of 20 give Dist 100, SX2 = 100 + 20 = 120 and SX1
    ''' = 20.
    ''' </summary>
    Private Sub SCROLLX_Change(ByVal newScrollValue As Integer)

        Dim Dist As Single

        ' A Change value of 1 suppresses both the window shift and the replot.
        If Change = 1 Then
            Exit Sub
        End If
        Dist = SX2 - SX1
        ' The offset is taken from InitialScrollSX2, not the current SX2, so a given scroll value
        ' always maps to the same position for a given width.
        SX2 = InitialScrollSX2 + (newScrollValue * 0.01 * Dist)
        SX1 = SX2 - Dist
        Select Case Task
            Case CStr(1)
                PlotCulv()
            Case CStr(2)
                PlotChannel()
            Case CStr(3)
                PlotInlet()
            Case CStr(4)
                PlotHyd()
            Case CStr(5)
                PlotWeir()
        End Select
    End Sub

    ''' <summary>
    ''' Vertical counterpart, with SY1 above SY2. A higher scroll value moves the window down.
    ''' Example: SY1 = 50, SY2 = 0, InitialScrollSY1 = 50 and value 10 give Distance 50, SY1 = 45
    ''' and SY2 = -5.
    ''' </summary>
    Private Sub SCROLLY_Change(ByVal newScrollValue As Integer)

        Dim Distance As Single

        If Change = 1 Then
            Exit Sub
        End If
        Distance = SY1 - SY2
        SY1 = InitialScrollSY1 - (newScrollValue * 0.01 * Distance)
        SY2 = SY1 - Distance
        Select Case Task
            Case CStr(1)
                PlotCulv()
            Case CStr(2)
                PlotChannel()
            Case CStr(3)
                PlotInlet()
            Case CStr(4)
                PlotHyd()
            Case CStr(5)
                PlotWeir()
        End Select
    End Sub

    Private Sub SectionBut_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RadioButton0.CheckedChanged, RadioButton5.CheckedChanged, RadioButton4.CheckedChanged, RadioButton3.CheckedChanged, RadioButton2.CheckedChanged, RadioButton1.CheckedChanged, RadioButton11.CheckedChanged, RadioButton6.CheckedChanged, RadioButton10.CheckedChanged, RadioButton7.CheckedChanged, RadioButton9.CheckedChanged, RadioButton8.CheckedChanged, RadioButton13.CheckedChanged, RadioButton12.CheckedChanged, RadioButton19.CheckedChanged, RadioButton18.CheckedChanged, RadioButton17.CheckedChanged, RadioButton16.CheckedChanged, RadioButton15.CheckedChanged, RadioButton14.CheckedChanged, RadioButton20.CheckedChanged
        ' A sender that is not in SectionBut gives -1 and is ignored.
        Dim Index As Short = Array.IndexOf(SectionBut, eventSender)
        If Index < 0 Then
            Exit Sub
        End If
        'The CheckChanged will be called when the Radio button becomes
        'unchecked - in this case do nothing
        If Not SectionBut(Index).Checked Then
            Exit Sub
        End If
        ' Activating is held True for the whole reset and cleared at the end.
        Activating = True
        ' Every section-type change unchecks and disables the diagram toggle.
        DiagBut.Checked = False
        DiagBut.Enabled = False
        ' Indexes 0 to 5 set channel shapes, 6 to 11 inlet types, 12, 20 and 13 hydrograph
        ' methods, and 14 to 19 weir types. Each sets the type for scenario Sc and a radio
        ' position that is later passed to RecoverVariables.
        Select Case Index
            Case 0
                ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Rectangular
                CHANNEL_RADIO = 0
            Case 1
                ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Triangular
                CHANNEL_RADIO = 1
            Case 2
                ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Trapezoidal
                CHANNEL_RADIO = 2
            Case 3
                ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Gutter
                CHANNEL_RADIO = 3
            Case 4
                ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Circular
                CHANNEL_RADIO = 4
            Case 5
                ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_User_defined
                CHANNEL_RADIO = 5
            Case 6
                InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Curb
                INLET_RADIO = 0
            Case 7
                InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Grate
                INLET_RADIO = 1
            Case 8
                InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Combination
                INLET_RADIO = 2
            Case 9
                InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Curb
                INLET_RADIO = 3
            Case 10
                InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Grate
                INLET_RADIO = 4
            Case 11
                InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Slotted
                INLET_RADIO = 5
            Case 12
                HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_Rational
                HYD_RADIO = 0
            ' Index 20 is out of sequence: it gives hydrograph radio position 1, which sits
            ' between indexes 12 and 13.
            Case 20
                HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_Mod_Rational
                HYD_RADIO = 1
            Case 13
                HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_SCS
                HYD_RADIO = 2
            Case 14
                WeirType(Sc) = ExpressEnums.EnumWeirType.ExpressApp_Rectangular
                WEIR_RADIO = 0
            Case 15
                WeirType(Sc) = ExpressEnums.EnumWeirType.ExpressApp_Compound
                WEIR_RADIO = 1
            ' The circular, trapezoidal and proportional weir choices also force a sharp crest.
            ' Rectangular, compound and V-notch leave WeirCrest as it was.
            Case 16
                WeirType(Sc) = ExpressEnums.EnumWeirType.ExpressApp_Circular
                WeirCrest(Sc) = ExpressEnums.EnumWeirCrest.ExpressApp_Sharp
                WEIR_RADIO = 2
            Case 17
                WeirType(Sc) = ExpressEnums.EnumWeirType.ExpressApp_V_Notch
                WEIR_RADIO = 3
            Case 18
                WeirType(Sc) = ExpressEnums.EnumWeirType.ExpressApp_Trapezoidal
                WeirCrest(Sc) = ExpressEnums.EnumWeirCrest.ExpressApp_Sharp
                WEIR_RADIO = 4
            Case 19
                WeirType(Sc) = ExpressEnums.EnumWeirType.ExpressApp_Proportional
                WeirCrest(Sc) = ExpressEnums.EnumWeirCrest.ExpressApp_Sharp
                WEIR_RADIO = 5
        End Select

        ' Clearing both zoom flags lets the replot below use the task's own window rather than a
        ' zoomed one.
        ImZoomed = False
        ZoomOn = False

        ' For Task "1", or when no task matches, only the type, radio and flag changes above take
        ' effect.
        If Task = CStr(2) Then
            ' RecoverVariables runs with the newly chosen radio position before ChannelGridSet
            ' builds the grid.
            RecoverVariables((Task), CHANNEL_RADIO)
            ChannelGridSet()
            ' With a count of 0, each ReDim leaves a single element at index 0, discarding results
            ' computed for the previous section type.
            ChNPoints = 0
            ReDim ChQ(ChNPoints) : ReDim ChDepth(ChNPoints) : ReDim ChArea(ChNPoints) : ReDim ChVel(ChNPoints)
            ReDim ChWp(ChNPoints) : ReDim ChYc(ChNPoints) : ReDim ChTopWid(ChNPoints) : ReDim ChEGL(ChNPoints)

            'UPGRADE_WARNING: Couldn't resolve default property of object ChCurrentCalc(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            ChCurrentCalc(Sc) = False
            ChannelReport()
            ' The profile view is selected before plotting. The hydrograph branch below does not
            ' set it.
            ProfBut.Checked = True
            PlotChannel()
        ElseIf Task = CStr(3) Then
            RecoverVariables((Task), INLET_RADIO)
            InletGridSet()
            'UPGRADE_WARNING: Couldn't resolve default property of object InCurrentCalc(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            InCurrentCalc(Sc) = False
            InlNPoints = 0
            ReDim InlQ(InlNPoints) : ReDim InlQC(InlNPoints) : ReDim InlQBY(InlNPoints) : ReDim InlISpread(InlNPoints)
            ReDim InlIDepth(InlNPoints) : ReDim InlGSpread(InlNPoints) : ReDim InlGDepth(InlNPoints)
            ReDim InlGVel(InlNPoints) : ReDim InlEff(InlNPoints)
            InletReport()
            ProfBut.Checked = True
            PlotInlet()
        ElseIf Task = CStr(4) Then
            RecoverVariables((Task), HYD_RADIO)
            HydNPoints = 0
            'UPGRADE_WARNING: Couldn't resolve default property of object HydCurrentCalc(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            HydCurrentCalc(Sc) = False
            ' In this branch the arrays are resized before HydGridSet runs, whereas the channel,
            ' inlet and weir branches build their grid first.
            ReDim Hyd(HydNPoints) : ReDim VOLIn(HydNPoints) : ReDim HOut(HydNPoints) : ReDim VOLOut(HydNPoints) : ReDim ReqStor(HydNPoints)

            HydGridSet()
            HydReport()
            PlotHyd()
        ElseIf Task = CStr(5) Then
            RecoverVariables((Task), WEIR_RADIO)
            WeirGridSet()
            WeirNPoints = 0
            ReDim WeirQ(WeirNPoints) : ReDim WeirDepth(WeirNPoints) : ReDim WeirTopWid(WeirNPoints)
            ReDim WeirArea(WeirNPoints) : ReDim WeirVel(WeirNPoints) : ReDim WeirEGL(WeirNPoints)
            'UPGRADE_WARNING: Couldn't resolve default property of object WeirCurrentCalc(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            WeirCurrentCalc(Sc) = False
            WeirReport()
            ProfBut.Checked = True
            PlotWeir()
        End If
        ' Both flags are cleared only on this path. The early exits above leave them as they were.
        RunButClicked = False
        Activating = False
    End Sub

    ''' <summary>
    ''' The spin handlers act only when InCurrentCalc(Sc) is true, and they always replot the inlet
    ''' view. In 3D mode this multiplies YScaleFactor by 1.1. The limit is tested before
    ''' multiplying, so 3.9 becomes 4.29 before the beep starts. Otherwise PFactorY drops by 0.01 to
    ''' a floor of 0.25.
    ''' </summary>
    Private Sub SPINSCALE_SpinDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SPINSCALEDOWN.Click
        If Not InCurrentCalc(Sc) Then
            Exit Sub
        End If
        If ThreeDBut.Checked Then
            If YScaleFactor >= 4 Or ImZoomed Then
                Beep()
            Else
                YScaleFactor = YScaleFactor * 1.1
                PlotInlet()
            End If
        ElseIf PFactorY <= 0.25 Then
            Beep()
        Else
            PFactorY = PFactorY - 0.01
            PlotInlet()
        End If
        ' REDO is enabled after any click that passes the first check, including clicks that only
        ' beep.
        REDO.Enabled = True
    End Sub

    ''' <summary>
    ''' The opposite direction: in 3D mode YScaleFactor shrinks by a factor of 0.9 while it is above
    ''' 0.1; otherwise PFactorY grows by 0.01 until it reaches 1.
    ''' </summary>
    Private Sub SPINSCALE_SpinUp(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SPINSCALEUP.Click
        If Not InCurrentCalc(Sc) Then
            Exit Sub
        End If
        If ThreeDBut.Checked Then
            If YScaleFactor <= 0.1 Or ImZoomed Then
                Beep()
            Else
                YScaleFactor = YScaleFactor * 0.9
                PlotInlet()
            End If
        ElseIf PFactorY >= 1 Then
            Beep()
        Else
            PFactorY = PFactorY + 0.01
            PlotInlet()
        End If
        REDO.Enabled = True
    End Sub

    ''' <summary>
    ''' Horizontal counterpart of the vertical spin-down, acting on XScaleFactor and PFactorX with
    ''' the same limits.
    ''' </summary>
    Private Sub SPINX_SpinDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SPINXLEFT.Click
        If Not InCurrentCalc(Sc) Then
            Exit Sub
        End If
        If ThreeDBut.Checked Then
            If XScaleFactor >= 4 Or ImZoomed Then
                Beep()
            Else
                XScaleFactor = XScaleFactor * 1.1
                PlotInlet()
            End If
        ElseIf PFactorX <= 0.25 Then
            Beep()
        Else
            PFactorX = PFactorX - 0.01
            PlotInlet()
        End If
        REDO.Enabled = True
    End Sub

    ''' <summary>
    ''' Horizontal spin-up. Its PFactorX ceiling is 0.95, while the vertical ceiling is 1.
    ''' </summary>
    Private Sub SPINX_SpinUp(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SPINXRIGHT.Click
        If Not InCurrentCalc(Sc) Then
            Exit Sub
        End If
        If ThreeDBut.Checked Then
            If XScaleFactor <= 0.1 Or ImZoomed Then
                Beep()
            Else
                XScaleFactor = XScaleFactor * 0.9
                PlotInlet()
            End If
        ElseIf PFactorX >= 0.95 Then
            Beep()
        Else
            PFactorX = PFactorX + 0.01
            PlotInlet()
        End If
        REDO.Enabled = True
    End Sub

    Private Sub TaskBut_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TaskBut0.Click, TaskBut1.Click, TaskBut2.Click, TaskBut3.Click, TaskBut4.Click
        Dim Index As Short = Array.IndexOf(TaskBut, eventSender)
        ' PreTabIndex remembers the last tab handled, so clicking the active tab again does
        ' nothing.
        If PreTabIndex = Index Then
            Exit Sub
        End If
        ' A sender that is not in TaskBut gives -1, which leaves Task unchanged, although
        ' PreTabIndex still becomes -1.
        Select Case Index
            Case 0
                Task = CStr(1)
            Case 1
                Task = CStr(2)
            Case 2
                Task = CStr(3)
            Case 3
                Task = CStr(4)
            Case 4
                Task = CStr(5)
        End Select
        ImZoomed = False
        ZoomOn = False
        RunButClicked = False
        PreTabIndex = Index
        ' Re-running MainMenu_Activated rebuilds the control for the newly selected task.
        MainMenu_Activated(Me, New System.EventArgs())
    End Sub

    Public Function GetPrintText(ByRef GridText As Object) As String
        ' Grid text for which HHVal gives zero or less is replaced by the unnecessary-input
        ' resource text. Any other value is returned as its string form.
        If HHVal(CStr(GridText)) <= 0 Then
            GetPrintText = My.Resources.ExpressApp_Unnecessay_Input
        Else
            GetPrintText = CStr(GridText)
        End If
    End Function

    Private Sub SCROLLX_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles SCROLLX.Scroll
        ' Only EndScroll is forwarded, so the window moves and replots once when the thumb is
        ' released rather than at each intermediate step.
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.EndScroll
                SCROLLX_Change(eventArgs.NewValue)
        End Select
    End Sub


    Private Sub SCROLLY_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles SCROLLY.Scroll
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.EndScroll
                SCROLLY_Change(eventArgs.NewValue)
        End Select
    End Sub

    Private Sub TwoStateImageButton_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles RadioButton0.MouseMove, RadioButton5.MouseMove, RadioButton4.MouseMove, RadioButton3.MouseMove, RadioButton2.MouseMove, RadioButton1.MouseMove, RadioButton11.MouseMove, RadioButton6.MouseMove, RadioButton10.MouseMove, RadioButton7.MouseMove, RadioButton9.MouseMove, RadioButton8.MouseMove, RadioButton13.MouseMove, RadioButton12.MouseMove, RadioButton19.MouseMove, RadioButton18.MouseMove, RadioButton17.MouseMove, RadioButton16.MouseMove, RadioButton15.MouseMove, RadioButton14.MouseMove, RadioButton20.MouseMove
        ' With Option Strict Off, ImageIndex is resolved late on the sender. Image 1 is shown
        ' while hovering and image 0 after leaving.
        sender.ImageIndex = 1
    End Sub

    Private Sub TwoStateImageButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton0.MouseLeave, RadioButton5.MouseLeave, RadioButton4.MouseLeave, RadioButton3.MouseLeave, RadioButton2.MouseLeave, RadioButton1.MouseLeave, RadioButton11.MouseLeave, RadioButton6.MouseLeave, RadioButton10.MouseLeave, RadioButton7.MouseLeave, RadioButton9.MouseLeave, RadioButton8.MouseLeave, RadioButton13.MouseLeave, RadioButton12.MouseLeave, RadioButton19.MouseLeave, RadioButton18.MouseLeave, RadioButton17.MouseLeave, RadioButton16.MouseLeave, RadioButton15.MouseLeave, RadioButton14.MouseLeave, RadioButton20.MouseLeave
        sender.ImageIndex = 0
    End Sub

    Private Sub TaskBut_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TaskBut0.MouseMove, TaskBut1.MouseMove, TaskBut2.MouseMove, TaskBut3.MouseMove, TaskBut4.MouseMove
        ' A checked task button keeps image 2 from TaskBut_CheckedChanged, so hovering and leaving
        ' do not change it.
        If sender.Checked Then Exit Sub
        sender.ImageIndex = 1
    End Sub

    Private Sub TaskBut_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskBut0.MouseLeave, TaskBut1.MouseLeave, TaskBut2.MouseLeave, TaskBut3.MouseLeave, TaskBut4.MouseLeave
        If sender.checked Then Exit Sub
        sender.ImageIndex = 0
    End Sub

    Private Sub TaskBut_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskBut0.CheckedChanged, TaskBut1.CheckedChanged, TaskBut2.CheckedChanged, TaskBut3.CheckedChanged, TaskBut4.CheckedChanged
        If sender.checked Then
            sender.ImageIndex = 2
        Else
            sender.ImageIndex = 0
        End If
    End Sub

    Private Sub DiagBut_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiagBut.CheckedChanged
        ' The caption switches to the plot label while diagram mode is on, and back to the diagram
        ' label when it is off.
        If sender.checked Then
            sender.Text = My.Resources.MainMenu_Plot
        Else
            sender.Text = My.Resources.MainMenu_Diag_
        End If
    End Sub

    ''' <summary>
    ''' This handler is shared with EGLBUT, so both buttons show image 1 while checked.
    ''' </summary>
    Private Sub ThreeDBut_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ThreeDBut.CheckedChanged, EGLBUT.CheckedChanged
        If sender.checked Then
            sender.ImageIndex = 1
        Else
            sender.ImageIndex = 0
        End If
    End Sub

    Private Sub ThreeDBut_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ThreeDBut.Click
        ImZoomed = False ' to permit Scaling
        ZoomOn = False
        SetScroll()
        ' Resetting PFactorX and PFactorY to 0 puts them below the 0.25 floor tested by the
        ' spin-down handlers, so until they pass it only spin-up changes them.
        PFactorX = 0
        PFactorY = 0
        PlotInlet()
    End Sub

    Private Sub VolBut_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VolBut.Click
        ' VolumeOn copies the button state before the hydrograph replot reads it.
        VolumeOn = VolBut.Checked
        PlotHyd()
    End Sub
    Private Sub ZOOMBUT_ClickEvent(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ZOOMBUT.Click
        If ZoomOn Then
            ' When the click arguments are not MouseEventArgs, Pic1_MouseUp receives an empty
            ' event with no button at 0,0.
            Pic1_MouseUp(eventSender, If(TryCast(eventArgs, MouseEventArgs), New MouseEventArgs(MouseButtons.None, 0, 0, 0, 0)))
            Cursor = System.Windows.Forms.Cursors.Default
        Else
            'Start zooming
            ZoomOn = True
            Cursor = System.Windows.Forms.Cursors.SizeAll
            ' Starting a zoom keeps the current image and allocates two buffers the size of Pic1.
            oldImage = Pic1.Image
            ImaBuf1 = New Bitmap(CInt(Pic1.Width), CInt(Pic1.Height))
            ImaBuf2 = New Bitmap(CInt(Pic1.Width), CInt(Pic1.Height))
        End If
        ' ImZoomed is copied after Pic1_MouseUp runs, so it reflects whatever ZoomOn holds
        ' afterwards.
        ImZoomed = ZoomOn
    End Sub

    Private Sub ZOOMOUTBUT_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ZOOMOUTBUT.Click
        ' Each side grows by 10% of the current extent. Example: SX1 = 0 and SX2 = 100 give ZX1 =
        ' -10 and ZX2 = 110, a width of 120.
        ZX1 = SX1 - 0.1 * (SX2 - SX1)
        ZY1 = SY1 + 0.1 * (SY1 - SY2)
        ZX2 = SX2 + 0.1 * (SX2 - SX1)
        ZY2 = SY2 - 0.1 * (SY1 - SY2)
        ' These caps stop zooming out indefinitely. When the new extent exceeds the cap for the
        ' view and task, the click beeps and the window is left unchanged.
        If ProfBut.Checked Then
            Select Case Task
                Case CStr(1), CStr(2)
                    If Math.Abs(ZY1 - ZY2) > 1.5 * PADX Then
                        Beep()
                        Exit Sub
                    End If
                Case CStr(3)
                    If Math.Abs(ZX2 - ZX1) > 1000 Or Math.Abs(ZY1 - ZY2) > 100 Then
                        Beep()
                        Exit Sub
                    End If
                Case CStr(4), CStr(5)
                    If Math.Abs(ZX1 - ZX2) > 1.5 * PADX Then
                        Beep()
                        Exit Sub
                    End If
            End Select
        Else
            If (Math.Abs(ZX2 - ZX1) > 1.5 * PADX) Or (Math.Abs(ZY1 - ZY2) > 2 * (YMAXV - YMINV)) Then
                Beep()
                Exit Sub
            End If
        End If
        ' ZoomOn is held true only while the task replots, and is cleared afterwards.
        ZoomOn = True
        SX1 = ZX1 : SY1 = ZY1 : SX2 = ZX2 : SY2 = ZY2
        SetScroll()
        Select Case Task
            Case CStr(1)
                PlotCulv()
            Case CStr(2)
                PlotChannel()
            Case CStr(3)
                PlotInlet()
            Case CStr(4)
                PlotHyd()
            Case CStr(5)
                PlotWeir()
        End Select

        ZoomOn = False : Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub MainMenu_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        Dim MySize As Size = Size

        ' A zero width or height skips the call. Any other resize re-runs MainMenu_Activated.
        If MySize.Width = 0 Or Size.Height = 0 Then
            Exit Sub
        End If

        MainMenu_Activated(Me, New System.EventArgs())

    End Sub
End Class
