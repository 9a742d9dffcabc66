Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class FAA
	Inherits System.Windows.Forms.Form
	Dim FieldsLoaded As Boolean
	''' <summary>
	''' Each input is stored as soon as it passes its check. A later failure, such as a bad slope,
	''' still leaves the new flow length saved.
	''' </summary>
	Private Sub COMPUTEBUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles COMPUTEBUT.Click
		Dim X As Single
		INeedSaved = True
		If HHVal(FlowLength.Text) <= 0 Then
			Msg = My.Resources.ExpressApp_Flow_Length_must_be_greater_than_0
			MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
			FlowLength.Focus()
			Exit Sub
		Else
			SHALLOWFL(Sc, 1).Value = HHVal(FlowLength.Text)
		End If
		If HHVal(Slope.Text) <= 0 Then
			Msg = My.Resources.ExpressApp_Slope_must_be_greater_than_0
			MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
			Slope.Focus()
			Exit Sub
		Else
			SHALLOWSLOPE(Sc, 1) = HHVal(Slope.Text)
		End If
		' C must lie strictly between 0 and 1, so 0 and 1 themselves are rejected.
		If HHVal(RUNOFFC.Text) <= 0 Or HHVal(RUNOFFC.Text) >= 1 Then
			Msg = My.Resources.FAA_Invalid_Runoff_Coefficient
			MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
			RUNOFFC.Focus()
			Exit Sub
		End If
		' This uses EngValue rather than Value. Example: C = 0.5 and EngValue = 100 give 1.8 × 0.6
		' × 10 = 10.8. With slope 8, dividing by 8^0.333 (about 2) gives roughly 5.4.
		X = CSng(1.8 * (1.1 - HHVal(RUNOFFC.Text)) * Math.Pow(SHALLOWFL(Sc, 1).EngValue, 0.5))
		X = CSng(X / (Math.Pow(SHALLOWSLOPE(Sc, 1), 0.333)))
		If X < 0 Then X = 0
		' CShort rounds to the nearest whole number, with ties going to even, and overflows above
		' 32767. The coefficient is saved to CN only after a successful computation.
		TC(Sc) = CShort(X)
		ComputedTc.Text = VB6.Format(TC(Sc), "0")
		CN(Sc) = HHVal(RUNOFFC.Text)
	End Sub
	Private Sub EXITBUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EXITBUT.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
	End Sub
	Private Sub FlowLength_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FlowLength.Enter
		FlowLength.SelectAll()
	End Sub
	Private Sub FAA_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' The fields are refilled from the stored values the first time the form is activated after
		' it is shown. The computed Tc is cleared so that any figure shown comes from a Compute press.
		If FieldsLoaded Then Exit Sub
		FieldsLoaded = True
		' A box is left blank when its stored value is not positive.
		If SHALLOWFL(Sc, 1).EngValue > 0 Then
			FlowLength.Text = CStr(SHALLOWFL(Sc, 1).Value)
		Else
			FlowLength.Text = String.Empty
		End If
		If SHALLOWSLOPE(Sc, 1) > 0 Then
			Slope.Text = CStr(SHALLOWSLOPE(Sc, 1))
		Else
			Slope.Text = String.Empty
		End If
        RUNOFFC.Text = VB6.Format(CN(Sc), UnitFormat)
        ComputedTc.Text = String.Empty
    End Sub
    Private Sub FAA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Locate the form on the screen
        Me.SetBounds(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2), VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2), 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)

        Label_FlowLength.Text = String.Format(My.Resources.FAA_LabelFlowLength_Text, UnitFeet)
    End Sub
    Private Sub FAA_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Clearing the flag makes the next showing refill the fields. The exit handler then sets
        ' DialogResult to Cancel.
        FieldsLoaded = False
        EXITBUT_Click(EXITBUT, New System.EventArgs())
    End Sub
    Private Sub RUNOFFC_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RUNOFFC.Enter
        RUNOFFC.SelectAll()
    End Sub
    Private Sub SLOPE_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Slope.Enter
        Slope.SelectAll()
    End Sub
End Class
