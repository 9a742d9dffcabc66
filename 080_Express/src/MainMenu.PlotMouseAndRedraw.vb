' Handles the plot picture box: mouse movement previews a zoom window, a click sets a new view,
' and buttons reset or redraw the current plot. In zoom mode, MouseMove draws a red rectangle over
' the saved plot image, alternating between two buffers. A click converts the cursor to plot units
' and keeps a window half the current span in each direction, centred on the click. Too-small
' windows are rejected; otherwise SX1..SY2 are replaced and the plot routine for Task is called.
' Click events come before MouseUp, so MouseUp then ends zoom mode, disposes ImaBuf1, ImaBuf2 and
' oldImage, and replots.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Drawing2D
Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

    Private Sub Pic1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pic1.MouseClick
        Dim D1, D2 As Single


        ' The pixel offset is scaled by span over pixel width, so with Width 400, SX1 0, SX2 100
        ' and e.X 100, D1 is 25. Y is measured down from SY1, so it is subtracted.
        D1 = VB6.ToPixelsUserX(e.X, 0, Pic1.Width, SX2 - SX1) + SX1
        D2 = SY1 - VB6.ToPixelsUserY(e.Y, 0, Pic1.Height, SY1 - SY2)

        If ZoomOn Then
            ' Each side is a quarter span from the click, so the view zooms 2x. With a span of 100
            ' and a click at 25, the new X range is 0 to 50.
            ZX1 = D1 - 0.25 * (SX2 - SX1)
            ZY1 = D2 + 0.25 * (SY1 - SY2)
            ZX2 = D1 + 0.25 * (SX2 - SX1)
            ZY2 = D2 - 0.25 * (SY1 - SY2)
            ' Check for invalid zoom settings
            Select Case Task
                Case mnInlet
                    If PCBut.Checked Then
                        ' Inlet performance curves allow a narrower X range (0.5) than other inlet
                        ' plots (1).
                        If Math.Abs(ZX2 - ZX1) <= 0.5 Or Math.Abs(ZY1 - ZY2) <= 1 Then
                            Beep()
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                            Exit Sub
                        End If
                    Else
                        If Math.Abs(ZX2 - ZX1) <= 1 Or Math.Abs(ZY1 - ZY2) <= 1 Then
                            Beep()
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                            Exit Sub
                        End If
                    End If
                Case mnWeir
                    If Math.Abs(ZX2 - ZX1) <= SCX Or Math.Abs(ZY1 - ZY2) <= YSCALE Then
                        Beep()
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        Exit Sub
                    End If
                Case Else
                    ' The general case needs twice YSCALE in height, while the weir needs only one
                    ' YSCALE.
                    If Math.Abs(ZX2 - ZX1) <= SCX Or Math.Abs(ZY1 - ZY2) <= 2 * YSCALE Then
                        Beep()
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        Exit Sub
                    End If
            End Select

            ' The view is replaced only after the size checks pass, so a rejected click leaves the
            ' plot as it was.
            SX1 = ZX1
            SY1 = ZY1
            SX2 = ZX2
            SY2 = ZY2
            SetScroll() ' Added for detailed print scroll control
            Select Case Task
                Case mnCulvert
                    PlotCulv()
                Case mnChannel
                    PlotChannel()
                Case mnInlet
                    PlotInlet()
                Case mnHydraulics
                    PlotHyd()
                Case mnWeir
                    PlotWeir()
            End Select
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

    End Sub
    ''' <summary>
    ''' Once zoom mode is off, MouseMove draws nothing, so the disposed buffers are not touched
    ''' again until ZoomOn is set.
    ''' </summary>
    Private Sub Pic1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Pic1.MouseUp
        If ZoomOn Then
            ZoomOn = False
            ImZoomed = True
            ImaBuf1.Dispose() : ImaBuf1 = Nothing
            ImaBuf2.Dispose() : ImaBuf2 = Nothing
            oldImage.Dispose() : oldImage = Nothing
            Select Case Task
                Case mnCulvert
                    PlotCulv()
                Case mnChannel
                    PlotChannel()
                Case mnInlet
                    PlotInlet()
                Case mnHydraulics
                    PlotHyd()
                Case mnWeir
                    PlotWeir()
            End Select

        ElseIf PCBut.Checked Then
            ' For performance curves there are no cursor clicks and zooms
            GridCR.Row = 0
            ' ErrorHGL is True only while the performance curve routine runs.
            ErrorHGL = True
            Select Case Task
                Case ExpressEnums.EnumSolType.mnCulvert
                    PCurvePlot() ' Plotting routine
                Case ExpressEnums.EnumSolType.mnChannel
                    ChPCurvePlot()
                Case ExpressEnums.EnumSolType.mnInlet
                    PlotInlet()
                Case ExpressEnums.EnumSolType.mnHydraulics
                    PlotHyd()
                Case ExpressEnums.EnumSolType.mnWeir
                    PlotWeir()
            End Select

            ErrorHGL = False
        ElseIf Task = 4 Then
            GridCR.Row = 0
            PlotHyd()
        End If

    End Sub
    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck. Either way it leaves zoom and redraws;
    ''' hydraulics and weir rebuild their report before plotting.
    ''' </summary>
    Private Sub ProfBut_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ProfBut.CheckedChanged
        ZoomOn = False : ImZoomed = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Select Case Task
            Case mnCulvert
                PlotCulv()
            Case mnChannel
                PlotChannel()
            Case mnInlet
                PlotInlet()
            Case mnHydraulics
                HydReport()
                PlotHyd()
            Case mnWeir
                WeirReport()
                PlotWeir()
        End Select
    End Sub
    Private Sub REDO_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles REDO.Click

        ' Scale factors go back to 1. PFactorX and PFactorY are 0 when PlotInlet runs, and the
        ' button stays disabled afterwards.
        YScaleFactor = 1.0#
        XScaleFactor = 1.0#
        ZoomOn = False
        Select Case InlType(0)
            Case ExpressEnums.EnumInlType.ExpressApp_Slotted, ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Grate, ExpressEnums.EnumInlType.ExpressApp_Combination
                PFactorX = 0.55
                PFactorY = 0.65
            Case ExpressEnums.EnumInlType.ExpressApp_Drop_Curb
                PFactorX = 0.7
                PFactorY = 0.85
            Case ExpressEnums.EnumInlType.ExpressApp_Drop_Grate
                If INLSAG(0) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then
                    PFactorX = 0.5
                    PFactorY = 0.5
                Else
                    PFactorX = 0.7
                    PFactorY = 0.85
                End If
        End Select
        PFactorX = 0.0#
        PFactorY = 0.0#

        REDO.Enabled = False
        PlotInlet()

    End Sub
    Private Sub REDRAW_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles REDRAW.Click
        ' Clearing ImZoomed and ZoomOn before SetScroll and the plot call makes this redraw treat
        ' the view as not zoomed.
        ImZoomed = False
        ZoomOn = False
        SetScroll() ' Added for detailed print scroll control
        Select Case Task
            Case mnCulvert
                PlotCulv()
            Case mnChannel
                PlotChannel()
            Case mnInlet
                PlotInlet()
            Case mnHydraulics
                PlotHyd()
            Case mnWeir
                PlotWeir()
        End Select

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Pic1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Pic1.MouseMove

        ' Static locals keep the pen and the buffer toggle across calls, so the pen is created
        ' once.
        Static rectpen As Drawing.Pen = New Drawing.Pen(Color.Red, 2)
        Static useSecondBuf As Boolean
        If ZoomOn Then
            Dim gs As Graphics
            'Drawing buffer swap method
            Dim cmd As System.Drawing.Image = IIf(useSecondBuf, ImaBuf2, ImaBuf1)
            useSecondBuf = Not useSecondBuf

            'Rectangle drawing
            gs = System.Drawing.Graphics.FromImage(cmd)
            ' Each move repaints the saved plot first, which erases the previous rectangle.
            gs.Clear(Pic1.BackColor)
            gs.DrawImage(oldImage, 0, 0)
            ' The rectangle is half the box in size and centred on the cursor, matching the window
            ' the click will keep. On a 400x300 box with the cursor at (200,150), it starts at
            ' (100,75) and measures 200x150.
            gs.DrawRectangle(rectpen, CInt(eventArgs.X - Pic1.Width / 4), CInt(eventArgs.Y - Pic1.Height / 4), CInt(Pic1.Width / 2), CInt(Pic1.Height / 2))
            gs.Dispose()
            Pic1.Image = cmd
        End If
    End Sub
End Class
