' Implements a reverse Polish calculator form whose operand stack is a MemoryStack, with the top
' entry acting as the X register shown in TextBoxDisplay. Digit, decimal, sign and backspace
' buttons edit the display text and keep the stack top in step with it. Operation buttons pop X
' (and Y for two-operand operations), compute, and push the result. Two flags shared by every
' handler, bEnterPressed and bCalculated, decide whether the next entry overwrites X or lifts the
' stack by pushing a new value. TrigList selects the angle unit (index 0 degrees, 1 radians, 2
' grads) and PercisionList supplies the format string for every displayed value, while toolbar
' buttons echo X to the AutoCAD command line or pick a distance or angle from points.
Imports System.ComponentModel
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Public Class FormRPNCalc
    ''' <summary>
    ''' Scratch copy of the display text; several handlers overwrite it, so its value is only
    ''' meaningful within the handler that just set it.
    ''' </summary>
    Private strText As String
    ''' <summary>
    ''' Shared scratch operands: in DoMath d1 holds Y and then the result, and d2 holds X; other
    ''' handlers reuse them, so neither keeps a value between calls.
    ''' </summary>
    Private d1 As Double
    Private d2 As Double
    ''' <summary>
    ''' True right after Enter, ClearX or a backspace that empties the number: the next digit starts
    ''' a new number, and the stack top it replaces is the copy Enter pushed.
    ''' </summary>
    Private bEnterPressed As Boolean = False
    ''' <summary>
    ''' True right after an operation, swap or roll: the next digit starts a new number and is
    ''' pushed on top, lifting the result into Y instead of overwriting it.
    ''' </summary>
    Private bCalculated As Boolean = False
    Private stack As MemoryStack
    ''' <summary>
    ''' .NET numeric format string taken from the PercisionList item text, used by every ToString
    ''' call that writes the display.
    ''' </summary>
    Private sFormatString As String

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        stack = New MemoryStack
        TrigList.SelectedIndex = 0
        PercisionList.SelectedIndex = 4

    End Sub

    ''' <summary>
    ''' Appends one digit or "." to the number being typed and mirrors the parsed value onto the
    ''' stack top. Example: 3, Enter, 4 gives display "4" and stack [3, 4], because Enter's copy of
    ''' 3 is popped and replaced by 4.
    ''' </summary>
    Private Sub ButtonPress(ByVal sNum As String)


        strText = TextBoxDisplay.Text
        ' Keeps the current text for appending only while a number is still being typed; after
        ' Enter or a calculation the text is discarded so the key starts a fresh number.
        If (Not bEnterPressed) Then
            If (Not bCalculated) Then
                If (strText = sFormatString) Then
                    strText = ""
                End If
            Else
                strText = ""
            End If
        Else
            strText = ""
        End If
        ' A leading "." becomes "0.", so the text stays parseable and the stack receives 0.
        If (strText = "" And sNum = ".") Then
            strText = "0"
        End If
        ' A second decimal point is ignored: the display keeps its text and only the flags are
        ' cleared.
        If (sNum = "." And strText.Contains(".")) Then
            TextBoxDisplay.Text = strText
            bEnterPressed = False
            bCalculated = False
            Exit Sub
        End If
        strText = strText + sNum
        ' Text that does not parse as a number still reaches the display, but the stack is left
        ' untouched.
        If (IsNumeric(strText)) Then
            ' While typing, the top entry is the partial number and is replaced; after a
            ' calculation the new number is pushed on top so the result moves up to Y.
            If Not bCalculated Then
                stack.Pop()
            End If
            stack.Push(CDbl(strText))
        End If
        TextBoxDisplay.Text = strText
        bEnterPressed = False
        bCalculated = False

    End Sub

 
    ''' <summary>
    ''' Backspace deletes one character of a number being typed, but after Enter or a calculation it
    ''' clears the whole X to 0. In every branch the stack top is updated to match the display.
    ''' </summary>
    Private Sub ButtonBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBack.Click
        strText = TextBoxDisplay.Text
        If (String.IsNullOrEmpty(strText)) Then Exit Sub
        If (strText = sFormatString) Then
            bEnterPressed = True
            stack.Pop()
            stack.Push(0)
            Exit Sub
        End If
        If (bEnterPressed Or bCalculated) Then
            TextBoxDisplay.Text = 0.ToString(sFormatString)
            stack.Pop()
            stack.Push(0)
            bEnterPressed = True
            bCalculated = False
            Exit Sub
        End If
        ' Drops the last character, e.g. "125" becomes "12" and the top becomes 12; "-5" leaves
        ' "-", which is reset to formatted 0 below.
        strText = strText.Remove(Len(strText) - 1, 1)
        If (strText = "-" Or strText = "") Then
            strText = 0.ToString(sFormatString)
            ' Flags the reset 0 as finished, so the next digit replaces it instead of being
            ' appended to the formatted zero.
            bEnterPressed = True
        End If
        If (IsNumeric(strText)) Then
            stack.Pop()
            stack.Push(CDbl(strText))

        End If
        TextBoxDisplay.Text = strText
    End Sub

    Private Sub Button0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button0.Click
        ButtonPress("0")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ButtonPress("1")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ButtonPress("2")
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ButtonPress("3")
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ButtonPress("4")
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ButtonPress("5")
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ButtonPress("6")
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ButtonPress("7")
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ButtonPress("8")
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ButtonPress("9")
    End Sub

    Private Sub ButtonDecimal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDecimal.Click
        ButtonPress(".")
    End Sub


    ''' <summary>
    ''' Toggles the sign as text by adding or removing a leading "-", so digits typed afterwards
    ''' extend the negative number; the flags are left alone so typing can continue.
    ''' </summary>
    Private Sub ButtonCHS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCHS.Click
        strText = TextBoxDisplay.Text
        If (IsNumeric(strText)) Then
            ' Zero is left unsigned, so the display never shows "-0".
            If (CDbl(strText) = 0) Then
                Exit Sub
            End If
        End If
        If (strText.StartsWith("-")) Then
            strText = strText.Remove(0, 1)
        Else
            strText = "-" + strText
        End If
        ' Replaces X on the stack with the negated value rather than pushing a new entry.
        stack.Pop()
        stack.Push(CDbl(strText))
        TextBoxDisplay.Text = strText

    End Sub

    ''' <summary>
    ''' Replaces only X with 0, leaving the lower entries; setting bEnterPressed makes the next
    ''' digit overwrite this 0 instead of appending to its formatted text.
    ''' </summary>
    Private Sub ButtonClearX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClearX.Click
        TextBoxDisplay.Text = 0.ToString(sFormatString)
        stack.Pop()
        stack.Push(0)
        bEnterPressed = True
        bCalculated = False
    End Sub

    ''' <summary>
    ''' Duplicates X: the display value is pushed again, so X and Y are equal. The next digit then
    ''' overwrites the copy in ButtonPress, which is how a second operand gets entered.
    ''' </summary>
    Private Sub ButtonEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEnter.Click
        strText = TextBoxDisplay.Text
        If (IsNumeric(strText)) Then
            d1 = CDbl(strText)
            stack.Push(d1)
            bEnterPressed = True
            ' Redisplays X at the current precision, which also marks the end of typing for the
            ' user.
            TextBoxDisplay.Text = d1.ToString(sFormatString)
        End If

    End Sub


    ''' <summary>
    ''' Runs one calculator operation on the stack. X is popped into d2, and for binary operations Y
    ''' is popped into d1 (0 if the stack held only X). The result is left in d1, pushed as the new
    ''' X and displayed. Example: Y=7, X=2 with "-" gives 7 - 2 = 5, and the stack shrinks by one
    ''' entry.
    ''' </summary>
    Private Sub DoMath(ByVal strOperation As String, Optional ByVal bBinary As Boolean = False, Optional ByVal bAngle As Boolean = False)
        strText = TextBoxDisplay.Text
        ' The display text only gates the operation; the operand itself is taken from the stack
        ' top.
        If (IsNumeric(strText)) Then
            If (stack.IsEmpty()) Then
                Exit Sub
            End If
            d2 = CDbl(stack.Pop())
            If (bBinary) Then
                If (Not stack.IsEmpty()) Then
                    d1 = CDbl(stack.Pop())
                Else
                    d1 = 0
                End If
            End If
            ' Only sin, cos and tan pass bAngle: X is turned into radians for Math. Degrees use
            ' PI/180, grads use 360/400 first, e.g. 100 grads → 90° → PI/2; radians (index 1) pass
            ' through unchanged.
            If (bAngle) Then
                Select Case TrigList.SelectedIndex
                    Case 0
                        d2 = d2 * Math.PI / 180.0
                    Case 2
                        d2 = d2 * 360.0 / 400.0 * Math.PI / 180.0

                End Select
            End If

            Select Case strOperation
                Case "/"
                    ' On division by zero both operands are pushed back in their original order,
                    ' so the stack is as it was before the key and no result is shown.
                    If (d2 = 0) Then
                        MsgBox(My.Resources.AECCTRT_STR_ERROR_DIVIDED_BY_ZERO)
                        stack.Push(d1)
                        stack.Push(d2)
                        Exit Sub
                    End If
                    d1 = d1 / d2
                Case "*"
                    d1 = d1 * d2
                Case "+"
                    d1 = d1 + d2
                Case "-"
                    d1 = d1 - d2
                Case "sqrt"
                    d1 = Math.Sqrt(d2)
                Case "x2"
                    ' Unary operations below read only d2 and overwrite d1, so for them Y stays on
                    ' the stack untouched.
                    d1 = d2 ^ 2
                Case "ex"
                    d1 = Math.E ^ d2
                Case "10x"
                    d1 = 10 ^ d2
                Case "yx"
                    ' Raises Y to the power X, e.g. Y=2, X=3 gives 8.
                    d1 = d1 ^ d2
                Case "1/x"
                    d1 = 1 / d2
                Case "ln"
                    d1 = Math.Log(d2, Math.E)
                Case "log"
                    d1 = Math.Log(d2, 10)
                Case "sin"
                    d1 = Math.Sin(d2)
                Case "cos"
                    d1 = Math.Cos(d2)
                Case "tan"
                    d1 = Math.Tan(d2)
                Case "asin"
                    d1 = Math.Asin(d2)
                Case "acos"
                    d1 = Math.Acos(d2)
                Case "atan"
                    d1 = Math.Atan(d2)
                Case "percent"
                    ' Percentage of Y: Y=200, X=15 gives 30.
                    d1 = d1 * d2 / 100.0
                Case "deltapercent"
                    ' Percent change from Y to X is undefined when Y is 0, so the operands are
                    ' restored exactly as for division.
                    If (d1 = 0) Then
                        MsgBox(My.Resources.AECCTRT_STR_ERROR_DIVIDED_BY_ZERO)
                        stack.Push(d1)
                        stack.Push(d2)
                        Exit Sub
                    End If
                    ' Example: Y=50, X=60 gives (60 - 50) * 100 / 50 = 20.
                    d1 = (d2 - d1) * 100.0 / d1
                Case "int"
                    ' Int floors toward negative infinity, so a negative non-integer is moved up
                    ' by one to truncate toward zero: -2.5 floors to -3 and becomes -2, while 2.5
                    ' gives 2.
                    d1 = Int(d2)
                    If (Math.Abs(d1 - d2) > 0 And d1 < 0) Then
                        d1 = d1 + 1
                    End If
            End Select

            ' Inverse trig results come from Math in radians and are converted to the selected
            ' unit, e.g. asin(1) = PI/2 becomes 90 degrees or 100 grads.
            If (strOperation = "asin" Or strOperation = "acos" Or strOperation = "atan") Then
                Select Case TrigList.SelectedIndex
                    Case 0
                        d1 = d1 * 180.0 / Math.PI
                    Case 2
                        d1 = d1 * 200.0 / Math.PI
                End Select

            End If
            stack.Push(d1)
            ' Marks X as a finished result, so the next digit is pushed above it instead of
            ' overwriting it.
            bCalculated = True
            TextBoxDisplay.Text = d1.ToString(sFormatString)
        End If

    End Sub

    Private Sub ButtonDivide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDivide.Click
        DoMath("/", True)
    End Sub

    Private Sub ButtonMultiply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMultiply.Click
        DoMath("*", True)
    End Sub

    Private Sub ButtonMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMinus.Click
        DoMath("-", True)
    End Sub

    Private Sub ButtonPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPlus.Click
        DoMath("+", True)
    End Sub

    Private Sub ButtonSqrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSqrt.Click
        DoMath("sqrt")
    End Sub

    Private Sub ButtonX2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX2.Click
        DoMath("x2")
    End Sub


    Private Sub ButtonPercent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPercent.Click
        DoMath("percent", True)
    End Sub

    Private Sub ButtonDeltaPercent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDeltaPercent.Click
        DoMath("deltapercent", True)
    End Sub

    Private Sub ButtonInt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonInt.Click
        DoMath("int")
    End Sub

    
    ''' <summary>
    ''' Enters π as X at the current display precision: the formatted text is parsed back, so the
    ''' stack holds the rounded value, not Math.PI.
    ''' </summary>
    Private Sub ButtonPI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPI.Click
        TextBoxDisplay.Text = Math.PI.ToString(sFormatString)
        ' Lifts the stack after Enter or a calculation; otherwise the number being typed is
        ' replaced.
        If (bEnterPressed Or bCalculated) Then
            stack.Push(CDbl(TextBoxDisplay.Text))
        Else
            stack.Pop()
            stack.Push(CDbl(TextBoxDisplay.Text))
        End If
        ' Switches the angle unit to radians, the unit in which the entered π is meaningful.
        TrigList.SelectedIndex = 1
        bEnterPressed = False
        bCalculated = False
    End Sub

    Private Sub ButtonEx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEx.Click
        DoMath("ex")
    End Sub

    Private Sub Button10x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10x.Click
        DoMath("10x")
    End Sub

    Private Sub ButtonyYx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonyYx.Click
        DoMath("yx", True)
    End Sub

    Private Sub Button1overX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1overX.Click
        DoMath("1/x")
    End Sub

    Private Sub ButtonLN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLN.Click
        DoMath("ln")
    End Sub

    Private Sub ButtonLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLog.Click
        DoMath("log")
    End Sub

    Private Sub ButtonSin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSin.Click
        DoMath("sin", False, True)
    End Sub

    Private Sub ButtonCos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCos.Click
        DoMath("cos", False, True)
    End Sub

    Private Sub ButtonTan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTan.Click
        DoMath("tan", False, True)
    End Sub

    Private Sub ButtonASin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonASin.Click
        DoMath("asin")
    End Sub

    Private Sub ButtonAcos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAcos.Click
        DoMath("acos")
    End Sub

    Private Sub ButtonAtan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAtan.Click
        DoMath("atan")
    End Sub

    Private Sub PercisionList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PercisionList.SelectedIndexChanged
        ' PercisionList's item text is used directly as the format string, so each item must be a
        ' valid .NET numeric format.
        sFormatString = PercisionList.Text
        ' X, the top entry (0 on an empty stack), is redisplayed at the new precision.
        If (Not stack.IsEmpty()) Then
            ' Popping and pushing back reads X without changing the stack.
            d1 = CDbl(stack.Pop())
            stack.Push(d1)
        End If
        TextBoxDisplay.Text = d1.ToString(sFormatString)
    End Sub

    ''' <summary>
    ''' Converts the displayed X to degrees from the current unit, replaces the stack top with it
    ''' and selects degrees. Examples: PI radians gives 180, and 100 grads gives 90; nothing happens
    ''' if X is already in degrees or the display is not numeric.
    ''' </summary>
    Private Sub ButtonDegrees_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDegrees.Click
        Select Case TrigList.SelectedIndex
            Case 0
                Exit Sub
            Case 1
                strText = TextBoxDisplay.Text
                If (IsNumeric(strText)) Then
                    d2 = CDbl(strText)
                    d2 = d2 / Math.PI * 180
                    TextBoxDisplay.Text = d2.ToString(sFormatString)
                    stack.Pop()
                    stack.Push(d2)
                    TrigList.SelectedIndex = 0
                End If
            Case 2
                strText = TextBoxDisplay.Text
                If (IsNumeric(strText)) Then
                    d2 = CDbl(strText)
                    d2 = d2 / 400 * 360
                    TextBoxDisplay.Text = d2.ToString(sFormatString)
                    stack.Pop()
                    stack.Push(d2)
                    TrigList.SelectedIndex = 0
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Converts X to radians and selects radians, e.g. 180 degrees gives PI and 200 grads gives PI.
    ''' </summary>
    Private Sub ButtonRads_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRads.Click
        Select Case TrigList.SelectedIndex
            Case 0
                strText = TextBoxDisplay.Text
                If (IsNumeric(strText)) Then
                    d2 = CDbl(strText)
                    d2 = d2 * Math.PI / 180
                    TextBoxDisplay.Text = d2.ToString(sFormatString)
                    stack.Pop()
                    stack.Push(d2)
                    TrigList.SelectedIndex = 1
                End If
            Case 1
                Exit Sub
            Case 2
                strText = TextBoxDisplay.Text
                If (IsNumeric(strText)) Then
                    d2 = CDbl(strText)
                    d2 = d2 * Math.PI / 200
                    TextBoxDisplay.Text = d2.ToString(sFormatString)
                    stack.Pop()
                    stack.Push(d2)
                    TrigList.SelectedIndex = 1
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Converts X to grads and selects grads, e.g. 90 degrees gives 100 and PI radians gives 200.
    ''' </summary>
    Private Sub ButtonGrads_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonGrads.Click
        Select Case TrigList.SelectedIndex
            Case 0
                strText = TextBoxDisplay.Text
                If (IsNumeric(strText)) Then
                    d2 = CDbl(strText)
                    d2 = d2 * 400 / 360
                    TextBoxDisplay.Text = d2.ToString(sFormatString)
                    stack.Pop()
                    stack.Push(d2)
                    TrigList.SelectedIndex = 2
                End If
            Case 1
                strText = TextBoxDisplay.Text
                If (IsNumeric(strText)) Then
                    d2 = CDbl(strText)
                    d2 = d2 * 200 / Math.PI
                    TextBoxDisplay.Text = d2.ToString(sFormatString)
                    stack.Pop()
                    stack.Push(d2)
                    TrigList.SelectedIndex = 2
                End If
            Case 2
                Exit Sub
        End Select
    End Sub

    Private Sub Button2Rectangular_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2Rectangular.Click

    End Sub

    Private Sub Button2Polar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2Polar.Click

    End Sub


    Private Sub ButtonStore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStore.Click

    End Sub

    Private Sub ButtonRecall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRecall.Click

    End Sub


    ''' <summary>
    ''' Exchanges X and Y. A missing entry counts as 0, so a one-entry stack [5] becomes [5, 0] with
    ''' 0 shown.
    ''' </summary>
    Private Sub ButtonXYSwap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXYSwap.Click
        Dim dX, dY As Double
        dX = 0 : dY = 0
        If (Not stack.IsEmpty()) Then
            dX = CDbl(stack.Pop())
            If (Not stack.IsEmpty()) Then
                dY = CDbl(stack.Pop())
            End If
        End If
        ' Pushing old X first and old Y last leaves old Y on top as the new X.
        stack.Push(dX)
        stack.Push(dY)
        TextBoxDisplay.Text = dY.ToString(sFormatString)
        ' Set so the next digit lifts the swapped value instead of overwriting it.
        bCalculated = True
    End Sub

    ''' <summary>
    ''' Rolls the four registers down: with X=1, Y=2, Z=3, T=4 the result is X=2, Y=3, Z=4, T=1.
    ''' Missing registers are filled with 0, so the stack always ends with at least four entries,
    ''' and entries below T are not touched.
    ''' </summary>
    Private Sub ButtonRollDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRollDown.Click
        Dim dX, dY, dZ, dT As Double
        dX = 0 : dY = 0 : dZ = 0 : dT = 0
        If (Not stack.IsEmpty()) Then
            dX = CDbl(stack.Pop())
            If (Not stack.IsEmpty()) Then
                dY = CDbl(stack.Pop())
                If (Not stack.IsEmpty()) Then
                    dZ = CDbl(stack.Pop())
                    If (Not stack.IsEmpty()) Then
                        dT = CDbl(stack.Pop())
                    End If
                End If
            End If
        End If
        ' Push order bottom to top is old X, T, Z, Y, which leaves old Y as the new X.
        stack.Push(dX)
        stack.Push(dT)
        stack.Push(dZ)
        stack.Push(dY)
        TextBoxDisplay.Text = dY.ToString(sFormatString)
        bCalculated = True
    End Sub

    ''' <summary>
    ''' Rolls the four registers up: with X=1, Y=2, Z=3, T=4 the result is X=4, Y=1, Z=2, T=3.
    ''' Missing registers are padded with 0 as in roll down.
    ''' </summary>
    Private Sub ButtonRollUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRollUp.Click
        Dim dX, dY, dZ, dT As Double
        dX = 0 : dY = 0 : dZ = 0 : dT = 0
        If (Not stack.IsEmpty()) Then
            dX = CDbl(stack.Pop())
            If (Not stack.IsEmpty()) Then
                dY = CDbl(stack.Pop())
                If (Not stack.IsEmpty()) Then
                    dZ = CDbl(stack.Pop())
                    If (Not stack.IsEmpty()) Then
                        dT = CDbl(stack.Pop())
                    End If
                End If
            End If
        End If
        ' Push order bottom to top is old Z, Y, X, T, which leaves old T as the new X.
        stack.Push(dZ)
        stack.Push(dY)
        stack.Push(dX)
        stack.Push(dT)
        TextBoxDisplay.Text = dT.ToString(sFormatString)
        bCalculated = True
    End Sub



    ''' <summary>
    ''' Draws the resource bitmap centered on the button, with white made transparent so the button
    ''' face shows through. Example: a 40-pixel-wide button and a 16-pixel image give an x offset of
    ''' 12.
    ''' </summary>
    Private Sub ButtonEnter_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ButtonEnter.Paint
        Dim image As Bitmap = My.Resources.enter
        image.MakeTransparent(System.Drawing.Color.White)
        Dim iX As Integer = CInt((ButtonEnter.Width - image.Width) / 2)
        Dim iY As Integer = CInt((ButtonEnter.Height - image.Height) / 2)
        e.Graphics.DrawImage(image, iX, iY)
    End Sub

    Private Sub ButtonPI_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ButtonPI.Paint
        Dim image As Bitmap = My.Resources.PI
        image.MakeTransparent(System.Drawing.Color.White)
        Dim iX As Integer = CInt((ButtonPI.Width - image.Width) / 2)
        Dim iY As Integer = CInt((ButtonPI.Height - image.Height) / 2)
        e.Graphics.DrawImage(image, iX, iY)
        ' The button text is cleared so it does not show under the image; the π, rectangular and
        ' 10x handlers below follow the same pattern.
        ButtonPI.Text = ""
    End Sub

    Private Sub Button2Rectangular_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Button2Rectangular.Paint
        Dim image As Bitmap = My.Resources.rect
        image.MakeTransparent(System.Drawing.Color.White)
        Dim iX As Integer = CInt((Button2Rectangular.Width - image.Width) / 2)
        Dim iY As Integer = CInt((Button2Rectangular.Height - image.Height) / 2)
        e.Graphics.DrawImage(image, iX, iY)
        Button2Rectangular.Text = ""
    End Sub

    Private Sub Button10x_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Button10x.Paint
        Dim image As Bitmap = My.Resources.tenX
        image.MakeTransparent(System.Drawing.Color.White)
        Dim iX As Integer = CInt((Button10x.Width - image.Width) / 2)
        Dim iY As Integer = CInt((Button10x.Height - image.Height) / 2)
        e.Graphics.DrawImage(image, iX, iY)
        Button10x.Text = ""
    End Sub
    Private Sub TextBoxDisplay_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxDisplay.KeyPress
        ' Swallows every typed character, so the display changes only through the calculator
        ' buttons and stays in step with the stack.
        e.Handled = True
    End Sub
    Private Sub TextBoxDisplay_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxDisplay.GotFocus
        ' Removes focus from the display as soon as it gets it, so no caret or text editing is
        ' possible there.
        ActiveControl = Nothing
    End Sub
    ''' <summary>
    ''' Echoes the display text, as formatted, to the command line of the active AutoCAD document,
    ''' followed by a line break; an empty display writes nothing.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        strText = TextBoxDisplay.Text
        If (String.IsNullOrEmpty(strText)) Then Exit Sub
        Dim DocMgr As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager
        Dim myDoc As Document = DocMgr.MdiActiveDocument
        With myDoc.Editor
            .WriteMessage(strText + vbCrLf)
        End With
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        ' Gets a distance from Utilities as text already formatted with the current precision; an
        ' empty string is taken to mean no distance was obtained.
        strText = Utilities.GetDistanceFromPoints(sFormatString)
        If (strText = "") Then Exit Sub
        If (IsNumeric(strText)) Then
            TextBoxDisplay.Text = strText
            ' Same entry rule as typed numbers: after Enter or a calculation the distance is
            ' pushed as a new X, otherwise it replaces the X being typed.
            If (bEnterPressed Or bCalculated) Then
                stack.Push(CDbl(TextBoxDisplay.Text))
            Else
                stack.Pop()
                stack.Push(CDbl(TextBoxDisplay.Text))
            End If
            bEnterPressed = False
            bCalculated = False
        End If

    End Sub


    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        Dim strAngle As String
        Dim dAngle, dDegrees, dGrads As Double
        ' The angle handed back in dAngle is treated as radians, as the degree conversion below
        ' shows; it is only used when GetAngleFromString returns True.
        strAngle = Utilities.GetAngleFromPoints(1)
        dAngle = 0
        If (Utilities.GetAngleFromString(strAngle, dAngle)) Then
            dDegrees = (dAngle / Math.PI) * 180.0
            dGrads = dDegrees * 400 / 360
            ' Shows the picked angle in the unit selected in TrigList, e.g. PI/2 radians displays
            ' as 90 in degrees or 100 in grads.
            Select Case TrigList.SelectedIndex
                Case 0
                    TextBoxDisplay.Text = dDegrees.ToString(sFormatString)
                Case 1
                    TextBoxDisplay.Text = dAngle.ToString(sFormatString)
                Case 2
                    TextBoxDisplay.Text = dGrads.ToString(sFormatString)
            End Select
            ' The stack receives the displayed, rounded value, pushed or replacing X by the same
            ' rule as typed entry.
            If (bEnterPressed Or bCalculated) Then
                stack.Push(CDbl(TextBoxDisplay.Text))
            Else
                stack.Pop()
                stack.Push(CDbl(TextBoxDisplay.Text))
            End If
            bEnterPressed = False
            bCalculated = False
        End If
    End Sub


    Private Sub TrigList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrigList.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Formats decimal degrees as degrees, minutes and seconds. Degrees and minutes are floored and
    ''' seconds rounded, working on the absolute value with the sign put back at the front. Example:
    ''' 12.5125 gives 12°, 0.5125 * 60 = 30.75 gives 30', and 0.75 * 60 = 45 gives 45"; -0.5 gives
    ''' -0° 30' 0".
    ''' </summary>
    Private Function DDtoDMS(ByVal dDD As Double) As String
        Dim dIntegerComponent, dMinutes, dRoundedSeconds As Double
        Dim strDegrees, strMinutes, strSeconds, strDMS As String
        Dim bPositive As Boolean = dDD >= 0
        Dim dAbsoluteDegrees As Double = Math.Abs(dDD)
        Dim dResult As Double = dAbsoluteDegrees
        dIntegerComponent = Math.Floor(dResult)
        dResult = dResult - dIntegerComponent
        dResult = dResult * 60.0
        dMinutes = Math.Floor(dResult)
        dResult = dResult - dMinutes
        dResult = dResult * 60
        dRoundedSeconds = Math.Round(dResult)
        strDegrees = dIntegerComponent.ToString()
        strMinutes = dMinutes.ToString()
        strSeconds = dRoundedSeconds.ToString()
        ' Chr(34) is the double-quote character used as the seconds mark.
        strDMS = strDegrees + "° " + strMinutes + "' " + strSeconds + Chr(34)
        If (bPositive) Then
            Return strDMS
        Else
            Return "-" + strDMS
        End If
    End Function

End Class
