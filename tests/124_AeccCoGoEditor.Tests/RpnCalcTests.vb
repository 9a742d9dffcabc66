Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' AeccRPNCalc through the CadHost stand-in: the calculator is clicked like a user would, the
''' distance pick reads the next script line and "send to command line" writes to the output.
''' </summary>
Public Class RpnCalcTests

    Private Shared Sub Press(form As Form, ParamArray buttons() As String)
        For Each name As String In buttons
            If name.StartsWith("ToolStrip") Then
                CType(FormScript.Control(Of ToolStrip)(form, "ToolStrip1").Items(name), ToolStripButton).PerformClick()
            Else
                FormScript.Control(Of Button)(form, name).PerformClick()
            End If
        Next
    End Sub

    Private Shared Function Display(form As Form) As String
        Return FormScript.Control(Of TextBox)(form, "TextBoxDisplay").Text
    End Function

    <Fact>
    Public Sub CalculatesWithAPickedDistanceAndSendsTheResultToTheCommandLine()
        Dim shown As String = ""
        Dim script As New FormScript()
        script.On("FormRPNCalc", Sub(f)
                                     ' 3 ENTER 4 + gives 7; the picked distance 12.5 is lifted above it; * gives 87.5
                                     Press(f, "Button3", "ButtonEnter", "Button4", "ButtonPlus", "ToolStripButton2", "ButtonMultiply", "ToolStripButton1")
                                     shown = Display(f)
                                     ' a digit after Clear X or Back replaces the cleared result: 87.5 + 3, then 90.5 + 1
                                     Press(f, "Button2", "ButtonX2", "ButtonClearX", "Button3", "ButtonPlus", "Button2", "ButtonX2", "ButtonBack", "Button1", "ButtonPlus")
                                     shown &= " " & Display(f)
                                     f.Close()
                                 End Sub)
        Dim output As String = script.Run("AeccRPNCalc", "12.5")

        Assert.False(script.TimedOut, output)
        Assert.Equal("87.5000 91.5000", shown)
        Assert.Contains("87.5000", output)
    End Sub

    <Fact>
    Public Sub TrigonometryUsesTheSelectedUnitsAndInverseFunctionsAnswerInThem()
        Dim results As New List(Of String)
        Dim script As New FormScript()
        script.On("FormRPNCalc", Sub(f)
                                     Press(f, "Button3", "Button0", "ButtonSin")
                                     results.Add(Display(f))
                                     Press(f, "ButtonASin")
                                     results.Add(Display(f))
                                     Press(f, "ButtonGrads", "ButtonCos")
                                     results.Add(Display(f))
                                     f.Close()
                                 End Sub)
        script.Run("AeccRPNCalc")

        ' sin 30° = 0.5; asin gives 30° back; 30° is 33.3333 grads, whose cosine equals cos 30°
        Assert.Equal({"0.5000", "30.0000", "0.8660"}, results)
    End Sub

    <Fact>
    Public Sub DivisionByZeroIsRefusedWithAMessage()
        Dim shown As String = "", kept As String = ""
        Dim script As New FormScript()
        script.On("FormRPNCalc", Sub(f)
                                     Press(f, "Button5", "ButtonEnter", "Button0", "ButtonDivide")
                                     shown = Display(f)
                                     ' the refused operations keep X and Y: 5 + 0, then 0 (Y) times 5 after a refused delta percent
                                     Press(f, "ButtonPlus", "ButtonDeltaPercent")
                                     kept = Display(f)
                                     Press(f, "ButtonMultiply")
                                     kept &= " " & Display(f)
                                     f.Close()
                                 End Sub)
        script.Run("AeccRPNCalc")

        Assert.Equal({"AECCTRT_STR_ERROR_DIVIDED_BY_ZERO", "AECCTRT_STR_ERROR_DIVIDED_BY_ZERO"}, script.Messages)
        Assert.Equal("0", shown)
        Assert.Equal("5.0000 0.0000", kept)
    End Sub

    <Fact>
    Public Sub APrecisionChangeRedisplaysTheTypedNumber()
        Dim shown As String = ""
        Dim script As New FormScript()
        script.On("FormRPNCalc", Sub(f)
                                     ' 3 ENTER 4 + gives 7, then 12 is typed above it and shown at two decimals
                                     Press(f, "Button3", "ButtonEnter", "Button4", "ButtonPlus", "Button1", "Button2")
                                     FormScript.Control(Of ComboBox)(f, "PercisionList").SelectedIndex = 2
                                     shown = Display(f)
                                     Press(f, "ButtonPlus")
                                     shown &= " " & Display(f)
                                     f.Close()
                                 End Sub)
        script.Run("AeccRPNCalc")

        Assert.Equal("12.00 19.00", shown)
    End Sub
End Class
