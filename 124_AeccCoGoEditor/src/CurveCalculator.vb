' Implements a circular-curve calculator dialog that keeps one curve as two stored values, the
' central angle in radians and the radius, and shows the derived tangent, arc, chord, degree of
' curvature, external distance and middle ordinate. Each text box is committed by pressing Enter
' or by leaving it. Its handler turns a real change into a new radius or angle and then calls
' FillText. FillText rebuilds every derived value from radius and angle, rewrites all boxes and
' caches the text it wrote. The hold radio buttons choose whether the angle or the radius stays
' fixed when a dependent length is entered.
Imports System.Math

Public Class CurveCalculator

#Region "Member Data"

    ''' <summary>
    ''' True when the angle is held, so an entered length solves for the radius; False when the
    ''' radius is held and the angle is solved instead. It is set only by RadioStatus.
    ''' </summary>
    Private bDelta As Boolean = True
    ''' <summary>
    ''' Central angle in radians, as the formulas in FillText (arc = R × Δ) require.
    ''' </summary>
    Private dDelta As Double = 0
    Private dRadius As Double = 0
    Private dTangent As Double = 0
    Private dArcLen As Double = 0
    Private dChordLen As Double = 0
    Private dDocArc As Double = 0
    Private dDocChord As Double = 0
    Private dExternal As Double = 0
    Private dMidOrd As Double = 0

    ''' <summary>
    ''' Cached display strings, written by FillText after formatting. Each handler compares its box
    ''' text against its cache so that a commit with untouched text does nothing. Only one of
    ''' strDocArc and strDocChord is refreshed per FillText, matching the curvature definition
    ''' currently selected.
    ''' </summary>
    Private strDelta As String = ""
    Private strRadius As String = ""
    Private strTangent As String = ""
    Private strArcLen As String = ""
    Private strChordLen As String = ""
    Private strDocArc As String = ""
    Private strDocChord As String = ""
    Private strExternal As String = ""
    Private strMidOrd As String = ""

    ' whether the delta angle is in decimal degrees or d.ms string format
    Private bDeltaIsDecimal As Boolean = False

    ''' <summary>
    ''' Numeric changes no larger than this are ignored. For example, typing "100" over a displayed
    ''' "100.00" differs as text but not in value, so nothing is recomputed.
    ''' </summary>
    Private Const dTolerance As Double = 0.0001

#End Region

#Region "Construction Methods"

    ''' <summary>
    ''' InitializeComponent implies a designer-generated partial of this class that owns the
    ''' controls. Any error during setup is swallowed, so the form still opens.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            ' Set default selection
            CurvatureDropDown.SelectedIndex = 0
            ' Setting Checked raises CheckedChanged only when the value actually changes. The
            ' explicit RadioStatus call below makes sure the fonts and bDelta are set either way.
            DeltaHold.Checked = True
            RadioStatus()

            ' Fill in default values
            FillText()
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Switches the hold to the kind of value being supplied, then feeds the string through the
    ''' same path as user typing. The parameter hides the bDelta field; the field itself is updated
    ''' by RadioStatus.
    ''' </summary>
    Public Sub ImportData(ByVal sVal As String, ByVal bDelta As Boolean)

        DeltaHold.Checked = bDelta
        RadiusHold.Checked = Not bDelta
        RadioStatus()

        If bDelta Then
            DeltaText.Text = sVal
            ' If the string equals the current display, or is within tolerance of the stored
            ' value, no recomputation happens.
            DeltaTextChanged()
        Else
            RadiusText.Text = sVal
            RadiusTextChange()
        End If

    End Sub

#End Region

#Region "GUI Updates"

    ''' <summary>
    ''' Every output is derived from dRadius and dDelta alone, so any length a handler stored is
    ''' overwritten by its recomputed value. Example: R = 100 and Δ = 90° give arc 157.08, tangent
    ''' 100, chord 141.42, external 41.42 and middle ordinate 29.29.
    ''' </summary>
    Private Sub FillText()

        Dim strPrec1 As String

        Try
            dArcLen = dRadius * dDelta
            dTangent = dRadius * Tan(dDelta / 2)
            dChordLen = 2 * dRadius * Sin(dDelta / 2)
            ' The external distance is updated only while 0 < cos(Δ/2) <= 1. At 180° it
            ' keeps its previous value, which avoids dividing by zero at 180°.
            If Cos(dDelta / 2) <= 1 And Cos(dDelta / 2) > 0 Then
                dExternal = dRadius * ((1 / Cos(dDelta / 2)) - 1)
            End If
            dMidOrd = dRadius * (1 - Cos(dDelta / 2))

            ' Degree of curvature needs a positive radius; with R = 0 both curvature values keep
            ' their previous contents.
            If dRadius > 0 Then
                ' Arc definition: the angle in degrees subtended by a 100-unit arc. R = 1000 gives
                ' 36000 / 6283.19 = 5.7296.
                dDocArc = 36000 / (2 * PI * dRadius)
                ' Chord definition: the angle subtended by a 100-unit chord, 2·asin(50/R) in
                ' degrees. R = 1000 gives 2 × 0.050021 rad = 5.7320.
                dDocChord = 2 * Asin(50 / dRadius) * 180 / PI
            End If

            Dim strPrec2 As String = ""
            ' The angle is redisplayed in the same form the user last typed, either decimal
            ' degrees or the string form parsed by Utilities.GetAngleFromString.
            If bDeltaIsDecimal Then
                strPrec2 = Autodesk.AutoCAD.Runtime.Converter.AngleToString( _
                                        dDelta, Autodesk.AutoCAD.Runtime.AngularUnitFormat.Degrees, _
                                        DialogBase.g_formatAnglePrec)
            Else
                strPrec2 = Utilities.RadianAngleToDegreeString(dDelta, DialogBase.g_formatAnglePrec)
            End If
            DeltaText.Text = strPrec2

            RadiusText.Text = Format(dRadius, DialogBase.g_formatDist)
            TangentText.Text = Format(dTangent, DialogBase.g_formatDist)
            ArcLengthText.Text = Format(dArcLen, DialogBase.g_formatDist)
            ChordText.Text = Format(dChordLen, DialogBase.g_formatDist)
            Dim strPrec3 As String = ""
            strPrec1 = Utilities.setPrecision(DialogBase.g_formatAnglePrec)
            ' Only the box for the selected definition is filled, and only its cache is refreshed.
            If CurvatureDropDown.SelectedIndex = 0 Then
                CurvatureText.Text = dDocArc.ToString(strPrec1)
                strDocArc = CurvatureText.Text
            Else
                CurvatureText.Text = dDocChord.ToString(strPrec1)
                strDocChord = CurvatureText.Text
            End If
            ExtText.Text = Format(dExternal, DialogBase.g_formatDist)
            MidText.Text = Format(dMidOrd, DialogBase.g_formatDist)
            ' These caches must be taken after the boxes are written. An Enter commit followed by
            ' the Leave event then sees identical text and does not apply the value twice.
            strDelta = DeltaText.Text
            strRadius = RadiusText.Text
            strTangent = TangentText.Text
            strArcLen = ArcLengthText.Text
            strChordLen = ChordText.Text
            strExternal = ExtText.Text
            strMidOrd = MidText.Text

        Catch
            ' An exception here leaves the boxes after the failing step holding their old text.
            Utilities.PrintError("FillGrid")
        End Try
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

    End Sub

    Private Sub DeltaHold_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeltaHold.CheckedChanged

        RadioStatus()

    End Sub

    Private Sub RadiusHold_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadiusHold.CheckedChanged

        RadioStatus()

    End Sub

    ''' <summary>
    ''' Resets the angle, radius and curvature boxes to regular and bolds whichever value is held.
    ''' Curvature is bolded with radius because it depends only on the radius.
    ''' </summary>
    Private Sub RadioStatus()
        ' This routine simply determines if bDelta is true or false
        DeltaText.Font = New System.Drawing.Font(DeltaText.Font, FontStyle.Regular)
        RadiusText.Font = New System.Drawing.Font(DeltaText.Font, FontStyle.Regular)
        CurvatureText.Font = New System.Drawing.Font(DeltaText.Font, FontStyle.Regular)

        If DeltaHold.Checked Then
            DeltaText.Font = New System.Drawing.Font(DeltaText.Font, FontStyle.Bold)
            bDelta = True
        ElseIf RadiusHold.Checked Then
            RadiusText.Font = New System.Drawing.Font(DeltaText.Font, FontStyle.Bold)
            CurvatureText.Font = New System.Drawing.Font(DeltaText.Font, FontStyle.Bold)
            bDelta = False
        End If
    End Sub

    ''' <summary>
    ''' Enter and leaving the box both commit through DeltaTextChanged.
    ''' </summary>
    Private Sub DeltaText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DeltaText.KeyPress
        If e.KeyChar = vbCr Then
            DeltaTextChanged()
        End If
    End Sub

    Private Sub DeltaText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeltaText.Leave
        DeltaTextChanged()
    End Sub

    ''' <summary>
    ''' Entering an angle always keeps the current radius, whatever the hold setting. Plain numbers
    ''' are read as decimal degrees by the AutoCAD converter, which returns radians. Anything else
    ''' goes to Utilities.GetAngleFromString. Text that neither accepts is cleared, and the stored
    ''' angle is unchanged.
    ''' </summary>
    Private Sub DeltaTextChanged()
        Try
            If IsNumeric(DeltaText.Text) Then ' decimal degrees
                ' The display format switches here even when the value turns out unchanged, so it
                ' applies at the next FillText.
                bDeltaIsDecimal = True

                Dim dNewDelta As Double = Autodesk.AutoCAD.Runtime.Converter.StringToAngle(DeltaText.Text, Autodesk.AutoCAD.Runtime.AngularUnitFormat.Degrees)
                If DeltaText.Text <> strDelta Then
                    If Abs(dNewDelta - dDelta) > dTolerance Then
                        dDelta = dNewDelta
                        FillText()
                    End If
                End If
            Else
                Dim newDeltaVal As Double = 0.0
                If Utilities.GetAngleFromString(DeltaText.Text, newDeltaVal) Then

                    bDeltaIsDecimal = False

                    ' Recalculate if value has changed
                    If DeltaText.Text <> strDelta Then
                        If Abs(newDeltaVal - dDelta) > dTolerance Then
                            dDelta = newDeltaVal
                            FillText()
                        End If
                    End If
                Else
                    DeltaText.Text = ""
                End If
            End If
        Catch
            Utilities.PrintError("deltaAngle")
        End Try
    End Sub

    Private Sub RadiusText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RadiusText.KeyPress
        If e.KeyChar = vbCr Then
            RadiusTextChange()
        End If
    End Sub

    Private Sub RadiusText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadiusText.Leave
        RadiusTextChange()
    End Sub

    ''' <summary>
    ''' Entering a radius always keeps the current angle. Non-numeric text is cleared and ignored.
    ''' </summary>
    Private Sub RadiusTextChange()
        Try
            If IsNumeric(RadiusText.Text) = False Then
                RadiusText.Text = ""
                Exit Sub
            End If
            If IsNumeric(RadiusText.Text) Then
                If RadiusText.Text <> strRadius Then
                    If Abs(CDbl(RadiusText.Text) - dRadius) > dTolerance Then
                        dRadius = CDbl(RadiusText.Text)
                        FillText()
                    End If
                End If
            End If
        Catch
            Utilities.PrintError("radius")
        End Try
    End Sub

    Private Sub CurvatureText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CurvatureText.KeyPress
        If e.KeyChar = vbCr Then
            CurvatureTextUpdate()
        End If

    End Sub

    Private Sub CurvatureText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CurvatureText.Leave
        CurvatureTextUpdate()
    End Sub

    ''' <summary>
    ''' Solves the radius from a degree of curvature under the selected definition and keeps the
    ''' angle. FillText then recomputes the curvature from that radius, so the box shows the rounded
    ''' recomputed value.
    ''' </summary>
    Private Sub CurvatureTextUpdate()

        If IsNumeric(CurvatureText.Text) = False Then
            CurvatureText.Text = ""
            Exit Sub
        End If

        If CurvatureDropDown.SelectedIndex = 1 Then
            Try
                If CurvatureText.Text <> strDocChord Then
                    If Abs(CDbl(CurvatureText.Text) - dDocChord) > dTolerance Then
                        dDocChord = CDbl(CurvatureText.Text)
                        ' The curvature in degrees is converted to radians and halved. D = 5.7320
                        ' gives sin(2.866°) = 0.05, so R = 50 / 0.05 = 1000.
                        Dim dSin As Double = Sin(dDocChord / 180 * PI / 2)
                        ' A zero sine, for example D = 0, leaves the radius as it was.
                        If dSin > 0 Or dSin < 0 Then
                            dRadius = Abs(50 / dSin)
                        End If
                        FillText()
                    End If
                End If
            Catch
                Utilities.PrintError("DegreeChord")
            End Try
        Else
            Try
                If CurvatureText.Text <> strDocArc Then
                    If Abs(CDbl(CurvatureText.Text) - dDocArc) > dTolerance Then
                        dDocArc = CDbl(CurvatureText.Text)
                        If dDocArc > 0 Then
                            ' Inverse of the arc-definition formula in FillText: D = 5.7296 gives
                            ' R = 36000 / (2π × 5.7296) ≈ 1000.
                            dRadius = 36000 / (2 * PI * dDocArc)
                        End If
                        FillText()
                    End If
                End If
            Catch
                Utilities.PrintError("DegreeArc")
            End Try
        End If

    End Sub

    Private Sub ArcLengthText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ArcLengthText.KeyPress
        If e.KeyChar = vbCr Then
            ArcLength()
        End If
    End Sub

    Private Sub ArcLengthText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ArcLengthText.Leave
        ArcLength()
    End Sub

    ''' <summary>
    ''' With the angle held, R = L / Δ; with the radius held, Δ = L / R. Example: Δ = 90° (π/2) and
    ''' L = 157.08 give R = 100. If the guard fails, only dArcLen changes, and FillText then
    ''' rewrites the arc from the old radius and angle.
    ''' </summary>
    Private Sub ArcLength()
        Try
            If IsNumeric(ArcLengthText.Text) = False Then
                ArcLengthText.Text = ""
                Exit Sub
            End If
            If IsNumeric(ArcLengthText.Text) Then
                If ArcLengthText.Text <> strArcLen Then
                    If Abs(CDbl(ArcLengthText.Text) - dArcLen) > dTolerance Then
                        dArcLen = CDbl(ArcLengthText.Text)
                        If bDelta Then
                            If dDelta > 0 Then
                                dRadius = dArcLen / dDelta
                            End If
                        Else
                            If dRadius > 0 Then
                                dDelta = dArcLen / dRadius
                            End If
                        End If
                        FillText()
                    End If
                End If
            End If
        Catch
            Utilities.PrintError("ArcDistance")
        End Try
    End Sub

    Private Sub ChordText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ChordText.KeyPress
        If e.KeyChar = vbCr Then
            ChordTextChanged()
        End If
    End Sub

    Private Sub ChordText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChordText.Leave
        ChordTextChanged()
    End Sub

    ''' <summary>
    ''' With the angle held, R = C / (2·sin(Δ/2)): C = 141.42 and Δ = 90° give 141.42 / 1.4142 =
    ''' 100. With the radius held, Δ = 2·asin(C/2R): R = 100 and C = 141.42 give 2 × 45° = 90°. Asin
    ''' never exceeds 90°, so a chord-derived angle is at most 180°.
    ''' </summary>
    Private Sub ChordTextChanged()
        Try
            If IsNumeric(ChordText.Text) = False Then
                ChordText.Text = ""
                Exit Sub
            End If
            If IsNumeric(ChordText.Text) Then
                If ChordText.Text <> strChordLen Then
                    If Abs(CDbl(ChordText.Text) - dChordLen) > dTolerance Then
                        dChordLen = CDbl(ChordText.Text)
                        If bDelta Then
                            If Sin(dDelta / 2) > 0 Then
                                dRadius = dChordLen / (2 * Sin(dDelta / 2))
                            End If
                        Else
                            If dRadius > 0 AndAlso Abs(dChordLen / 2 / dRadius) <= 1 Then
                                ' This requires the chord to be at most 2R; a longer one, for which
                                ' Math.Asin would return NaN, leaves the angle as it was.
                                dDelta = 2 * Asin(dChordLen / 2 / dRadius)
                            End If
                        End If
                        FillText()
                    End If
                End If
            End If
        Catch
            Utilities.PrintError("ChordDist")
        End Try
    End Sub

    Private Sub TangentText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TangentText.KeyPress
        If e.KeyChar = vbCr Then
            TangentTextChange()
        End If
    End Sub

    Private Sub TangentText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TangentText.Leave
        TangentTextChange()
    End Sub

    ''' <summary>
    ''' With the angle held, R = T / tan(Δ/2); the tan &gt; 0 guard excludes Δ = 0. With the radius
    ''' held, Δ = 2·atan(T/R): T = 100 and R = 100 give 2 × 45° = 90°. Atan keeps the result below
    ''' 180° for any tangent.
    ''' </summary>
    Private Sub TangentTextChange()
        Try
            If IsNumeric(TangentText.Text) = False Then
                TangentText.Text = ""
                Exit Sub
            End If
            If IsNumeric(TangentText.Text) Then
                If TangentText.Text <> strTangent Then
                    If Abs(CDbl(TangentText.Text) - dTangent) > dTolerance Then
                        dTangent = CDbl(TangentText.Text)
                        If bDelta Then
                            If Tan(dDelta / 2) > 0 Then
                                dRadius = dTangent / Tan(dDelta / 2)
                            End If
                        Else
                            If dRadius > 0 Then
                                dDelta = 2 * Atan(dTangent / dRadius)
                            End If
                        End If
                        FillText()
                    End If
                End If
            End If
        Catch
            Utilities.PrintError("TangentDistance")
        End Try
    End Sub

    Private Sub ExtText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ExtText.KeyPress
        If e.KeyChar = vbCr Then
            ExtTextChanged()
        End If
    End Sub

    Private Sub ExtText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExtText.Leave
        ExtTextChanged()
    End Sub

    ''' <summary>
    ''' With the angle held, R = E / (sec(Δ/2) − 1), and the cos &lt; 1 guard excludes Δ = 0. E =
    ''' 41.42 and Δ = 90° give 41.42 / 0.41421 = 100. With the radius held, Δ = 2·acos(R / (R + E)):
    ''' E = 41.42 and R = 100 give acos(0.7071) = 45°, so Δ = 90°.
    ''' </summary>
    Private Sub ExtTextChanged()
        Try
            If IsNumeric(ExtText.Text) = False Then
                ExtText.Text = ""
                Exit Sub
            End If
            If IsNumeric(ExtText.Text) Then
                If ExtText.Text <> strExternal Then
                    If Abs(CDbl(ExtText.Text) - dExternal) > dTolerance Then
                        dExternal = CDbl(ExtText.Text)
                        If bDelta Then
                            If Cos(dDelta / 2) < 1 Then
                                dRadius = dExternal / ((1 / Cos(dDelta / 2)) - 1)
                            End If
                        Else
                            If dRadius > 0 Then
                                dDelta = 2 * Acos(1 / (1 + dExternal / dRadius))
                            End If
                        End If
                        FillText()
                    End If
                End If
            End If
        Catch
            Utilities.PrintError("ExternalDist")
        End Try
    End Sub

    Private Sub MidText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MidText.KeyPress
        If e.KeyChar = vbCr Then
            MidTextChanged()
        End If
    End Sub

    Private Sub MidText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MidText.Leave
        MidTextChanged()
    End Sub

    ''' <summary>
    ''' With the angle held, R = M / (1 − cos(Δ/2)): M = 29.29 and Δ = 90° give 29.29 / 0.29289 =
    ''' 100. With the radius held, Δ = 2·acos((R − M)/R): R = 100 and M = 29.29 give acos(0.7071) =
    ''' 45°, so Δ = 90°.
    ''' </summary>
    Private Sub MidTextChanged()
        Try
            If IsNumeric(MidText.Text) = False Then
                MidText.Text = ""
                Exit Sub
            End If
            If IsNumeric(MidText.Text) Then
                If MidText.Text <> strMidOrd Then
                    If Abs(CDbl(MidText.Text) - dMidOrd) > dTolerance Then
                        dMidOrd = CDbl(MidText.Text)
                        If bDelta Then
                            If Cos(dDelta / 2) < 1 Then
                                dRadius = dMidOrd / (1 - Cos(dDelta / 2))
                            End If
                        Else
                            If dRadius > 0 AndAlso Abs((dRadius - dMidOrd) / dRadius) <= 1 Then
                                ' This requires the middle ordinate to be between 0 and 2R for
                                ' Acos to return a number; any other leaves the angle as it was.
                                dDelta = 2 * Acos((dRadius - dMidOrd) / dRadius)
                            End If
                        End If
                        FillText()
                    End If
                End If
            End If
        Catch
            Utilities.PrintError("MidOrd")
        End Try
    End Sub

    ''' <summary>
    ''' On load, solves once from whatever the chord box holds, with no cache or tolerance check.
    ''' That text was formatted by FillText, so the radius or angle is re-derived from a rounded
    ''' chord. With the initial zero angle and the angle held, the sine guard leaves the radius
    ''' alone.
    ''' </summary>
    Private Sub Calc_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IsNumeric(ChordText.Text) Then
            dChordLen = CDbl(ChordText.Text)
            If bDelta Then
                If Sin(dDelta / 2) > 0 Then
                    dRadius = dChordLen / (2 * Sin(dDelta / 2))
                End If
            Else
                If dRadius > 0 Then
                    dDelta = 2 * Asin(dChordLen / 2 / dRadius)
                End If
            End If
            FillText()
        End If
    End Sub

    ''' <summary>
    ''' Reinterprets the number already in the curvature box under the newly chosen definition and
    ''' solves a new radius from it. For example, 5.7296 read as a chord definition gives R = 50 /
    ''' sin(2.8648°) ≈ 1000.42, and FillText then shows 5.7296 again. Non-numeric text leaves
    ''' everything as it is.
    ''' </summary>
    Private Sub CurvatureDropDown_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CurvatureDropDown.SelectedIndexChanged
        If IsNumeric(CurvatureText.Text) = False Then
            Exit Sub
        End If
        If CurvatureDropDown.SelectedIndex = 1 Then
            Try
                dDocChord = CDbl(CurvatureText.Text)
                Dim dSin As Double = Sin(dDocChord / 180 * PI / 2)
                If dSin > 0 Or dSin < 0 Then
                    dRadius = Abs(50 / dSin)
                End If
                FillText()
            Catch
                Utilities.PrintError("DegreeChord")
            End Try
        Else
            Try
                dDocArc = CDbl(CurvatureText.Text)
                If dDocArc > 0 Then
                    dRadius = 36000 / (2 * PI * dDocArc)
                End If
                FillText()
            Catch
                Utilities.PrintError("DegreeArc")
            End Try
        End If
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click

    End Sub

    ''' <summary>
    ''' Centres the OK and Close buttons as a pair with an 8-pixel gap on the form's midline. Width
    ''' 400 and OK width 75 put OK at 121–196 and Close at 204.
    ''' </summary>
    Private Sub CurveCalculator_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

        OKButton.Left = CInt((Me.Width / 2) - 4 - OKButton.Width)
        CloseButton.Left = OKButton.Right + 8

    End Sub

#End Region

End Class
