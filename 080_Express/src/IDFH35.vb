Imports Microsoft.VisualBasic.Compatibility

Friend Class IDFH35
    Inherits System.Windows.Forms.Form
    '*******************************************************************************
    'National Weather Service HYDRO-35
    '*******************************************************************************

    Private Sub Cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CANCEL.Click
        ' H35 drops to 0 on cancel and on every close; activation and OK set it back to 1.
        H35 = 0
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub IDFH35_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        H35 = 1
    End Sub

    Private Sub IDFH35_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim idfform As IDFH35
        idfform = Me
        ' Centres the form on the primary screen; only X and Y are applied, so the designed size
        ' is kept.
        idfform.SetBounds(CInt(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)), CInt(VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)), 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)
        ' Set Units Notes
        Dim strNote As String = CStr(IIf(UnitConvertersManager.IsSI, My.Resources.ExpressApp_centimeters, My.Resources.ExpressApp_inches))
        ' The resource text has a placeholder that receives centimeters or inches, depending on
        ' UnitConvertersManager.IsSI.
        Label_UnitNote.Text = String.Format(My.Resources.Idfwest_Idfh35_LabelUnitNote_Text, strNote)
    End Sub

    Private Sub IDFH35_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Every close, including the one OK_Click triggers, passes through the cancel handler and
        ' leaves H35 at 0.
        Cancel_Click(eventSender, eventArgs)
    End Sub

    Private Sub OK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK.Click
        Dim vMax As Single
        Dim J As Short

        IDFType = ExpressEnums.EnumIDFType.ExpressApp_FHA
        H35 = 1

        'Get Values

        MIN5(2).Value = HHVal(MIN25.Text)
        MIN15(2).Value = HHVal(MIN215.Text)
        MIN60(2).Value = HHVal(MIN260.Text)
        ' Indexes 2 and 8 are the only user inputs; every other index is derived or zeroed below.
        MIN5(8).Value = HHVal(MIN1005.Text)
        MIN15(8).Value = HHVal(MIN10015.Text)
        MIN60(8).Value = HHVal(MIN10060.Text)

        'Error check
        For J = 2 To 8 Step 6 'ie: values 2 and 8

            ' J takes only the values 2 and 8. A non-positive depth at index 2 exits before index
            ' 8 is checked, and focus goes to the first box of the failing group. Positive values
            ' are also needed because the fit takes logarithms of them.
            If MIN5(J).EngValue <= 0 Or MIN15(J).EngValue <= 0 Or MIN60(J).EngValue <= 0 Then
                Msg = My.Resources.Idfh35_Precipitation_value_s__is_out_of_realistic_range_
                MsgBox(Msg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Resources.ExpressApp_Data_Error)
                Select Case J
                    Case 2
                        MIN25.Focus()
                        Exit Sub
                    Case 8
                        MIN1005.Focus()
                        Exit Sub
                End Select
            End If

        Next J
        ' Zeroing indexes 1 and 3 makes the fit loop skip them, so their D, E and B results are
        ' stored as 0.
        MIN5(1).EngValue = 0
        MIN15(1).EngValue = 0
        MIN60(1).EngValue = 0
        MIN5(3).EngValue = 0
        MIN15(3).EngValue = 0
        MIN60(3).EngValue = 0
        For J = 1 To 8
            ' All of MIN30 is cleared because only indexes 2 and 4 to 8 are rewritten below.
            MIN30(J).EngValue = 0
        Next


        '*******************************************************************************
        '*
        '*** Interpolations for the values for 5-, 15-, and 60-minutes
        '*** using the official homogeneous real world
        '*** interpolations of HYDRO-35
        '*******************************************************************************

        '3     10.- AND 60.-MINUTE POINT-RAINFALL

        For J = 4 To 7
            MIN5(J).EngValue = 0
            MIN15(J).EngValue = 0
            MIN60(J).EngValue = 0
        Next J


        '*** Computing interpolated values ***


        '3.1 2-YEAR RAINFALL

        MIN5(4).EngValue = (CDbl(0.278) * MIN5(8).EngValue + CDbl(0.674) * MIN5(2).EngValue)
        ' Each middle index blends index 8 and index 2 with fixed weights. For example, index 2 =
        ' 0.5 and index 8 = 1.0 give index 4 = 0.278*1.0 + 0.674*0.5 = 0.615 and index 7 = 0.835 +
        ' 0.073 = 0.908.
        MIN5(5).EngValue = (CDbl(0.449) * MIN5(8).EngValue + CDbl(0.496) * MIN5(2).EngValue)
        MIN5(6).EngValue = (CDbl(0.669) * MIN5(8).EngValue + CDbl(0.293) * MIN5(2).EngValue)
        MIN5(7).EngValue = (CDbl(0.835) * MIN5(8).EngValue + CDbl(0.146) * MIN5(2).EngValue)

        ' The 15- and 60-minute arrays use the same weights as the 5-minute one.
        MIN15(4).EngValue = (CDbl(0.278) * MIN15(8).EngValue + CDbl(0.674) * MIN15(2).EngValue)
        MIN15(5).EngValue = (CDbl(0.449) * MIN15(8).EngValue + CDbl(0.496) * MIN15(2).EngValue)
        MIN15(6).EngValue = (CDbl(0.669) * MIN15(8).EngValue + CDbl(0.293) * MIN15(2).EngValue)
        MIN15(7).EngValue = (CDbl(0.835) * MIN15(8).EngValue + CDbl(0.146) * MIN15(2).EngValue)

        MIN60(4).EngValue = (CDbl(0.278) * MIN60(8).EngValue + CDbl(0.674) * MIN60(2).EngValue)
        MIN60(5).EngValue = (CDbl(0.449) * MIN60(8).EngValue + CDbl(0.496) * MIN60(2).EngValue)
        MIN60(6).EngValue = (CDbl(0.669) * MIN60(8).EngValue + CDbl(0.293) * MIN60(2).EngValue)
        MIN60(7).EngValue = (CDbl(0.835) * MIN60(8).EngValue + CDbl(0.146) * MIN60(2).EngValue)

        For J = 1 To 8
            Select Case J

                Case 2, 4, 5, 6, 7, 8

                    ' The 30-minute value is a blend of the 60- and 15-minute values. For example,
                    ' 2.0 and 1.0 give 0.98 + 0.51 = 1.49.
                    MIN30(J).EngValue = (CDbl(0.49) * MIN60(J).EngValue + CDbl(0.51) * MIN15(J).EngValue)

            End Select
        Next J

        For J = 1 To 8
            Select Case J

                Case 2, 4, 5, 6, 7, 8

                    ' The 15- and 30-minute values are multiplied by 4 and 2, bringing them onto
                    ' the 60-minute basis; the 5-minute value is scaled by InchPerFt and the
                    ' 60-minute value is left as is.
                    MIN5(J).EngValue = MIN5(J).EngValue * InchPerFt
                    MIN15(J).EngValue = MIN15(J).EngValue * 4
                    MIN30(J).EngValue = MIN30(J).EngValue * 2

            End Select
        Next J

        ' ** I * D * F * C * U * R * V * E * S ** 
        '*** IDFC Subroutine ***

        Dim I As Short
        Dim T3 As Single
        Dim T2 As Single
        Dim T1 As Object
        Dim X3 As Single
        Dim X2 As Single
        Dim X1 As Single
        Dim Slope1 As Single
        Dim E4 As Single
        Dim Slope As Single
        Dim LogB As Single
        Dim B4 As Single

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        'Calculating Durations
        For I = 1 To 8
            ' Indexes 1 and 3 fail this test and fall to the Else branch. MIN5 is not checked, but
            ' it is positive for every fitted index because it derives from positive inputs.
            If MIN15(I).EngValue > 0 And MIN30(I).EngValue > 0 And MIN60(I).EngValue > 0 Then

                vMax = 0.1
                ' vMax starts at 0.1 and rises by 0.1. Each pass compares the log-log slope of the
                ' 5-to-30 segment with that of the 30-to-60 segment, using durations shifted by
                ' vMax, and stops once the first slope is at least the second.
                Do
                    ' If no offset up to 1000 works, the whole OK is abandoned. Indexes already
                    ' processed keep the D, E and B values stored for them.
                    If vMax > 1000 Then
                        Msg = My.Resources.ExpressApp_No_Solution__Values_may_be_non_uniform_or_unrealistic__Values_should_increase_with_return_period_
                        MsgBox(Msg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Resources.ExpressApp_Data_Error)
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        MIN25.Focus()
                        Exit Sub
                    End If
                    X1 = Math.Log(5 + vMax)
                    T1 = Math.Log(MIN5(I).EngValue)
                    X2 = Math.Log(30 + vMax)
                    T2 = Math.Log(MIN30(I).EngValue)
                    X3 = Math.Log(60 + vMax)
                    T3 = Math.Log(MIN60(I).EngValue)

                    Slope1 = (T1 - T2) / (X2 - X1)
                    E4 = (T2 - T3) / (X3 - X2)

                    ' Slope equals E4, so the fitted exponent is the 30-to-60 segment slope at the
                    ' chosen offset.
                    Slope = (T2 - T3) / (X3 - X2)

                    If Slope1 >= E4 Then Exit Do
                    vMax = vMax + 0.1F
                Loop While vMax <= 1001

                ' B4 is chosen so that the 60-minute point lies exactly on log(value) = LogB -
                ' Slope*log(t + vMax).
                LogB = Slope * X3 + T3
                B4 = CSng(Math.Exp(LogB))
            Else
                vMax = 0
                Slope = 0
                LogB = 0
                B4 = 0
            End If

            ' Index 4 is stored into D5/E5/B5 and index 5 into D10/E10/B10, and so on; the
            ' suffixes do not follow the index.
            Select Case I

                Case 1
                    D1.EngValue = vMax
                    E1.EngValue = Slope
                    B1.EngValue = B4

                Case 2
                    D2.EngValue = vMax
                    E2.EngValue = Slope
                    B2.EngValue = B4

                Case 3
                    D3.EngValue = vMax
                    E3.EngValue = Slope
                    B3.EngValue = B4

                Case 4
                    D5.EngValue = vMax
                    E5.EngValue = Slope
                    B5.EngValue = B4

                Case 5
                    D10.EngValue = vMax
                    E10.EngValue = Slope
                    B10.EngValue = B4

                Case 6
                    D25.EngValue = vMax
                    E25.EngValue = Slope
                    B25.EngValue = B4

                Case 7
                    D50.EngValue = vMax
                    E50.EngValue = Slope
                    B50.EngValue = B4

                Case 8
                    D100.EngValue = vMax
                    E100.EngValue = Slope
                    B100.EngValue = B4

            End Select
        Next I
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()

        ' Reached only after every index has been fitted and stored, since any failure earlier
        ' exits the Sub.
        IDFCOEFF.ShowDialog()

    End Sub

    ''' <summary>
    ''' Clears the six boxes and returns focus to the first one. The array entries zeroed here are
    ''' all overwritten or re-zeroed on the next OK, so they do not affect the fit.
    ''' </summary>
    Private Sub RESET_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RESET_Renamed.Click
        MIN5(1).EngValue = 0
        MIN25.Text = String.Empty
        MIN15(1).EngValue = 0
        MIN215.Text = String.Empty
        MIN60(1).EngValue = 0
        MIN260.Text = String.Empty
        MIN5(6).EngValue = 0
        MIN1005.Text = String.Empty
        MIN15(6).EngValue = 0
        MIN10015.Text = String.Empty
        MIN60(6).EngValue = 0
        MIN10060.Text = String.Empty
        MIN25.Focus()
    End Sub
End Class
