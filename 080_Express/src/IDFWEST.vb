' Collects four rainfall values and an average elevation and turns them into IDF coefficients for
' eight return-period slots indexed 1 to 8. OK_Click validates the input and derives 60-minute
' depths for slots 2 and 4 to 8 from empirical formulas. It scales those depths to 5, 15 and 30
' minutes, then fits D, E and B for each slot and stores them in the D, E and B fields. These
' fields and the shared MIN5, MIN15, MIN30 and MIN60 arrays must be filled before IDFCOEFF is
' shown, which is why that dialog opens last.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support
Friend Class IDFWEST
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears the NOAA flag and closes with a Cancel result.
    ''' </summary>
    Private Sub Cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CANCEL.Click

        NOAA = 0

        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()

    End Sub

	''' <summary>
	''' Sets NOAA to 1 each time the form gains focus.
	''' </summary>
	Private Sub IDFWEST_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        NOAA = 1
    End Sub

	''' <summary>
	''' Centres the form by converting screen and form sizes to twips and back, setting only X and
	''' Y. It then fills the unit labels with centimetres or inches, depending on whether SI units
	''' are active.
	''' </summary>
	Private Sub IDFWEST_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        With Me
            Dim leftPos = (VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(.Width)) / 2
            Dim topPos = (VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(.Height)) / 2
            .SetBounds(VB6.TwipsToPixelsX(leftPos), VB6.TwipsToPixelsY(topPos), 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
        End With

        Dim centimeters As String = IIf(UnitConvertersManager.IsSI, My.Resources.ExpressApp_centimeters, My.Resources.ExpressApp_inches)
        Me.Label_UnitNote.Text = String.Format(My.Resources.Idfwest_Idfh35_LabelUnitNote_Text, centimeters)
        Me.Label_AveElev.Text = String.Format(My.Resources.Idfwest_LabelAveElev_Text, UnitFeet)
    End Sub

    ''' <summary>
    ''' Runs the cancel handler whenever the form closes, whichever way it was closed.
    ''' </summary>
    Private Sub IDFWEST_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Cancel_Click(sender, e)
    End Sub

    Private Sub OK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK.Click

        NOAA = 1
        IDFType = ExpressEnums.EnumIDFType.ExpressApp_FHA

        Dim D60zz10, D60zz2, D60zz100 As Single
        Dim EVal As Single
        Dim HRTEN, HRTWO, HRONEHUN, HRTWOHALF As Object
        ' Each entry is parsed with HHVal and divided by the intensity unit factor, so later
        ' arithmetic works in a single unit system.
        HRTEN = HHVal(HR61.Text) / IntensityInhr2Cmhr.Factor
        HRTWO = HHVal(HR66.Text) / IntensityInhr2Cmhr.Factor
        HRONEHUN = HHVal(HR241.Text) / IntensityInhr2Cmhr.Factor
        HRTWOHALF = HHVal(HR246.Text) / IntensityInhr2Cmhr.Factor
        ' Rejects any zero or negative entry, or a missing elevation, before any shared array is
        ' modified.
        If HRTEN <= 0 Or HRTWO <= 0 Or HRONEHUN <= 0 Or HRTWOHALF <= 0 Or Val(ELEV.Text) <= 0 Then
            Msg = My.Resources.Idfwest_Value_s__out_of_realistic_range_
            MsgBox(Msg, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, My.Resources.ExpressApp_Data_Error)
            HR61.Focus()
            Exit Sub
        End If

        Dim Depth2, Depth100 As Object
        Dim TC60L As Object
        Dim Slope As Single

        ' Zeroing slots 1 and 3 makes them fail the positive-value test below, so their D, E and B
        ' all come out as zero.
        MIN5(1).EngValue = 0
        MIN15(1).EngValue = 0
        MIN60(1).EngValue = 0
        MIN5(3).EngValue = 0
        MIN15(3).EngValue = 0
        MIN60(3).EngValue = 0

        Dim J As Short

        For J = 1 To 8
            MIN30(J).EngValue = 0
        Next J
        For J = 4 To 7
            MIN5(J).EngValue = 0
            MIN15(J).EngValue = 0
            MIN60(J).EngValue = 0
        Next J

        '/* USE FHA METHOD */
        Depth2 = 0.218 + 0.709 * HRTEN * (HRTEN / HRONEHUN)
        Depth100 = 1.897 + 0.439 * HRTWO * (HRTWO / HRTWOHALF) _
            - 0.008000001 * (HHVal(ELEV.Text) / LengthFt2M.Factor / 100)

        MIN60(2).EngValue = CSng(Depth2)
        ' Intermediate slots are interpolated between the two depths. For example, Depth2 = 1 and
        ' Depth100 = 2 give TC60L ≈ 0.204, slot 4 ≈ 1.249 and slot 7 ≈ 0.837 + 1 = 1.837. Slot 8
        ' equals 4.9 × TC60L above Depth2, which is Depth100.
        TC60L = (Depth100 - Depth2) / (4.9)

        MIN60(4).EngValue = CSng(MIN60(2).EngValue + 1.22 * TC60L)
        MIN60(5).EngValue = CSng(MIN60(2).EngValue + 2.15 * TC60L)
        MIN60(6).EngValue = CSng(MIN60(2).EngValue + 3.2 * TC60L)
        MIN60(7).EngValue = CSng(MIN60(2).EngValue + 4.1 * TC60L)
        MIN60(8).EngValue = CSng(Depth100)

        ' Derives the 5-, 30- and 15-minute values as fixed multiples of each 60-minute depth,
        ' only for the slots that have one.
        For J = 1 To 8
            Select Case J
                Case 2, 4, 5, 6, 7, 8
                    MIN5(J).EngValue = MIN60(J).EngValue * 0.29 * InchPerFt
                    MIN30(J).EngValue = MIN60(J).EngValue * 0.79 * 2
                    MIN15(J).EngValue = MIN60(J).EngValue * 0.57 * 4
            End Select
        Next J

        Cursor = Cursors.WaitCursor
        For J = 1 To 8

            ' A slot is fitted only when all its duration values are positive, because the
            ' logarithms below need positive input.
            If MIN15(J).EngValue > 0 And MIN30(J).EngValue > 0 And MIN60(J).EngValue > 0 Then
                D60zz10 = 0.1
                Dim D5T, D30T, D60T, X30D, X60D, X10D As Single
                Dim X5D As Object
                ' Steps the offset D up by 0.1, starting at 0.1, until the log-log drop from 5 to
                ' 30 minutes is at least the drop from 30 to 60 minutes. If D passes 1000 without
                ' that happening, the fit is abandoned and the user is sent back to the first
                ' field.
                Do
                    If D60zz10 > 1000 Then
                        Msg = My.Resources.ExpressApp_No_Solution__Values_may_be_non_uniform_or_unrealistic__Values_should_increase_with_return_period_
                        MsgBox(Msg, MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, My.Resources.ExpressApp_Data_Error)
                        Cursor = Cursors.Default
                        HR61.Focus()
                        Exit Sub
                    End If
                    'solution for duration of 5, 30 and 60
                    D5T = CType(Math.Log(5 + D60zz10), Single)
                    X5D = Math.Log(CDbl(MIN5(J).EngValue))
                    D30T = CType(Math.Log(30 + D60zz10), Single)
                    X30D = CType(Math.Log(CDbl(MIN30(J).EngValue)), Single)
                    D60T = CType(Math.Log(60 + D60zz10), Single)
                    X60D = CType(Math.Log(CDbl(MIN60(J).EngValue)), Single)
                    ' Both quantities are declines in log value per unit of log(duration + D), so
                    ' their signs are flipped relative to the raw slopes.
                    Slope = (X5D - X30D) / (D30T - D5T)
                    X10D = (X30D - X60D) / (D60T - D30T)
                    EVal = (X30D - X60D) / (D60T - D30T)
                    If Slope >= X10D Then Exit Do
                    D60zz10 = D60zz10 + 0.1!
                Loop While D60zz10 <= 1001
                ' Solves ln x60 = ln B − E·ln(60 + D) for B, so B = x60·(60 + D)^E. For example,
                ' with D = 10 this gives B = MIN60 × 70^E.
                D60zz2 = EVal * D60T + X60D
                D60zz100 = Math.Exp(D60zz2)
            Else
                D60zz10 = 0
                EVal = 0
                D60zz2 = 0
                D60zz100 = 0
            End If
            ' Maps loop slot J to the named fields, so slots 4 to 8 land in the 5, 10, 25, 50 and
            ' 100 fields.
            Select Case J
                Case 1
                    D1.EngValue = D60zz10 : E1.EngValue = EVal : B1.EngValue = D60zz100
                Case 2
                    D2.EngValue = D60zz10 : E2.EngValue = EVal : B2.EngValue = D60zz100
                Case 3
                    D3.EngValue = D60zz10 : E3.EngValue = EVal : B3.EngValue = D60zz100
                Case 4
                    D5.EngValue = D60zz10 : E5.EngValue = EVal : B5.EngValue = D60zz100
                Case 5
                    D10.EngValue = D60zz10 : E10.EngValue = EVal : B10.EngValue = D60zz100
                Case 6
                    D25.EngValue = D60zz10 : E25.EngValue = EVal : B25.EngValue = D60zz100
                Case 7
                    D50.EngValue = D60zz10 : E50.EngValue = EVal : B50.EngValue = D60zz100
                Case 8
                    D100.EngValue = D60zz10 : E100.EngValue = EVal : B100.EngValue = D60zz100
            End Select
        Next
        Cursor = Cursors.Default

        ' The coefficient dialog is shown only after this form has closed with an OK result.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
        Call IDFCOEFF.ShowDialog()

    End Sub

    ''' <summary>
    ''' Clears the input boxes and zeroes slots 1 and 6 of the 5-, 15- and 60-minute arrays.
    ''' </summary>
    Private Sub RESET_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RESET_Renamed.Click

        MIN5(1).EngValue = 0
        MIN15(1).EngValue = 0
        MIN60(1).EngValue = 0

        HR61.Text = String.Empty
        HR66.Text = String.Empty
        HR241.Text = String.Empty
        HR246.Text = String.Empty
        MIN5(6).EngValue = 0
        MIN15(6).EngValue = 0
        MIN60(6).EngValue = 0
        ELEV.Text = String.Empty
        HR61.Focus()

    End Sub
End Class
