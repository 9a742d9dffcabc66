' Lays out the main menu each time it is activated, fitting the shared controls to whichever of
' five calculation tasks Task selects, then refreshing that task's report and drawing. If a print
' has just run, only the caption is updated, the flag is cleared and the layout is left as it was.
' For each task the code builds a left column (panel grid, Grid, Run and Clear buttons, progress
' bar, tips) and a right column (Panel, the drawing area Pic1 with its scroll bars, GridCR and a
' toolbar packed right to left). Each position is derived from controls placed before it, so the
' order of the statements matters. Sizes are converted from pixels to twips through the VB6
' compatibility helpers, scaled, and converted back. The Activating flag, the per-task
' current-calc arrays and the per-task name fields are the state it shares with the rest of the
' class.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl
#Region "Events"
    Private Sub MainMenu_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' Title is applied before the print check, so the caption is refreshed even when the rest
        ' of the layout is skipped.
        Me.Text = String.Format(My.Resources.MainMenu_Hydraflow_Express_Extension_for_AutoCAD_Civil_3D_____0_, Title)

        ' A print leaves ImPrinting set, and the first activation after it only clears the flag
        ' and returns, keeping the current layout and drawing; the next activation runs the full
        ' layout again.
        If ImPrinting = True Then
            ImPrinting = False
            Exit Sub
        End If

        ' Activating is True only while this handler lays out controls. It is set after the
        ' early exit and cleared again just before the final focus call.
        Activating = True

        ' Tips is blanked for every task, but only the culvert case fills it again, from the tip
        ' for the first grid row.
        Tips.Text = String.Empty

        'Has to do with resizing the window so that all the buttons are still there
        Pic1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(Grid.Left) - VB6.PixelsToTwipsX(Grid.Width) * 1.05 - 1.5 * VB6.PixelsToTwipsX(SCROLLY.Width))
        ' Panel spans the drawing area plus the vertical scroll bar, so its right edge lines up
        ' with SCROLLY's. Example in pixels: form 1600, Grid.Left 10, Grid.Width 500, SCROLLY 17
        ' gives Pic1 1600 - 10 - 525 - 25.5 = 1039.5 and Panel about 1056. These two lines use
        ' Grid as it was before this activation, and each case below repeats them once Grid is
        ' placed.
        Panel.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Width) + VB6.PixelsToTwipsX(SCROLLY.Width))
        ' The height comes from Pic1Ht and not from the form, so only the width of the drawing
        ' area follows the window.
        Pic1.Height = VB6.TwipsToPixelsY(Pic1Ht)
        ' DiagBut is reset to unchecked and disabled on every activation, and nothing in this
        ' handler enables it again.
        DiagBut.Checked = False
        DiagBut.Enabled = False

        ' Both unit items mirror the same IsSI flag, so exactly one of them is checked.
        USCustomaryToolStripMenuItem.Checked = Not UnitConvertersManager.IsSI
        SIToolStripMenuItem.Checked = UnitConvertersManager.IsSI

        ' Loop index over the runs of SectionBut laid out in the channel, inlet and weir cases.
        Dim i As Short
        ' Every case follows the same sequence: set grid editing, record RunButClicked for the
        ' task, show only that task's panel grid, size Grid and the section buttons, call the
        ' task's grid setup, re-fit the drawing area and toolbar, then set the name, report and
        ' plot. A Task outside 1 to 5 matches no case, and only the Tips placement after the block
        ' runs.
        Select Case Task
            Case 1
                'Culvert
                Grid.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDKbdMouse
                ' Whether Run was clicked is stored in this task's flag array at index Sc; each
                ' case does the same with its own array.
                If RunButClicked = True Then
                    CurrentCalc(Sc) = True
                Else
                    CurrentCalc(Sc) = False
                End If


                ' Culvert has no panel grid of its own, so all four are hidden, it is the only
                ' task that lets Grid be edited by keyboard and mouse, and Grid sits directly
                ' under the task buttons.
                ChPanelGrid.Visible = False
                InlPanelGrid.Visible = False
                HydPanelGrid.Visible = False
                WeirPanelGrid.Visible = False

                ' Grid takes 27.8% of the primary screen's width, not the form's, so its width
                ' does not follow window resizing; on a 1920-pixel screen that is about 534
                ' pixels.
                Grid.Width = VB6.TwipsToPixelsX(0.278 * VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width))
                Grid.Left = TaskBut(0).Left
                ' Grid's top is 1.25 task-button heights below the top of TaskBut(0), leaving a
                ' gap of a quarter of that height.
                Grid.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(TaskBut(0).Top) + VB6.PixelsToTwipsY(TaskBut(0).Height) * 1.25)
                Panel.Top = Grid.Top
                ' Panel starts 5% of Grid's width to the right of Grid, so Grid's left and width
                ' must be set before this line.
                Panel.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Grid.Left) + VB6.PixelsToTwipsX(Grid.Width) * 1.05)
                ' Pic1 goes under Panel with a gap of 10% of Panel's height; for a 40-pixel Panel
                ' at top 50 that puts Pic1 at 94.
                Pic1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Panel.Top) + VB6.PixelsToTwipsY(Panel.Height) * 1.1)
                Pic1.Left = Panel.Left

                ' Grid setup runs after Grid, Panel and Pic1 are placed and before the widths
                ' below are recomputed from Grid's final left and width.
                CulvGridSet()

                'Increase width of drawing and scroll bars.
                Pic1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(Grid.Left) - VB6.PixelsToTwipsX(Grid.Width) * 1.05 - 1.5 * VB6.PixelsToTwipsX(SCROLLY.Width))
                Panel.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Width) + VB6.PixelsToTwipsX(SCROLLY.Width))

                ' The vertical scroll bar hugs Pic1's right edge with the same top and height, and
                ' the horizontal one sits directly under Pic1 with the same width.
                SCROLLY.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Left) + VB6.PixelsToTwipsX(Pic1.Width))
                SCROLLY.Top = Pic1.Top
                SCROLLY.Height = Pic1.Height

                SCROLLX.Left = Pic1.Left
                SCROLLX.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Pic1.Top) + VB6.PixelsToTwipsY(Pic1.Height))
                SCROLLX.Width = Pic1.Width

                ' REDRAW's left is taken from Panel.Width rather than Panel.Left, so it is
                ' measured from zero and ends a tenth of its own width short of that width.
                REDRAW.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Panel.Width) - VB6.PixelsToTwipsX(REDRAW.Width) * 1.1)

                ' Run and Clear each get Grid.Width / 2.75, about 36% of it, which leaves a gap
                ' between them; for a 534-pixel grid each is about 194 pixels.
                RunBut.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Grid.Width) / 2.75)
                ' Both buttons sit under Grid with a gap of 30% of RunBut's height; RunBut is
                ' aligned to Grid's right edge and ClearBut to its left edge.
                RunBut.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Grid.Top) + VB6.PixelsToTwipsY(Grid.Height) + VB6.PixelsToTwipsY(RunBut.Height) * 0.3)
                RunBut.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Grid.Left) + VB6.PixelsToTwipsX(Grid.Width) - VB6.PixelsToTwipsX(RunBut.Width))

                ClearBut.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Grid.Top) + VB6.PixelsToTwipsY(Grid.Height) + VB6.PixelsToTwipsY(RunBut.Height) * 0.3)
                ClearBut.Left = Grid.Left
                ClearBut.Width = RunBut.Width

                GridCR.Left = Pic1.Left
                ' GridCR goes under Pic1 with a gap of half a RunBut height, and it spans Pic1
                ' plus the vertical scroll bar.
                GridCR.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Pic1.Top) + VB6.PixelsToTwipsY(Pic1.Height) + VB6.PixelsToTwipsY(RunBut.Height) * 0.5)
                GridCR.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Width) + VB6.PixelsToTwipsX(SCROLLY.Width))
                ' Height is 80% of the distance from Pic1's bottom to the form's bottom; with
                ' those at 600 and 900 it is 240 pixels.
                GridCR.Height = (Me.Bottom - Pic1.Bottom) * 0.8

                ' Toolbar buttons are packed right to left, each one placed 5% of a button width
                ' to the left of the one before, so these lines must run in this order. ZOOMBUT's
                ' offset uses ZOOMOUTBUT's width.
                ZOOMOUTBUT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(REDRAW.Left) - VB6.PixelsToTwipsX(ZOOMOUTBUT.Width) * 1.05)
                ZOOMBUT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ZOOMOUTBUT.Left) - VB6.PixelsToTwipsX(ZOOMOUTBUT.Width) * 1.05)
                EGLBUT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ZOOMBUT.Left) - VB6.PixelsToTwipsX(EGLBUT.Width) * 1.05)
                OutlineBut.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(EGLBUT.Left) - VB6.PixelsToTwipsX(OutlineBut.Width) * 1.05)
                ' The redo, spin and 3D buttons are made visible only by the inlet case, so
                ' culvert hides them, hides VolBut, and shows EGLBUT and OutlineBut.
                REDO.Visible = False
                SPINXLEFT.Visible = False
                SPINXRIGHT.Visible = False
                SPINSCALEUP.Visible = False
                SPINSCALEDOWN.Visible = False
                ThreeDBut.Visible = False
                VolBut.Visible = False
                EGLBUT.Visible = True
                OutlineBut.Visible = True
                ' ScenarioName starts 20% of DiagBut's width past DiagBut and stops half a button
                ' width before OutlineBut, the leftmost visible toolbar button; with DiagBut at
                ' 400 and 100 wide it starts at 520.
                ScenarioName.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(DiagBut.Left) + VB6.PixelsToTwipsX(DiagBut.Width) * 1.2)
                ScenarioName.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(OutlineBut.Left) - 0.5 * VB6.PixelsToTwipsX(OutlineBut.Width) - VB6.PixelsToTwipsX(ScenarioName.Left))

                ProgressBar.Left = Grid.Left
                ' ProgressBar's bottom edge is aligned with GridCR's bottom, and it takes Grid's
                ' left and width.
                ProgressBar.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(GridCR.Top) + VB6.PixelsToTwipsY(GridCR.Height) - VB6.PixelsToTwipsY(ProgressBar.Height))
                ProgressBar.Width = Grid.Width

                ' Sc is reset to 1 when it is zero, negative or greater than Max, before the
                ' report and plot use it.
                If Sc <= 0 Or Sc > Max Then Sc = 1

                ' An empty name is replaced by the default resource text and written back to
                ' CulvName, so the next activation finds it already set.
                If CulvName = String.Empty Then CulvName = My.Resources.MainMenu__Name_
                ScenarioName.Text = CulvName
                ' Report and plot run only after every control has its final position and size.
                CulvReport()
                PlotCulv()

                'Set the focus on the Grid for this task
                Grid.Focus()

                'We use this so that we always start with the first cell selected
                Grid.Focus()
                ' Row 1 is the first row below the fixed row, so the tip shown is for the first
                ' input. Tips is positioned above ProgressBar here and again after the Select
                ' block.
                Grid.Row = 1
                Tips.Text = GetTips(CShort(Grid.Row))
                Tips.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(ProgressBar.Top) - VB6.PixelsToTwipsY(ProgressBar.Height) * 0.25 - VB6.PixelsToTwipsY(Tips.Height))
            Case 2
                'CHANNEL
                Grid.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDNone

                If RunButClicked = True Then
                    ChCurrentCalc(Sc) = True
                Else
                    ChCurrentCalc(Sc) = False
                End If

                ' Only ChPanelGrid is shown, in the spot the culvert case gives Grid. This case
                ' sets Grid.Left but not Grid.Top.
                ChPanelGrid.Visible = True
                InlPanelGrid.Visible = False
                HydPanelGrid.Visible = False
                WeirPanelGrid.Visible = False

                ChPanelGrid.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(TaskBut(0).Top) + VB6.PixelsToTwipsY(TaskBut(0).Height) * 1.25)
                Grid.Width = VB6.TwipsToPixelsX(0.278 * VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width))

                ChPanelGrid.Width = Grid.Width
                ChPanelGrid.Left = TaskBut(0).Left
                ' SectionBut 0 to 5 form two rows of three, each 33% of the panel width less 30
                ' twips; a 534-pixel panel is 8010 twips at 96 DPI, giving 2613 twips, about 174
                ' pixels.
                For i = 0 To 5
                    SectionBut(i).Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ChPanelGrid.Width) * 0.33 - 30)
                Next i
                ' Buttons 0 and 3 start each row 30 twips in, and every later button starts 30
                ' twips past the right edge of the one before it, so 1 and 4 must be placed before
                ' 2 and 5.
                SectionBut(0).Left = VB6.TwipsToPixelsX(30)
                SectionBut(3).Left = VB6.TwipsToPixelsX(30)
                SectionBut(1).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SectionBut(0).Left) + VB6.PixelsToTwipsX(SectionBut(0).Width) + 30)
                SectionBut(4).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SectionBut(3).Left) + VB6.PixelsToTwipsX(SectionBut(3).Width) + 30)
                SectionBut(2).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SectionBut(1).Left) + VB6.PixelsToTwipsX(SectionBut(1).Width) + 30)
                SectionBut(5).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SectionBut(4).Left) + VB6.PixelsToTwipsX(SectionBut(4).Width) + 30)

                Grid.Left = ChPanelGrid.Left
                Panel.Top = ChPanelGrid.Top
                Panel.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Grid.Left) + VB6.PixelsToTwipsX(Grid.Width) * 1.05)
                Pic1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Panel.Top) + VB6.PixelsToTwipsY(Panel.Height) * 1.1)
                Pic1.Left = Panel.Left

                ' Channel grid setup runs at the same point as in the culvert case, and the
                ' drawing widths below are recomputed after it.
                ChannelGridSet()

                'Increase width of drawing and scroll bars.
                Pic1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(Grid.Left) - VB6.PixelsToTwipsX(Grid.Width) * 1.05 - 1.5 * VB6.PixelsToTwipsX(SCROLLY.Width))
                Panel.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Width) + VB6.PixelsToTwipsX(SCROLLY.Width))

                SCROLLY.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Left) + VB6.PixelsToTwipsX(Pic1.Width))
                SCROLLY.Top = Pic1.Top
                SCROLLY.Height = Pic1.Height

                SCROLLX.Left = Pic1.Left
                SCROLLX.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Pic1.Top) + VB6.PixelsToTwipsY(Pic1.Height))
                SCROLLX.Width = Pic1.Width

                REDRAW.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Panel.Width) - VB6.PixelsToTwipsX(REDRAW.Width) * 1.1)

                RunBut.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Grid.Width) / 2.75)
                RunBut.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Grid.Top) + VB6.PixelsToTwipsY(Grid.Height) + VB6.PixelsToTwipsY(RunBut.Height) * 0.3)
                RunBut.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Grid.Left) + VB6.PixelsToTwipsX(Grid.Width) - VB6.PixelsToTwipsX(RunBut.Width))

                ClearBut.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Grid.Top) + VB6.PixelsToTwipsY(Grid.Height) + VB6.PixelsToTwipsY(RunBut.Height) * 0.3)
                ClearBut.Left = Grid.Left
                ClearBut.Width = RunBut.Width

                GridCR.Left = Pic1.Left
                GridCR.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Pic1.Top) + VB6.PixelsToTwipsY(Pic1.Height) + VB6.PixelsToTwipsY(RunBut.Height) * 0.5)
                GridCR.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Width) + VB6.PixelsToTwipsX(SCROLLY.Width))
                GridCR.Height = (Me.Bottom - Pic1.Bottom) * 0.8

                ' Same right-to-left toolbar chain as the culvert case, ending at OutlineBut,
                ' which bounds ScenarioName.
                ZOOMOUTBUT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(REDRAW.Left) - VB6.PixelsToTwipsX(ZOOMOUTBUT.Width) * 1.05)
                ZOOMBUT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ZOOMOUTBUT.Left) - VB6.PixelsToTwipsX(ZOOMOUTBUT.Width) * 1.05)
                EGLBUT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ZOOMBUT.Left) - VB6.PixelsToTwipsX(EGLBUT.Width) * 1.05)
                OutlineBut.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(EGLBUT.Left) - VB6.PixelsToTwipsX(OutlineBut.Width) * 1.05)
                VolBut.Visible = False
                ScenarioName.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(DiagBut.Left) + VB6.PixelsToTwipsX(DiagBut.Width) * 1.2)
                ScenarioName.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(OutlineBut.Left) - 0.5 * VB6.PixelsToTwipsX(OutlineBut.Width) - VB6.PixelsToTwipsX(ScenarioName.Left))

                REDO.Visible = False
                SPINXLEFT.Visible = False
                SPINXRIGHT.Visible = False
                SPINSCALEUP.Visible = False
                SPINSCALEDOWN.Visible = False
                ThreeDBut.Visible = False
                EGLBUT.Visible = True
                OutlineBut.Visible = True

                ProgressBar.Left = Grid.Left
                ProgressBar.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(GridCR.Top) + VB6.PixelsToTwipsY(GridCR.Height) - VB6.PixelsToTwipsY(ProgressBar.Height))
                ProgressBar.Width = Grid.Width

                ' Same range check as the other cases: an index outside 1 to Max becomes 1.
                If Sc <= 0 Or Sc > Max Then Sc = 1

                ' An empty channel name gets the default resource text and keeps it.
                If ChannelName = String.Empty Then ChannelName = My.Resources.MainMenu__Name_

                ScenarioName.Text = ChannelName
                ChannelReport()
                PlotChannel()
            Case 3
                'INLET
                Grid.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDNone

                If RunButClicked = True Then
                    InCurrentCalc(Sc) = True
                Else
                    InCurrentCalc(Sc) = False
                End If

                ' Only InlPanelGrid is shown, and Grid is placed directly beneath it, so the panel
                ' grid's height sets Grid's top.
                InlPanelGrid.Visible = True
                ChPanelGrid.Visible = False
                HydPanelGrid.Visible = False
                WeirPanelGrid.Visible = False

                InlPanelGrid.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(TaskBut(0).Top) + VB6.PixelsToTwipsY(TaskBut(0).Height) * 1.25)
                InlPanelGrid.Left = TaskBut(0).Left
                Grid.Width = VB6.TwipsToPixelsX(0.278 * VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width))

                Grid.Left = InlPanelGrid.Left
                Grid.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(InlPanelGrid.Top) + VB6.PixelsToTwipsY(InlPanelGrid.Height))
                InlPanelGrid.Width = Grid.Width

                ' SectionBut 6 to 11 form two rows of three, laid out the same way as the channel
                ' buttons.
                For i = 6 To 11
                    SectionBut(i).Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(InlPanelGrid.Width) * 0.33 - 30)
                Next i
                SectionBut(6).Left = VB6.TwipsToPixelsX(30)
                SectionBut(9).Left = VB6.TwipsToPixelsX(30)
                SectionBut(7).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SectionBut(6).Left) + VB6.PixelsToTwipsX(SectionBut(6).Width) + 30)
                SectionBut(10).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SectionBut(9).Left) + VB6.PixelsToTwipsX(SectionBut(9).Width) + 30)
                SectionBut(8).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SectionBut(7).Left) + VB6.PixelsToTwipsX(SectionBut(7).Width) + 30)
                SectionBut(11).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SectionBut(10).Left) + VB6.PixelsToTwipsX(SectionBut(10).Width) + 30)

                Panel.Top = InlPanelGrid.Top
                Panel.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Grid.Left) + VB6.PixelsToTwipsX(Grid.Width) * 1.05)
                Pic1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Panel.Top) + VB6.PixelsToTwipsY(Panel.Height) * 1.1)
                Pic1.Left = Panel.Left

                ' Inlet grid setup, run before the drawing widths are recomputed from Grid's final
                ' size.
                InletGridSet()

                'Increase width of drawing and scroll bars.
                Pic1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(Grid.Left) - VB6.PixelsToTwipsX(Grid.Width) * 1.05 - 1.5 * VB6.PixelsToTwipsX(SCROLLY.Width))
                Panel.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Width) + VB6.PixelsToTwipsX(SCROLLY.Width))

                SCROLLY.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Left) + VB6.PixelsToTwipsX(Pic1.Width))
                SCROLLY.Top = Pic1.Top
                SCROLLY.Height = Pic1.Height

                SCROLLX.Left = Pic1.Left
                SCROLLX.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Pic1.Top) + VB6.PixelsToTwipsY(Pic1.Height))
                SCROLLX.Width = Pic1.Width

                REDRAW.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Panel.Width) - VB6.PixelsToTwipsX(REDRAW.Width) * 1.1)

                GridCR.Left = Pic1.Left
                GridCR.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Pic1.Top) + VB6.PixelsToTwipsY(Pic1.Height) + VB6.PixelsToTwipsY(RunBut.Height) * 0.5)
                GridCR.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Width) + VB6.PixelsToTwipsX(SCROLLY.Width))
                GridCR.Height = (Me.Bottom - Pic1.Bottom) * 0.8

                ZOOMOUTBUT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(REDRAW.Left) - VB6.PixelsToTwipsX(ZOOMOUTBUT.Width) * 1.05)
                ZOOMBUT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ZOOMOUTBUT.Left) - VB6.PixelsToTwipsX(ZOOMOUTBUT.Width) * 1.05)
                EGLBUT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ZOOMBUT.Left) - VB6.PixelsToTwipsX(EGLBUT.Width) * 1.05)
                OutlineBut.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(EGLBUT.Left) - VB6.PixelsToTwipsX(OutlineBut.Width) * 1.05)
                VolBut.Visible = False
                ' EGLBUT and OutlineBut are still placed in the chain above, but here they are
                ' disabled and hidden, and the inlet toolbar continues from ZOOMBUT instead.
                EGLBUT.Enabled = False
                OutlineBut.Enabled = False
                ' REDO starts the inlet chain left of ZOOMBUT. SPINXLEFT sits against SPINXRIGHT
                ' with no gap, SPINSCALEUP and SPINSCALEDOWN both take the same left from
                ' SPINXLEFT, and ThreeDBut ends the chain.
                REDO.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ZOOMBUT.Left) - VB6.PixelsToTwipsX(REDO.Width) * 1.05)
                SPINXRIGHT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(REDO.Left) - VB6.PixelsToTwipsX(SPINXRIGHT.Width) * 1.05)
                SPINXLEFT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SPINXRIGHT.Left) - VB6.PixelsToTwipsX(SPINXLEFT.Width))
                SPINSCALEUP.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SPINXLEFT.Left) - VB6.PixelsToTwipsX(SPINSCALEUP.Width) * 1.05)
                SPINSCALEDOWN.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SPINXLEFT.Left) - VB6.PixelsToTwipsX(SPINSCALEDOWN.Width) * 1.05)
                ThreeDBut.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SPINSCALEUP.Left) - VB6.PixelsToTwipsX(ThreeDBut.Width) * 1.05)
                ScenarioName.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(DiagBut.Left) + VB6.PixelsToTwipsX(DiagBut.Width) * 1.2)
                ' ScenarioName stops half a button width before ThreeDBut, the leftmost inlet
                ' toolbar button.
                ScenarioName.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ThreeDBut.Left) - 0.5 * VB6.PixelsToTwipsX(ThreeDBut.Width) - VB6.PixelsToTwipsX(ScenarioName.Left))
                REDO.Visible = True
                SPINXLEFT.Visible = True
                SPINXRIGHT.Visible = True
                SPINSCALEUP.Visible = True
                SPINSCALEDOWN.Visible = True
                ThreeDBut.Visible = True
                EGLBUT.Visible = False
                OutlineBut.Visible = False

                ' Run and Clear are placed after the toolbar in this case, but they depend only on
                ' Grid and RunBut, so the order does not change the result.
                RunBut.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Grid.Width) / 2.75)
                RunBut.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Grid.Top) + VB6.PixelsToTwipsY(Grid.Height) + VB6.PixelsToTwipsY(RunBut.Height) * 0.3)
                RunBut.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Grid.Left) + VB6.PixelsToTwipsX(Grid.Width) - VB6.PixelsToTwipsX(RunBut.Width))

                ClearBut.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Grid.Top) + VB6.PixelsToTwipsY(Grid.Height) + VB6.PixelsToTwipsY(RunBut.Height) * 0.3)
                ClearBut.Left = Grid.Left
                ClearBut.Width = RunBut.Width

                ProgressBar.Left = Grid.Left
                ProgressBar.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(GridCR.Top) + VB6.PixelsToTwipsY(GridCR.Height) - VB6.PixelsToTwipsY(ProgressBar.Height))
                ProgressBar.Width = Grid.Width

                If Sc <= 0 Or Sc > Max Then Sc = 1

                If InletName = String.Empty Then InletName = My.Resources.MainMenu__Name_

                ScenarioName.Text = InletName
                InletReport()
                PlotInlet()
            Case 4
                'HYDRAULIC JUMP CALCULATION
                Grid.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDNone

                If RunButClicked = True Then
                    HydCurrentCalc(Sc) = True
                Else
                    HydCurrentCalc(Sc) = False
                End If

                ' Only HydPanelGrid is shown, and Grid is placed directly beneath it.
                InlPanelGrid.Visible = False
                ChPanelGrid.Visible = False
                HydPanelGrid.Visible = True
                WeirPanelGrid.Visible = False

                HydPanelGrid.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(TaskBut(0).Top) + VB6.PixelsToTwipsY(TaskBut(0).Height) * 1.25)
                HydPanelGrid.Left = TaskBut(0).Left
                Grid.Width = VB6.TwipsToPixelsX(0.278 * VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width))
                Grid.Left = HydPanelGrid.Left
                Grid.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(HydPanelGrid.Top) + VB6.PixelsToTwipsY(HydPanelGrid.Height))
                HydPanelGrid.Width = Grid.Width
                ' This task uses only three section buttons, indexes 12, 20 and 13, each a third
                ' of the panel width less 30 twips.
                SectionBut(13 - 1).Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(HydPanelGrid.Width) * 0.33 - 30)
                SectionBut(21 - 1).Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(HydPanelGrid.Width) * 0.33 - 30)
                SectionBut(14 - 1).Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(HydPanelGrid.Width) * 0.33 - 30)

                ' The three buttons form a single row in the order 12, 20, 13, each starting 30
                ' twips past the one before it.
                SectionBut(13 - 1).Left = VB6.TwipsToPixelsX(30)
                SectionBut(21 - 1).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SectionBut(13 - 1).Left) + VB6.PixelsToTwipsX(SectionBut(13 - 1).Width) + 30)
                SectionBut(14 - 1).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SectionBut(21 - 1).Left) + VB6.PixelsToTwipsX(SectionBut(21 - 1).Width) + 30)

                Panel.Top = HydPanelGrid.Top
                Panel.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Grid.Left) + VB6.PixelsToTwipsX(Grid.Width) * 1.05)
                Pic1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Panel.Top) + VB6.PixelsToTwipsY(Panel.Height) * 1.1)
                Pic1.Left = Panel.Left

                ' Hydraulic jump grid setup, run before the drawing widths are recomputed.
                HydGridSet()

                'Increase width of drawing and scroll bars.
                Pic1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(Grid.Left) - VB6.PixelsToTwipsX(Grid.Width) * 1.05 - 1.5 * VB6.PixelsToTwipsX(SCROLLY.Width))
                Panel.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Width) + VB6.PixelsToTwipsX(SCROLLY.Width))

                SCROLLY.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Left) + VB6.PixelsToTwipsX(Pic1.Width))
                SCROLLY.Top = Pic1.Top
                SCROLLY.Height = Pic1.Height

                SCROLLX.Left = Pic1.Left
                SCROLLX.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Pic1.Top) + VB6.PixelsToTwipsY(Pic1.Height))
                SCROLLX.Width = Pic1.Width

                REDRAW.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Panel.Width) - VB6.PixelsToTwipsX(REDRAW.Width) * 1.1)

                GridCR.Left = Pic1.Left
                GridCR.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Pic1.Top) + VB6.PixelsToTwipsY(Pic1.Height) + VB6.PixelsToTwipsY(RunBut.Height) * 0.5)
                GridCR.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Width) + VB6.PixelsToTwipsX(SCROLLY.Width))
                GridCR.Height = (Me.Bottom - Pic1.Bottom) * 0.8

                ZOOMOUTBUT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(REDRAW.Left) - VB6.PixelsToTwipsX(ZOOMOUTBUT.Width) * 1.05)
                ZOOMBUT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ZOOMOUTBUT.Left) - VB6.PixelsToTwipsX(ZOOMOUTBUT.Width) * 1.05)
                ' Every toolbar button left of ZOOMBUT is hidden except VolBut, which is placed
                ' 10% of its width left of ZOOMBUT.
                EGLBUT.Visible = False
                OutlineBut.Visible = False
                REDO.Visible = False
                SPINXLEFT.Visible = False
                SPINXRIGHT.Visible = False
                SPINSCALEUP.Visible = False
                SPINSCALEDOWN.Visible = False
                ThreeDBut.Visible = False
                VolBut.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ZOOMBUT.Left) - VB6.PixelsToTwipsX(VolBut.Width) * 1.1)
                VolBut.Visible = True
                ' VolumeOn is reloaded from VolBut's check state each time this task is activated.
                VolumeOn = VolBut.Checked
                ScenarioName.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(DiagBut.Left) + VB6.PixelsToTwipsX(DiagBut.Width) * 1.2)
                ' ScenarioName stops half a button width before VolBut, the leftmost visible
                ' toolbar button in this task.
                ScenarioName.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(VolBut.Left) - 0.5 * VB6.PixelsToTwipsX(VolBut.Width) - VB6.PixelsToTwipsX(ScenarioName.Left))

                RunBut.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Grid.Width) / 2.75)
                RunBut.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Grid.Top) + VB6.PixelsToTwipsY(Grid.Height) + VB6.PixelsToTwipsY(RunBut.Height) * 0.3)
                RunBut.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Grid.Left) + VB6.PixelsToTwipsX(Grid.Width) - VB6.PixelsToTwipsX(RunBut.Width))

                ClearBut.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Grid.Top) + VB6.PixelsToTwipsY(Grid.Height) + VB6.PixelsToTwipsY(RunBut.Height) * 0.3)
                ClearBut.Left = Grid.Left
                ClearBut.Width = RunBut.Width

                ProgressBar.Left = Grid.Left
                ProgressBar.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(GridCR.Top) + VB6.PixelsToTwipsY(GridCR.Height) - VB6.PixelsToTwipsY(ProgressBar.Height))
                ProgressBar.Width = Grid.Width

                If Sc <= 0 Or Sc > Max Then Sc = 1

                If HydName = String.Empty Then HydName = My.Resources.MainMenu__Name_

                ScenarioName.Text = HydName
                HydReport()
                PlotHyd()
            Case 5
                'Weir
                Grid.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDNone
                If RunButClicked = True Then
                    WeirCurrentCalc(Sc) = True
                Else
                    WeirCurrentCalc(Sc) = False
                End If

                ' Only WeirPanelGrid is shown. As in the channel case, Grid.Left follows the panel
                ' grid, but Grid.Top is not set here.
                ChPanelGrid.Visible = False
                InlPanelGrid.Visible = False
                HydPanelGrid.Visible = False
                WeirPanelGrid.Visible = True

                WeirPanelGrid.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(TaskBut(0).Top) + VB6.PixelsToTwipsY(TaskBut(0).Height) * 1.25)
                Grid.Width = VB6.TwipsToPixelsX(0.278 * VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width))
                WeirPanelGrid.Width = Grid.Width
                WeirPanelGrid.Left = TaskBut(0).Left
                ' SectionBut 14 to 19 form two rows of three, laid out like the channel and inlet
                ' buttons.
                For i = 14 To 19
                    SectionBut(i).Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(WeirPanelGrid.Width) * 0.33 - 30)
                Next i
                SectionBut(14).Left = VB6.TwipsToPixelsX(30)
                SectionBut(17).Left = VB6.TwipsToPixelsX(30)
                SectionBut(15).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SectionBut(14).Left) + VB6.PixelsToTwipsX(SectionBut(14).Width) + 30)
                SectionBut(18).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SectionBut(17).Left) + VB6.PixelsToTwipsX(SectionBut(17).Width) + 30)
                SectionBut(16).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SectionBut(15).Left) + VB6.PixelsToTwipsX(SectionBut(15).Width) + 30)
                SectionBut(19).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(SectionBut(18).Left) + VB6.PixelsToTwipsX(SectionBut(18).Width) + 30)

                Grid.Left = WeirPanelGrid.Left
                Panel.Top = WeirPanelGrid.Top
                Panel.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Grid.Left) + VB6.PixelsToTwipsX(Grid.Width) * 1.05)
                Pic1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Panel.Top) + VB6.PixelsToTwipsY(Panel.Height) * 1.1)
                Pic1.Left = Panel.Left

                ' Weir grid setup, run before the drawing widths are recomputed.
                WeirGridSet()

                'Increase width of drawing and scroll bars.
                Pic1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(Grid.Left) - VB6.PixelsToTwipsX(Grid.Width) * 1.05 - 1.5 * VB6.PixelsToTwipsX(SCROLLY.Width))
                Panel.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Width) + VB6.PixelsToTwipsX(SCROLLY.Width))

                SCROLLY.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Left) + VB6.PixelsToTwipsX(Pic1.Width))
                SCROLLY.Top = Pic1.Top
                SCROLLY.Height = Pic1.Height

                SCROLLX.Left = Pic1.Left
                SCROLLX.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Pic1.Top) + VB6.PixelsToTwipsY(Pic1.Height))
                SCROLLX.Width = Pic1.Width

                REDRAW.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Panel.Width) - VB6.PixelsToTwipsX(REDRAW.Width) * 1.1)

                RunBut.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Grid.Width) / 2.75)
                RunBut.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Grid.Top) + VB6.PixelsToTwipsY(Grid.Height) + VB6.PixelsToTwipsY(RunBut.Height) * 0.3)
                RunBut.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Grid.Left) + VB6.PixelsToTwipsX(Grid.Width) - VB6.PixelsToTwipsX(RunBut.Width))

                ClearBut.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Grid.Top) + VB6.PixelsToTwipsY(Grid.Height) + VB6.PixelsToTwipsY(RunBut.Height) * 0.3)
                ClearBut.Left = Grid.Left
                ClearBut.Width = RunBut.Width

                GridCR.Left = Pic1.Left
                GridCR.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Pic1.Top) + VB6.PixelsToTwipsY(Pic1.Height) + VB6.PixelsToTwipsY(RunBut.Height) * 0.5)
                GridCR.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Width) + VB6.PixelsToTwipsX(SCROLLY.Width))
                GridCR.Height = (Me.Bottom - Pic1.Bottom) * 0.8

                ' Same right-to-left toolbar chain as the culvert and channel cases, with
                ' OutlineBut bounding ScenarioName.
                ZOOMOUTBUT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(REDRAW.Left) - VB6.PixelsToTwipsX(ZOOMOUTBUT.Width) * 1.05)
                ZOOMBUT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ZOOMOUTBUT.Left) - VB6.PixelsToTwipsX(ZOOMOUTBUT.Width) * 1.05)
                EGLBUT.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(ZOOMBUT.Left) - VB6.PixelsToTwipsX(EGLBUT.Width) * 1.05)
                OutlineBut.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(EGLBUT.Left) - VB6.PixelsToTwipsX(OutlineBut.Width) * 1.05)
                VolBut.Visible = False
                ScenarioName.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(DiagBut.Left) + VB6.PixelsToTwipsX(DiagBut.Width) * 1.2)
                ScenarioName.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(OutlineBut.Left) - 0.5 * VB6.PixelsToTwipsX(OutlineBut.Width) - VB6.PixelsToTwipsX(ScenarioName.Left))

                REDO.Visible = False
                SPINXLEFT.Visible = False
                SPINXRIGHT.Visible = False
                SPINSCALEUP.Visible = False
                SPINSCALEDOWN.Visible = False
                ThreeDBut.Visible = False
                EGLBUT.Visible = True
                OutlineBut.Visible = True

                ProgressBar.Left = Grid.Left
                ProgressBar.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(GridCR.Top) + VB6.PixelsToTwipsY(GridCR.Height) - VB6.PixelsToTwipsY(ProgressBar.Height))
                ProgressBar.Width = Grid.Width

                If Sc <= 0 Or Sc > Max Then Sc = 1

                ' An empty weir name gets the default resource text and keeps it.
                If WeirName = String.Empty Then WeirName = My.Resources.MainMenu__Name_

                ScenarioName.Text = WeirName
                WeirReport()
                PlotWeir()
        End Select
        ' Runs for every task: Tips sits above ProgressBar with a gap of a quarter of
        ' ProgressBar's height and takes Grid's left and width.
        Tips.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(ProgressBar.Top) - VB6.PixelsToTwipsY(ProgressBar.Height) * 0.25 - VB6.PixelsToTwipsY(Tips.Height))
        Tips.Left = Grid.Left
        Tips.Width = Grid.Width
        Tips.BorderStyle = BorderStyle.None
        ' Activating is cleared before the final focus call, so any code that runs on focusing
        ' Grid finds it False.
        Activating = False


        'Set the focus on the Grid for this task
        Grid.Focus()
    End Sub
#End Region
End Class
