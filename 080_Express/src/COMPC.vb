' Lets the user enter up to six sub-areas, each with a coefficient, and shows their area-weighted
' composite in COMC. On the first activation per opening it loads the boxes from the shared CompA
' and CompCN arrays at index Sc. Each Leave handler rewrites the box text through HHVal, clamps it
' at zero and, for coefficients, checks the upper limit set by HydType(Sc) before calling CalcC.
' OK writes the boxes back, stores the total area in AR(Sc).EngValue and the composite in CN(Sc),
' then calls SaveComp and refreshes the main grid; Clear zeroes and saves at once. Rational types
' work in C mode (limit 1, two decimals); all other types work in CN mode (limit 100, whole
' numbers).
Imports Microsoft.VisualBasic.Compatibility

Friend Class COMPC
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Composite from the most recent CalcC run, rounded to two decimals; OKComp_Click copies it
    ''' into CN(Sc) without recomputing it.
    ''' </summary>
    Dim CC As Single
    ''' <summary>
    ''' Total of the six areas, set and read only in OKComp_Click.
    ''' </summary>
    Dim TotAreas As Single
    ''' <summary>
    ''' Makes COMPC_Activated load the boxes once per opening; COMPC_FormClosed clears it so the
    ''' next opening reloads from CompA and CompCN.
    ''' </summary>
    Dim FieldsLoaded As Boolean
	Private Sub Area1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Area1.Enter
		' Selecting the whole text on entry lets typing replace the old value instead of appending
		' to it.
		Area1.SelectAll()
	End Sub
	
	Private Sub Area1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Area1.Leave
		' The text is replaced by HHVal's number so CDbl on the next line always gets a parseable
		' value; negative areas become 0 before the composite is recalculated.
		Area1.Text = CStr(HHVal(Area1.Text))
		If CDbl(Area1.Text) < 0 Then
			Area1.Text = CStr(0)
		End If
		
		CalcC()
	End Sub
	
	Private Sub Area2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Area2.Enter
		Area2.SelectAll()
	End Sub
	
	Private Sub Area2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Area2.Leave
		Area2.Text = CStr(HHVal(Area2.Text))
		If CDbl(Area2.Text) < 0 Then
			Area2.Text = CStr(0)
		End If
		
		CalcC()
	End Sub
	
	Private Sub Area3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Area3.Enter
		Area3.SelectAll()
	End Sub
	
	Private Sub Area3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Area3.Leave
		Area3.Text = CStr(HHVal(Area3.Text))
		If CDbl(Area3.Text) < 0 Then
			Area3.Text = CStr(0)
		End If
		
		CalcC()
	End Sub
	
	Private Sub Area4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Area4.Enter
		Area4.SelectAll()
	End Sub
	
	Private Sub Area4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Area4.Leave
		Area4.Text = CStr(HHVal(Area4.Text))
		If CDbl(Area4.Text) < 0 Then
			Area4.Text = CStr(0)
		End If
		
		CalcC()
	End Sub
	
	Private Sub Area5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Area5.Enter
		Area5.SelectAll()
	End Sub
	
	Private Sub Area5_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Area5.Leave
		Area5.Text = CStr(HHVal(Area5.Text))
		If CDbl(Area5.Text) < 0 Then
			Area5.Text = CStr(0)
		End If
		
		CalcC()
	End Sub
	
	Private Sub Area6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Area6.Enter
		Area6.SelectAll()
	End Sub
	
	Private Sub Area6_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Area6.Leave
		Area6.Text = CStr(HHVal(Area6.Text))
		If CDbl(Area6.Text) < 0 Then
			Area6.Text = CStr(0)
		End If
		
		CalcC()
	End Sub
	
	Private Sub C1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C1.Enter
		C1.SelectAll()
	End Sub
	
	Private Sub C1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C1.Leave
		' Coefficients at or below zero are stored as 0. The upper limit depends on HydType(Sc):
		' in C mode 1.5 is rejected, and in CN mode 85 passes. On rejection the message shows,
		' focus returns to the box and Exit Sub skips CalcC. The out-of-range text stays in the
		' box, and COMC keeps its previous composite.
		C1.Text = CStr(HHVal(C1.Text))
		If HHVal(C1.Text) <= 0 Then
			C1.Text = CStr(0)
		End If
		
		Select Case HydType(Sc) 
			Case EnumHydType.ExpressApp_Rational, EnumHydType.ExpressApp_Mod_Rational 
				If HHVal(C1.Text) > 1 Then
					Msg = My.Resources.Compc_C_must_be_equal_or_less_than_1
					MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
					C1.Focus()
					Exit Sub
				End If
				
			Case Else
				If HHVal(C1.Text) > 100 Then
					Msg = My.Resources.Compc_CN_must_be_equal_or_less_than_100
					MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
					C1.Focus()
					Exit Sub
				End If
		End Select
		
		CalcC()
	End Sub
	
	Private Sub C2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C2.Enter
		C2.SelectAll()
	End Sub
	
	Private Sub C2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C2.Leave
		C2.Text = CStr(HHVal(C2.Text))
		If HHVal(C2.Text) <= 0 Then
			C2.Text = CStr(0)
		End If
		
		Select Case HydType(Sc) 
			Case EnumHydType.ExpressApp_Rational, EnumHydType.ExpressApp_Mod_Rational 
				If HHVal(C2.Text) > 1 Then
					Msg = My.Resources.Compc_C_must_be_equal_or_less_than_1
					MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                    C2.Focus()
                    Exit Sub
                End If
				
            Case Else
                If HHVal(C2.Text) > 100 Then
					Msg = My.Resources.Compc_CN_must_be_equal_or_less_than_100
					MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                    C2.Focus()
                    Exit Sub
                End If
        End Select
		
		CalcC()
	End Sub
	
	Private Sub C3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C3.Enter
		C3.SelectAll()
	End Sub
	
	Private Sub C3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C3.Leave
		C3.Text = CStr(HHVal(C3.Text))
		If HHVal(C3.Text) <= 0 Then
			C3.Text = CStr(0)
		End If

		Select Case HydType(Sc) 
			Case EnumHydType.ExpressApp_Rational, EnumHydType.ExpressApp_Mod_Rational 
				If HHVal(C3.Text) > 1 Then
					Msg = My.Resources.Compc_C_must_be_equal_or_less_than_1
					MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                    C3.Focus()
                    Exit Sub
                End If
				
            Case Else
                If HHVal(C3.Text) > 100 Then
					Msg = My.Resources.Compc_CN_must_be_equal_or_less_than_100
					MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                    C3.Focus()
                    Exit Sub
                End If
        End Select
		
		CalcC()
	End Sub

	''' <summary>
	''' Computes the area-weighted mean of the six coefficients from the current box text, stores it
	''' in CC rounded to two decimals, and shows it in COMC in the number format of the current
	''' mode.
	''' </summary>
	Private Sub CalcC()
		'calculate composite C
        Dim AR1, AR2, AR3, AR4, AR5, AR6
        ' These locals have no declared type, so they are Object and the arithmetic below is done
        ' late-bound on the HHVal results.
        Dim CN1, CN2, CN3, CN4, CN5, CN6
        CC = 0
		AR1 = HHVal(Area1.Text)
		AR2 = HHVal(Area2.Text)
		AR3 = HHVal(Area3.Text)
		AR4 = HHVal(Area4.Text)
		AR5 = HHVal(Area5.Text)
		AR6 = HHVal(Area6.Text)
		CN1 = HHVal(C1.Text)
		CN2 = HHVal(C2.Text)
		CN3 = HHVal(C3.Text)
		CN4 = HHVal(C4.Text)
		CN5 = HHVal(C5.Text)
		CN6 = HHVal(C6.Text)
		' When every area is zero the weighted sum is divided by nothing, so the composite is
		' forced to 0 instead of dividing by zero.
		If AR1 = 0 And AR2 = 0 And AR3 = 0 And AR4 = 0 And AR5 = 0 And AR6 = 0 Then
            CC = 0
        Else
		    ' Example in C mode: areas 2 and 3 with C values 0.3 and 0.8 give (0.6 + 2.4) / 5 =
		    ' 0.6. In CN mode, areas 10 and 30 with CN 70 and 90 give (700 + 2700) / 40 = 85.
		    CC = AR1 * CN1 + AR2 * CN2 + AR3 * CN3
		    CC = CC + AR4 * CN4 + AR5 * CN5 + AR6 * CN6
		    CC = CC / (AR1 + AR2 + AR3 + AR4 + AR5 + AR6)
		    ' Scaling by 100, converting to Short and dividing back keeps two decimals, so 0.6333
		    ' becomes 63.33, then 63, then 0.63. CShort rounds to the nearest integer (ties to
		    ' even) and throws OverflowException when CC * 100 falls outside -32768 to 32767.
		    CC = CShort(CC * 100)
		    CC = CC / 100
        End If

        ' In CN mode the display drops decimals, so a CC of 84.67 shows as 85 while CC itself
        ' keeps 84.67.
        If HydType(Sc) = EnumHydType.ExpressApp_Rational Or HydType(Sc) = EnumHydType.ExpressApp_Mod_Rational Then
            COMC.Text = VB6.Format(CC, "0.00")
        Else
            COMC.Text = VB6.Format(CC, "0")
        End If
	End Sub

    Private Sub C4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C4.Enter
        C4.SelectAll()
    End Sub

    Private Sub C4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C4.Leave
        C4.Text = CStr(HHVal(C4.Text))
        If HHVal(C4.Text) <= 0 Then
            C4.Text = CStr(0)
        End If

        Select Case HydType(Sc) 
        Case EnumHydType.ExpressApp_Rational, EnumHydType.ExpressApp_Mod_Rational 
            If HHVal(C4.Text) > 1 Then
                Msg = My.Resources.Compc_C_must_be_equal_or_less_than_1
                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                C4.Focus()
                Exit Sub
            End If

        Case Else
            If HHVal(C4.Text) > 100 Then
                Msg = My.Resources.Compc_CN_must_be_equal_or_less_than_100
                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                C4.Focus()
                Exit Sub
            End If
        End Select

        CalcC()
    End Sub

    Private Sub C5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C5.Enter
        C5.SelectAll()
    End Sub

    Private Sub C5_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C5.Leave
        C5.Text = CStr(HHVal(C5.Text))
        If HHVal(C5.Text) <= 0 Then
            C5.Text = CStr(0)
        End If

        Select Case HydType(Sc) 
        Case EnumHydType.ExpressApp_Rational, EnumHydType.ExpressApp_Mod_Rational 
            If HHVal(C5.Text) > 1 Then
                Msg = My.Resources.Compc_C_must_be_equal_or_less_than_1
                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                C5.Focus()
                Exit Sub
            End If

        Case Else
            If HHVal(C5.Text) > 100 Then
                Msg = My.Resources.Compc_CN_must_be_equal_or_less_than_100
                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                C5.Focus()
                Exit Sub
            End If
        End Select

        CalcC()
    End Sub

    Private Sub C6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C6.Enter
        C6.SelectAll()
    End Sub

    Private Sub C6_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C6.Leave
        C6.Text = CStr(HHVal(C6.Text))
        If HHVal(C6.Text) <= 0 Then
            C6.Text = CStr(0)
        End If

        Select Case HydType(Sc) 
        Case EnumHydType.ExpressApp_Rational, EnumHydType.ExpressApp_Mod_Rational 
            If HHVal(C6.Text) > 1 Then
                Msg = My.Resources.Compc_C_must_be_equal_or_less_than_1
                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                C6.Focus()
                Exit Sub
            End If

        Case Else
            If HHVal(C6.Text) > 100 Then
                Msg = My.Resources.Compc_CN_must_be_equal_or_less_than_100
                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                C6.Focus()
                Exit Sub
            End If
        End Select

        CalcC()
    End Sub

    Private Sub Cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CANCEL.Click
        ' Closes without writing anything back to CompA or CompCN.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub

    Private Sub ClearBut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CLEARBUT.Click
        ' All twelve boxes are zeroed and then copied through HHVal into CompA and CompCN, so the
        ' stored arrays match the boxes before SaveComp runs with the same arguments OK uses.
        ' AR(Sc) and CN(Sc) are not touched here.
        Area1.Text = CStr(0)
        Area2.Text = CStr(0)
        Area3.Text = CStr(0)
        Area4.Text = CStr(0)
        Area5.Text = CStr(0)
        Area6.Text = CStr(0)
        C1.Text = CStr(0)
        C2.Text = CStr(0)
        C3.Text = CStr(0)
        C4.Text = CStr(0)
        C5.Text = CStr(0)
        C6.Text = CStr(0)

        CompA(Sc, 1).Value = HHVal(Area1.Text)
        CompA(Sc, 2).Value = HHVal(Area2.Text)
        CompA(Sc, 3).Value = HHVal(Area3.Text)
        CompA(Sc, 4).Value = HHVal(Area4.Text)
        CompA(Sc, 5).Value = HHVal(Area5.Text)
        CompA(Sc, 6).Value = HHVal(Area6.Text)
        CompCN(Sc, 1) = HHVal(C1.Text)
        CompCN(Sc, 2) = HHVal(C2.Text)
        CompCN(Sc, 3) = HHVal(C3.Text)
        CompCN(Sc, 4) = HHVal(C4.Text)
        CompCN(Sc, 5) = HHVal(C5.Text)
        CompCN(Sc, 6) = HHVal(C6.Text)

        SaveComp(4, HYD_RADIO)
        ' With every area at 0, CalcC takes its all-zero branch and shows a composite of 0.
        CalcC()

        Area1.Focus()
    End Sub

    ''' <summary>
    ''' Activated can fire more than once while the dialog is open. Each time it relabels the
    ''' fields; only the first time per opening does it load them from CompA and CompCN, recompute
    ''' the composite and move focus to Area1.
    ''' </summary>
    Private Sub COMPC_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        Select Case HydType(Sc) 
        Case EnumHydType.ExpressApp_Rational, EnumHydType.ExpressApp_Mod_Rational 
            Label2.Text = My.Resources.Compc_Coefficient__C___equals
            Label3.Text = My.Resources.Compc_Coefficient__C___equals
            Label6.Text = My.Resources.Compc_Coefficient__C___equals
            Label7.Text = My.Resources.Compc_Coefficient__C___equals
            Label8.Text = My.Resources.Compc_Coefficient__C___equals
            Label10.Text = My.Resources.Compc_Coefficient__C___equals
            Label12.Text = My.Resources.Compc_Coefficient__C___equals
            Frame3D4.Text = My.Resources.Compc_Composite_C
            Me.Text = My.Resources.Compc_Composite_Runoff_Coefficient

        Case Else
            Label2.Text = My.Resources.Compc_Curve_No__CN___equals
            Label3.Text = My.Resources.Compc_Curve_No__CN___equals
            Label6.Text = My.Resources.Compc_Curve_No__CN___equals
            Label7.Text = My.Resources.Compc_Curve_No__CN___equals
            Label8.Text = My.Resources.Compc_Curve_No__CN___equals
            Label10.Text = My.Resources.Compc_Curve_No__CN___equals
            Label12.Text = My.Resources.Compc_Curve_No__CN___equals
            Frame3D4.Text = My.Resources.Compc_Composite_CN
            Me.Text = My.Resources.Compc_Composite_CN
        End Select

        If FieldsLoaded Then Exit Sub
        FieldsLoaded = True


        ' Areas always load with two decimals. Coefficients load with two decimals in C mode but
        ' as whole numbers in CN mode, so a fractional stored CN appears rounded, and that rounded
        ' text is what OK later writes back.
        Area1.Text = VB6.Format(CompA(Sc, 1).Value, "0.00")
        Area2.Text = VB6.Format(CompA(Sc, 2).Value, "0.00")
        Area3.Text = VB6.Format(CompA(Sc, 3).Value, "0.00")
        Area4.Text = VB6.Format(CompA(Sc, 4).Value, "0.00")
        Area5.Text = VB6.Format(CompA(Sc, 5).Value, "0.00")
        Area6.Text = VB6.Format(CompA(Sc, 6).Value, "0.00")

        Select Case HydType(Sc) 
            Case EnumHydType.ExpressApp_Rational, EnumHydType.ExpressApp_Mod_Rational 
                C1.Text = VB6.Format(CompCN(Sc, 1), "0.00")
                C2.Text = VB6.Format(CompCN(Sc, 2), "0.00")
                C3.Text = VB6.Format(CompCN(Sc, 3), "0.00")
                C4.Text = VB6.Format(CompCN(Sc, 4), "0.00")
                C5.Text = VB6.Format(CompCN(Sc, 5), "0.00")
                C6.Text = VB6.Format(CompCN(Sc, 6), "0.00")
            Case Else
                C1.Text = VB6.Format(CompCN(Sc, 1), "0")
                C2.Text = VB6.Format(CompCN(Sc, 2), "0")
                C3.Text = VB6.Format(CompCN(Sc, 3), "0")
                C4.Text = VB6.Format(CompCN(Sc, 4), "0")
                C5.Text = VB6.Format(CompCN(Sc, 5), "0")
                C6.Text = VB6.Format(CompCN(Sc, 6), "0")
        End Select

        ' Recalculates right after loading so COMC shows the stored composite before any box is
        ' edited.
        CalcC()

        Area1.Focus()
    End Sub


	
    Private Sub COMPC_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Clearing the flag lets the next opening of this instance load fresh values in
        ' COMPC_Activated.
        FieldsLoaded = False
    End Sub

    Private Sub COMPC_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Temp_LabelArea_Text As String

        With Me
            ' Centres the form on the primary screen. The twip conversions cancel out, so a
            ' 1920-pixel-wide screen and a 400-pixel form give x = 760. Only X and Y are
            ' specified, so the zero width and height passed are ignored.
            .SetBounds(CInt(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2)), CInt(VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2)), 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)
        End With

        ' The resource text takes UnitAcre as its placeholder, and all six area labels share the
        ' result.
        Temp_LabelArea_Text = String.Format(My.Resources.Compc_LabelArea_Text, UnitAcre)

        Label_Area1.Text = Temp_LabelArea_Text
        Label_Area2.Text = Temp_LabelArea_Text
        Label_Area3.Text = Temp_LabelArea_Text
        Label_Area4.Text = Temp_LabelArea_Text
        Label_Area5.Text = Temp_LabelArea_Text
        Label_Area6.Text = Temp_LabelArea_Text
    End Sub

    Private Sub OKComp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKCOMP.Click
		' Values are read back through HHVal from the box text, so they carry any rounding the
		' display applied on load.
		CompA(Sc, 1).Value = HHVal(Area1.Text)
		CompA(Sc, 2).Value = HHVal(Area2.Text)
		CompA(Sc, 3).Value = HHVal(Area3.Text)
		CompA(Sc, 4).Value = HHVal(Area4.Text)
		CompA(Sc, 5).Value = HHVal(Area5.Text)
		CompA(Sc, 6).Value = HHVal(Area6.Text)
		
		CompCN(Sc, 1) = HHVal(C1.Text)
		CompCN(Sc, 2) = HHVal(C2.Text)
		CompCN(Sc, 3) = HHVal(C3.Text)
		CompCN(Sc, 4) = HHVal(C4.Text)
		CompCN(Sc, 5) = HHVal(C5.Text)
		CompCN(Sc, 6) = HHVal(C6.Text)

		' Close does not end this handler, so the statements after it still run.
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		
		Me.Close()
        ' The total is summed from the box text with HHVal, as for the values stored
        ' above.
        TotAreas = CSng(HHVal(Area1.Text) + HHVal(Area2.Text) + HHVal(Area3.Text) + HHVal(Area4.Text) + HHVal(Area5.Text) + HHVal(Area6.Text))
		' The stored total is the plain sum of the six areas; areas 10 and 30 store 40.
		AR(Sc).EngValue = TotAreas
		
		' CC comes from the last CalcC call made by a Leave handler, Clear or activation; it is
		' not recalculated from the boxes here.
		CN(Sc) = CC
        ' Saves with the same arguments as ClearBut_Click, after CompA, CompCN, AR(Sc) and CN(Sc)
        ' have all been updated.
        SaveComp(4, HYD_RADIO)
        ' Refreshes the main menu's grid so it shows the new total area and composite.
        MainMenu.GetCurrentInstance.HydGridSet()

    End Sub


End Class
