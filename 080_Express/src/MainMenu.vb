' Declares the user interface of a UserControl: its buttons, radio-button groups, scroll bars,
' image lists, file dialogs and menus as fields, followed by Win32 imports and a large block of
' private drawing, scaling and colour state that the rest of the partial class reads and writes.
' Construction happens in a fixed order. The shared instance reference is stored first,
' InitializeComponent then assigns the control fields, and only after that does Form_Initialize
' run, so it can rely on those fields being set. Dispose releases the designer's component
' container before the base control cleans up.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid


#Region "Imports"
Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility
Imports Microsoft.VisualBasic.Compatibility

#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Holds the non-visual components that InitializeComponent registers. It can stay Nothing,
    ''' which is why Dispose tests it before disposing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets handler methods in this class attach to these controls through Handles
    ''' clauses. Assigning a new object to such a field moves those handlers to the new object.
    ''' </summary>
    Public WithEvents SCROLLY As System.Windows.Forms.VScrollBar
    Public WithEvents SCROLLX As System.Windows.Forms.HScrollBar
    Public WithEvents RunBut As System.Windows.Forms.Button
    ''' <summary>
    ''' These dialogs are Public rather than Friend, so code outside this assembly can reach and
    ''' configure them directly.
    ''' </summary>
    Public CMDialog1Open As System.Windows.Forms.OpenFileDialog
    Public CMDialog1Save As System.Windows.Forms.SaveFileDialog
    Friend WithEvents _Bar1_0 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuPrint As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResultsGridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ScrollPanel As System.Windows.Forms.Panel
    Friend WithEvents ChPanelGrid As System.Windows.Forms.Panel
    Friend WithEvents RadioButton0 As System.Windows.Forms.RadioButton
    Friend WithEvents ImageList0 As System.Windows.Forms.ImageList
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList4 As System.Windows.Forms.ImageList
    Friend WithEvents InlPanelGrid As System.Windows.Forms.Panel
    Friend WithEvents RadioButton11 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton10 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents HydPanelGrid As System.Windows.Forms.Panel
    Friend WithEvents RadioButton13 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton12 As System.Windows.Forms.RadioButton
    Friend WithEvents WeirPanelGrid As System.Windows.Forms.Panel
    Friend WithEvents RadioButton19 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton18 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton17 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton16 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton15 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton14 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton20 As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ImageListTaskBut As System.Windows.Forms.ImageList
    Friend WithEvents TaskBut0 As System.Windows.Forms.RadioButton
    Friend WithEvents TaskBut1 As System.Windows.Forms.RadioButton
    Friend WithEvents TaskBut2 As System.Windows.Forms.RadioButton
    Friend WithEvents TaskBut3 As System.Windows.Forms.RadioButton
    Friend WithEvents TaskBut4 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Unlike TaskBut0 to TaskBut4, this member is a TableLayoutPanel rather than a RadioButton.
    ''' Code that treats the task controls as a group must allow for that difference.
    ''' </summary>
    Friend WithEvents TaskBut5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PCBut As System.Windows.Forms.RadioButton
    Friend WithEvents ProfBut As System.Windows.Forms.RadioButton
    Friend WithEvents DiagBut As System.Windows.Forms.CheckBox
    Friend WithEvents ThreeDBut As System.Windows.Forms.CheckBox
    Friend WithEvents ImageList22 As System.Windows.Forms.ImageList
    Friend WithEvents REDO As System.Windows.Forms.Button
    Friend WithEvents OutlineBut As System.Windows.Forms.CheckBox
    Friend WithEvents VolBut As System.Windows.Forms.CheckBox
    Friend WithEvents EGLBUT As System.Windows.Forms.CheckBox
    Friend WithEvents ImageList23 As System.Windows.Forms.ImageList
    Friend WithEvents REDRAW As System.Windows.Forms.Button
    Friend WithEvents ZOOMOUTBUT As System.Windows.Forms.Button
    Friend WithEvents ZOOMBUT As System.Windows.Forms.Button
    Friend WithEvents ImgList16 As System.Windows.Forms.ImageList
    Friend WithEvents ImgList32 As System.Windows.Forms.ImageList
    Friend WithEvents SPINSCALEDOWN As System.Windows.Forms.Button
    Friend WithEvents SPINSCALEUP As System.Windows.Forms.Button
    Friend WithEvents SPINXRIGHT As System.Windows.Forms.Button
    Friend WithEvents SPINXLEFT As System.Windows.Forms.Button
    Friend WithEvents ButtonUnits As System.Windows.Forms.Button
    Friend WithEvents ContextMenuUnits As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents USCustomaryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    ''' <summary>
    ''' A FileSystemWatcher raises its events on a worker thread unless its SynchronizingObject is
    ''' set to a control. Handlers that touch the UI depend on that setting.
    ''' </summary>
    Friend WithEvents FileSystemWatcher1 As System.IO.FileSystemWatcher
    Friend WithEvents MNUHELPContents As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Declare binds these Win32 entry points by name when each is first called. With no Ansi or
    ''' Unicode keyword, String arguments are marshalled as ANSI, which matches the ShellExecuteA
    ''' alias below.
    ''' </summary>
    Private Declare Function InitCommonControls Lib "comctl32.dll" () As Integer
    Private Declare Function Rectangle Lib "gdi32" (ByVal hDC As Integer, ByVal nRectLeft As Integer, ByVal nRectTop As Integer, ByVal nRectRight As Integer, ByVal nRectBottom As Integer) As Boolean
    Private Declare Function SetDCPenColor Lib "gdi32" (ByVal hDC As Integer, ByVal crColor As Integer) As Integer
    ''' <summary>
    ''' dwFlags takes the INTERNET_AUTODIAL_FORCE_* bit values defined below. They can be combined
    ''' with Or: 1 Or 2 gives 3, meaning forced online and unattended at once.
    ''' </summary>
    Private Declare Function InternetAutodial Lib "wininet.dll" (ByVal dwFlags As Integer, ByVal dwReserved As Integer) As Integer
    Private Declare Function InternetAutodialHangup Lib "wininet.dll" (ByVal dwReserved As Integer) As Integer
    ''' <summary>
    ''' ShellExecute returns a value greater than 32 on success. Smaller values are error codes, so
    ''' callers should compare against 32 rather than test for zero.
    ''' </summary>
    Private Declare Function ShellExecute Lib "shell32.dll" Alias _
        "ShellExecuteA" (ByVal hWnd As Integer, _
        ByVal lpOperation As String, _
        ByVal lpFile As String, _
        ByVal lpParameters As String, _
        ByVal lpDirectory As String, _
        ByVal nShowCmd As Integer) As Integer
    Private Const INTERNET_AUTODIAL_FORCE_ONLINE As Short = &H1S
    Private Const INTERNET_AUTODIAL_FORCE_UNATTENDED As Short = &H2S
    ''' <summary>
    ''' Passed as nShowCmd so the launched window opens at its normal size and position.
    ''' </summary>
    Private Const SW_SHOWNORMAL As Short = &H1S
    Private Dim Task As String
    Private Dim Activating As Boolean
    Private Dim GridText As String
    Private Dim EmbankColor As Integer
    Private Dim EmbankFill As Integer
    Private Dim PipeOutline As Integer
    Private Dim PCurveIcColor As Integer
    Private Dim PCurveOcColor As Integer
    Private Dim Concrete As Integer
    Private Dim WaterFill As Integer
    Private Dim WaterColor As Integer
    Private Dim GutterColor As Integer
    Private Dim InletColor As Integer
    Private Dim HydColorIn As Integer
    Private Dim HydColorOut As Integer
    Private Dim HydReqStorColor As Integer
    Private Dim HydVolColor As Integer
    Private Dim WeirColor As Integer
    ''' <summary>
    ''' Declared without bounds, so this array is Nothing until a ReDim sizes it. Indexing it before
    ''' then raises NullReferenceException.
    ''' </summary>
    Private Dim NoHGL() As Boolean
    Private Dim ImPrinting As Boolean
    Private Dim GridLineWidth As Short
    Private Dim IntGridLineWidth As Short
    Private Dim LineWidth As Short
    Private Dim Pic1Ht As Single
    Private Dim GridRowHt As Single
    Private Dim PicIndex As Short
    Private Dim PictureIndex As Short
    ''' <summary>
    ''' Compile-time Single constants. Because they are Const, any change takes effect only at the
    ''' next build and cannot be made at run time.
    ''' </summary>
    Private Const WMDFfactor As Single = 0.06!
    Private Const HMDFfactor As Single = 0.075!
    Private Dim NPoints As Short
    Private Dim ZoomOn As Boolean
    Private Dim ImZoomed As Boolean
    Private Dim SX1 As Single
    Private Dim SY1 As Single
    Private Dim SX2 As Single
    Private Dim SY2 As Single
    Private Dim H As Single
    Private Dim K As Single
    Private Dim Change As Short
    Private Dim ZX1 As Single
    Private Dim ZX2 As Single
    Private Dim ZY1 As Single
    Private Dim ZY2 As Single
    Private Dim InitialScrollSX2 As Double
    Private Dim InitialScrollSY1 As Double
    Private Dim YMAXV As Single
    Private Dim YMINV As Single
    Private Dim XMAXV As Single
    Private Dim XMINV As Single
    Private Dim SCX As Single
    Private Dim YSCALE As Single
    Private Dim MHCenter As Single
    Private Dim ErrorHGL As Boolean
    Private Dim InterYScale As Single
    Private Dim PADX As Single
    Private Dim YScaleTicks As Short
    Private Dim PlotBottom As Single
    Private Dim DATUM As Single
    Private Dim HT As Single
    Private Dim IncV As Single
    Private Dim SideSlopeD As Single
    Private Dim SideSlopeU As Single
    Private Dim LIMIT As Short
    Private Dim StartY As Single
    Private Dim PipeLen As Single
    Private Dim Flow As Single
    Private Dim ChNPoints As Short
    Private Dim GetChannelData As Boolean
    Private Dim SaveRow As Short
    Private Dim InlNPoints As Short
    Private Dim YScaleFactor As Single
    Private Dim XScaleFactor As Single
    Private Dim XRed As Single
    Private Dim TopCurbWidth As Single
    Private Dim SFactor As Single
    Private Dim ISpreadWidth As Single
    Private Dim IGutterWidth As Single
    Private Dim ScaleYY As Single
    Private Dim ScaleXX As Single
    Private Dim WedgeX As Single
    Private Dim Yu As Single
    Private Dim Xu As Single
    Private Dim Zu As Single
    Private Dim Yt As Single
    Private Dim Xt As Single
    Private Dim Zt As Single
    ''' <summary>
    ''' VB bounds are inclusive upper limits, so Gut has 18 rows (0 to 17) by 4 columns (0 to 3), 72
    ''' cells in all. Inlet holds 23 by 4 = 92 cells, Depr 5 by 4 = 20 and Water 10 by 4 = 40. Loops
    ''' over them must run up to and including the declared bound.
    ''' </summary>
    Private Dim Gut(17, 3) As Single
    Private Dim Inlet(22, 3) As Single
    Private Dim Depr(4, 3) As Single
    Private Dim Water(9, 3) As Single
    Private Dim Yn As Single
    Private Dim Xn As Single
    Private Dim Zn As Single
    Private Dim ZMin As Single
    Private Dim ZMax As Single
    Private Dim PFactorY As Single
    Private Dim PFactorX As Single
    ''' <summary>
    ''' Like NoHGL, this two-dimensional array has no size until a ReDim gives it one.
    ''' </summary>
    Private Dim Grate(,) As Single
    Private Dim VolumeOn As Boolean
    Private Dim QMx As Single
    Private Dim TimeUnit As Short
    Private Dim FindMax As Boolean
    Private Dim WeirNPoints As Short
    Private Dim oldImage As System.Drawing.Image
    Private Dim ImaBuf1 As System.Drawing.Image
    Private Dim ImaBuf2 As System.Drawing.Image
    ''' <summary>
    ''' Each array has one more slot than its declared number. SectionBut has 21 slots (0 to 20),
    ''' the same count as the RadioButton0 to RadioButton20 fields. BUTTON and TaskBut have 6 slots
    ''' each (0 to 5).
    ''' </summary>
    Private Dim SectionBut(20) As System.Windows.Forms.RadioButton
    Private Dim BUTTON(5) As System.Windows.Forms.Button
    ''' <summary>
    ''' The element type is Control rather than RadioButton, so the array can hold TaskBut5, which
    ''' is a TableLayoutPanel, alongside the radio buttons.
    ''' </summary>
    Private Dim TaskBut(5) As Control
    ''' <summary>
    ''' Field initializers run right after MyBase.New and before the rest of the constructor. These
    ''' values are therefore already set when InitializeComponent and Form_Initialize execute. They
    ''' increase in order: 4.0, 21.5, 46.5, 64.0.
    ''' </summary>
    Private Dim XLeftLabel As Double = 4.0R
    Private Dim XLeftValue As Double = 21.5R
    Private Dim XRightLabel As Double = 46.5R
    Private Dim XRightValue As Double = 64.0R
    ''' <summary>
    ''' Shared, so one printer object serves every MainMenu in the process. It is Nothing until some
    ''' code assigns it.
    ''' </summary>
    Private Shared ExpressPrinter As Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer

    ''' <summary>
    ''' A single reference shared by all instances. It is written in the constructor, so it always
    ''' names the most recently constructed MainMenu, even after that control is disposed.
    ''' </summary>
    Private Shared _currentInstance As MainMenu

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' The UserControl base constructor must finish before any field on this instance is
        ' touched. VB runs the field initializers at this point.
        MyBase.New()

        ' The shared field is set before InitializeComponent and the call to
        ' Form_Initialize. Anything reached during that setup that reads _currentInstance
        ' therefore gets this control and not an earlier one. Building a second MainMenu replaces
        ' the reference, so only the most recently built instance is reachable this way.
        _currentInstance = Me

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Call Form_Initialize()

    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call. When it is False, the call comes
        ' from finalization and managed components must not be touched. AndAlso skips
        ' components.Dispose whenever the container was never created.
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs whichever branch was taken above. It releases the control's window
        ' handle and its child controls, so it must not be skipped or moved ahead of the component
        ' cleanup.
        MyBase.Dispose(Disposing)
    End Sub

End Class
