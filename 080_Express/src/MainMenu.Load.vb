' Sets up the main menu control when it loads. It gathers designer controls into indexed arrays,
' sizes the parent form to the screen working area, lays out the row of task buttons and sets the
' shared drawing colours. It then reads stored defaults from Express.ini into shared variables and
' replaces non-positive dimensions with fixed values. Finally it refreshes the view through
' MainMenu_Activated and, when FILN names a project, opens and shows it. The INI is read by
' position, so the read order must match the file, and any runtime error from opening the INI
' onward ends the program.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility.VB6
Imports C1.Win.C1FlexGrid.Classic
Imports Microsoft.VisualBasic.PowerPacks

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

    Private Sub Form_Initialize()
        InitCommonControls()
    End Sub
    '*************************************************************************
    Public Sub mainmenu_Load()
        Dim I As Single, L As Short, Drct As System.Drawing.Rectangle
        Dim JJ As String

        ' The upper bounds 20, 5 and 5 give 21, 6 and 6 slots; the layout loops below depend on
        ' TaskBut.Length being 6.
        ReDim SectionBut(20), BUTTON(5), TaskBut(5)

        SectionBut(0) = RadioButton0 : SectionBut(1) = RadioButton1 : SectionBut(2) = RadioButton2
        SectionBut(3) = RadioButton3 : SectionBut(4) = RadioButton4 : SectionBut(5) = RadioButton5
        SectionBut(6) = RadioButton6 : SectionBut(7) = RadioButton7 : SectionBut(8) = RadioButton8
        SectionBut(9) = RadioButton9 : SectionBut(10) = RadioButton10 : SectionBut(11) = RadioButton11
        SectionBut(12) = RadioButton12 : SectionBut(13) = RadioButton13 : SectionBut(20) = RadioButton20
        SectionBut(14) = RadioButton14 : SectionBut(15) = RadioButton15 : SectionBut(16) = RadioButton16
        SectionBut(17) = RadioButton17 : SectionBut(18) = RadioButton18 : SectionBut(19) = RadioButton19
        SectionBut(20) = RadioButton20

        BUTTON(0) = Button1 : BUTTON(1) = Button2 : BUTTON(2) = Button3
        BUTTON(3) = Button4 : BUTTON(4) = Button5 : BUTTON(5) = ButtonUnits

        TaskBut(0) = TaskBut0
        TaskBut(1) = TaskBut1
        TaskBut(2) = TaskBut2
        TaskBut(3) = TaskBut3
        TaskBut(4) = TaskBut4
        TaskBut(5) = TaskBut5

        Drct = SystemInformation.WorkingArea
        ParentForm.SetBounds(Drct.Left, Drct.Top, Drct.Width, Drct.Height)
        MainMenu.GetCurrentInstance.Text = String.Format(My.Resources.FileModule_Hydraflow_Express____0_, Title)
        GridCR.SelectionMode = SelModeSettings.flexSelectionByRow

        ' Both heights are kept in twips and scale with the control's current pixel height, so
        ' they follow the size set just above.
        Pic1Ht = 0.55 * PixelsToTwipsY(Me.Height)
        GridRowHt = 0.0277 * PixelsToTwipsY(Me.Height)

        TaskBut(0).Left = TwipsToPixelsX(140)
        ' The first task button sits below TopPanel, with a gap of a quarter of its own height.
        TaskBut(0).Top = TwipsToPixelsY(PixelsToTwipsY(TopPanel.Top) + PixelsToTwipsY(TopPanel.Height) + PixelsToTwipsY(TaskBut(0).Height) * 0.25)

        ' Each button starts 20 twips to the right of the previous one and shares its top.
        For L = 1 To TaskBut.Length - 1
            TaskBut(L).Left = TwipsToPixelsX(PixelsToTwipsX(TaskBut(L - 1).Left) + PixelsToTwipsX(TaskBut(L - 1).Width) + 20)
            TaskBut(L).Top = TaskBut(L - 1).Top
        Next L

        ' If the last button runs past the panel's right edge, it is narrowed to fit. Otherwise it
        ' is right-aligned, and the other buttons are given an equal width.
        If PixelsToTwipsX(TopPanel.Width) - PixelsToTwipsX(TaskBut(5).Left) <= PixelsToTwipsX(TaskBut(5).Width) Then
            TaskBut(5).Width = TwipsToPixelsX(PixelsToTwipsX(TopPanel.Width) - PixelsToTwipsX(TaskBut(5).Left))
        Else
            TaskBut(5).Left = TwipsToPixelsX(PixelsToTwipsX(TopPanel.Width) - PixelsToTwipsX(TaskBut(5).Width))
            ' Example: with a panel 9000 twips wide, a last button 1200 wide (left at 7800) and
            ' TaskBut(0) at 140, I = (7800 - 100 - 140) / 5 = 1512, which the next line caps at
            ' 1200.
            I = (PixelsToTwipsX(TaskBut(5).Left) - 100 - PixelsToTwipsX(TaskBut(0).Left)) / (TaskBut.Length - 1)
            If I > PixelsToTwipsX(TaskBut(5).Width) Then I = PixelsToTwipsX(TaskBut(5).Width)
            TaskBut(0).Width = TwipsToPixelsX(I)
            For L = 1 To TaskBut.Length - 2
                TaskBut(L).Width = TwipsToPixelsX(I)
                TaskBut(L).Left = TwipsToPixelsX(PixelsToTwipsX(TaskBut(L - 1).Left) + PixelsToTwipsX(TaskBut(L - 1).Width) + 20)
                TaskBut(L).Top = TaskBut(L - 1).Top
            Next L
            ' After the loop L is 5, so L - 1 is TaskBut(4); the last button is placed 20 twips
            ' after it, which replaces the right alignment set earlier.
            TaskBut(5).Left = TwipsToPixelsX(PixelsToTwipsX(TaskBut(L - 1).Left) + PixelsToTwipsX(TaskBut(L - 1).Width) + 20)
            TaskBut(5).Top = TaskBut(L - 1).Top
        End If

        Task = 1 : AppRootFolder = My.Application.Info.DirectoryPath
        ' RGB yields OLE colour integers, which is why WaterFill is converted with FromOle for the
        ' grid selection colour.
        EmbankFill = RGB(204, 173, 0) : EmbankColor = RGB(0, 153, 0) : Concrete = RGB(225, 225, 228)
        PCurveIcColor = RGB(0, 102, 204) : PCurveOcColor = RGB(0, 51, 153) : PipeOutline = RGB(50, 50, 50)
        GutterColor = RGB(100, 100, 100) : WaterFill = RGB(146, 219, 255)
        WaterColor = RGB(49, 106, 197) : InletColor = RGB(50, 50, 50) : WeirColor = RGB(51, 51, 102)
        GridCR.BackColorSel = System.Drawing.ColorTranslator.FromOle(WaterFill)

        'Picture2 Array size and options
        PicIndex = 27
        ' Hides Pic2 slots 0 to 27 and makes each one size itself to its image.
        For L = 0 To PicIndex
            Pic2(L).Visible = False : Pic2(L).SizeMode = PictureBoxSizeMode.AutoSize
            Pic2(L).BorderStyle = System.Windows.Forms.BorderStyle.None
        Next L

        'Read Default Data from Express.INI File
        On Error GoTo ErrHandler
        FileOpen(1, LocalRootFolderExpress & "\Express.ini", OpenMode.Input)
        ' Each setting is preceded by a label field, which is read into GridText and then
        ' overwritten. The file starts with two such fields, and every read must stay in file
        ' order, or all later values shift.
        Input(1, GridText) : Input(1, GridText) : Input(1, VD) : Input(1, GridText) : Input(1, MNPS) : Input(1, GridText) : Input(1, MXPS)
        Input(1, GridText) : Input(1, OMIT21) : Input(1, GridText) : Input(1, OMIT27) : Input(1, GridText) : Input(1, OMIT33)
        Input(1, GridText) : Input(1, MinSlope) : Input(1, GridText) : Input(1, CurbHeight) : Input(1, GridText) : Input(1, NVI)
        Input(1, GridText) : Input(1, DesignD) : Input(1, GridText) : Input(1, DInletLength) : Input(1, GridText) : Input(1, DThroatHt)
        Input(1, GridText) : Input(1, DGrateArea) : Input(1, GridText) : Input(1, DGrateWidth) : Input(1, GridText) : Input(1, DGrateLength)
        Input(1, GridText) : Input(1, DSx) : Input(1, GridText) : Input(1, DSw) : Input(1, GridText) : Input(1, DGutterWidth)
        ' The unit flag is read here and applied by UpdateUnit right away, before the IDF type and
        ' the tables that follow are read.
        Input(1, GridText) : Input(1, DDepression) : Input(1, GridText) : Input(1, DGutterNv) : Input(1, IDFTITLE) : Input(1, UnitConvertersManager.IsSI)
        UpdateUnit()
        JJ = String.Empty
        Input(1, JJ)
        ' The stored text is converted to an EnumIDFType member by name.
        IDFType = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumIDFType), JJ, False)

        Input(1, B1.Value) : Input(1, B2.Value) : Input(1, B3.Value) : Input(1, B5.Value) : Input(1, B10.Value) : Input(1, B25.Value) : Input(1, B50.Value) : Input(1, B100.Value)

        Input(1, I) : SetIntensityValueByPoly(D1, I) : Input(1, I) : SetIntensityValueByPoly(D2, I) : Input(1, I) : SetIntensityValueByPoly(D3, I) : Input(1, I) : SetIntensityValueByPoly(D5, I)
        Input(1, I) : SetIntensityValueByPoly(D10, I) : Input(1, I) : SetIntensityValueByPoly(D25, I) : Input(1, I) : SetIntensityValueByPoly(D50, I) : Input(1, I) : SetIntensityValueByPoly(D100, I)
        Input(1, I) : SetIntensityValueByPoly(E1, I) : Input(1, I) : SetIntensityValueByPoly(E2, I) : Input(1, I) : SetIntensityValueByPoly(E3, I) : Input(1, I) : SetIntensityValueByPoly(E5, I)
        Input(1, I) : SetIntensityValueByPoly(E10, I) : Input(1, I) : SetIntensityValueByPoly(E25, I) : Input(1, I) : SetIntensityValueByPoly(E50, I) : Input(1, I) : SetIntensityValueByPoly(E100, I)
        Input(1, I) : SetIntensityValueByPoly(F1, I) : Input(1, I) : SetIntensityValueByPoly(F2, I) : Input(1, I) : SetIntensityValueByPoly(F3, I) : Input(1, I) : SetIntensityValueByPoly(F5, I)
        Input(1, I) : SetIntensityValueByPoly(F10, I) : Input(1, I) : SetIntensityValueByPoly(F25, I) : Input(1, I) : SetIntensityValueByPoly(F50, I) : Input(1, I) : SetIntensityValueByPoly(F100, I)

        ' Reads four values for each index from 1 to IDF, then a label and the precipitation
        ' title, then two values for each index.
        For L = 1 To IDF
            Input(1, MIN5(L).Value) : Input(1, MIN15(L).Value) : Input(1, MIN30(L).Value) : Input(1, MIN60(L).Value)
        Next L
        Input(1, GridText) : Input(1, PRECIPTITLE)
        For L = 1 To IDF : Input(1, SCSP(L).Value) : Input(1, SCS6(L).Value) : Next L

        ' With no arguments, FileClose closes every file opened with FileOpen.
        FileClose()

        'Make sure none of the dimensions are zero, if they are, assign default values
        If DInletLength <= 0 Then DInletLength = 4
        If DThroatHt <= 0 Then DThroatHt = 6
        If DGrateArea <= 0 Then DGrateArea = 2
        If DGrateWidth <= 0 Then DGrateWidth = 1.5
        ' DInletLength has already been defaulted, so if both values read as 0 they both become 4.
        If DGrateLength <= 0 Then DGrateLength = DInletLength
        If DSx <= 0 Then DSx = 0.02
        If DSw <= 0 Then DSw = 0.08
        If DGutterWidth <= 0 Then DGutterWidth = 1.5
        If DDepression <= 0 Then DDepression = 2
        If DGutterNv <= 0 Then DGutterNv = 0.013

        ' Resets the run flag and tab index before the first MainMenu_Activated call reads them.
        RunButClicked = False
        PreTabIndex = 0
        MainMenu_Activated(Me, New EventArgs)
        ' The project handed over at start (argument 3) is loaded as Open does.
        If FILN <> String.Empty Then
            ' Only the last component of the path becomes the Title.
            Title = System.IO.Path.GetFileName(FILN)
            OpenFile()
            SetSectionBut()
            ' Runs again so that the display reflects the project just opened.
            MainMenu_Activated(Me, New EventArgs)
        End If
        On Error GoTo 0
        Exit Sub

ErrHandler:
        ' Reached on any runtime error from the FileOpen through the project load. End stops the
        ' whole program, not just this method.
        Msg = My.Resources.MainMenu_Invalid_installation__Program_ending_
        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.MainMenu_Installation_Error) : End

    End Sub

End Class
