' Runs a modal print-options dialog whose choices live in shared print settings that other code
' reads after the dialog closes. Activated loads the mono and landscape boxes from those settings,
' Print copies four boxes back and closes with OK, and Cancel sets CancelPrint and closes. Any
' close that is not OK goes through the Cancel handler, so CancelPrint ends True unless Print was
' pressed.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support

Partial Friend Class GRAPHPRINT
	Inherits System.Windows.Forms.Form
	
	Private Sub CANCELBUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CANCELBUT.Click
		' Callers check this flag to decide whether to print at all.
		CancelPrint = True
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub
	
	Private Sub GRAPHPRINT_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' Activated fires whenever the form regains focus, so these two boxes are reloaded from
		' the shared values each time; NUMERICAL and GRAFF are not loaded here.
		MONO.Checked = PrintMono
		LANDSCAPE.CheckState = PrintLandscape
	End Sub
	
	Private Sub GRAPHPRINT_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		' Centres the form on the primary screen: (screen size - form size) / 2, worked in twips
		' and converted back to pixels; only the location is changed.
		Me.SetBounds(CInt(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)), CInt(VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)), 0, 0, System.Windows.Forms.BoundsSpecified.Location)

	End Sub
	
	Private Sub GRAPHPRINT_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		' Closing from the title bar or by other means leaves DialogResult unset, so it is routed
		' through Cancel and CancelPrint becomes True.
		If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then CANCELBUT_Click(CANCELBUT, New System.EventArgs())
	End Sub
	
	Private Sub LANDSCAPE_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LANDSCAPE.CheckStateChanged

	End Sub

	Private Sub PRINTBUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PRINTBUT.Click
		CancelPrint = False

		PrintMono = MONO.Checked
		' Stores the CheckState value, not a Boolean, which Activated assigns straight back to
		' LANDSCAPE.CheckState.
		PrintLandscape = LANDSCAPE.CheckState
		PrintNumerical = NUMERICAL.CheckState
		PrintGraph = GRAFF.CheckState

		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()

	End Sub
End Class
