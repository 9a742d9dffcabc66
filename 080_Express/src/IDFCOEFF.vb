' Defines the designer-built part of a Windows Forms dialog: it declares the buttons, tab
' controls, a HydroPictureBox, file dialogs and an image list, then keeps private flags and
' Single-precision plotting values that the rest of the form shares. The constructor builds the
' controls, and Dispose releases them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class IDFCOEFF
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		' The base Form is constructed first so that InitializeComponent can build and attach the
		' declared controls to an existing form.
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Managed components are released only on an explicit dispose; the Nothing check covers a
		' form whose container was never created.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base Form is disposed in both cases, whether or not components were released.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents _TabCoeff_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents _TabCoeff_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents TabCoeff As System.Windows.Forms.TabControl
	Public WithEvents CLEARBUT As System.Windows.Forms.Button
	Public WithEvents UPDATEBUT As System.Windows.Forms.Button
	Public WithEvents CANCEL As System.Windows.Forms.Button
	Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents CANCELTABLE As System.Windows.Forms.Button
	Public WithEvents UPDATETABLE As System.Windows.Forms.Button
	Public WithEvents CLEARTABLE As System.Windows.Forms.Button
	Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents Pic As HydroPictureBox
	Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
	''' <summary>
	''' These dialogs are declared without WithEvents, so no Handles clauses can attach to their
	''' events.
	''' </summary>
	Public CMDialog1Open As System.Windows.Forms.OpenFileDialog
	Public CMDialog1Save As System.Windows.Forms.SaveFileDialog
	Public WithEvents OKIDF As System.Windows.Forms.Button
	Public WithEvents OPENIDF As System.Windows.Forms.Button
	Public WithEvents SAVEIDF As System.Windows.Forms.Button
	Public WithEvents IDFPRINT As System.Windows.Forms.Button
	Public WithEvents _TabCoeff_ImageList As System.Windows.Forms.ImageList
#End Region
	''' <summary>
	''' These Boolean flags start as False when the form is created.
	''' </summary>
	Dim JustStarting As Boolean
	Dim GraphOn As Boolean
	Dim Edited As Boolean

    ''' <summary>
    ''' Single fields start at 0 until code assigns them.
    ''' </summary>
    Dim YMAXV, YMINV, XMINV, XMAXV As Single
    Dim DATUM, HT, Ix, Iy, PlotBottom As Single
    Dim SX1, SY1, SY2, SX2, IncV, YScaleTicks, YSCALE As Single
    Dim F, D, B, E, LnTCX As Single
    Dim LColor As System.Drawing.Color
    Dim TCX, InterYScale As Single

	Dim T As Single
	Dim PADX As Single
	''' <summary>
	''' Short fields hold 16-bit values from -32768 to 32767.
	''' </summary>
	Dim StartY As Short
	Dim LIMIT As Short
	Dim SCX As Single


End Class
