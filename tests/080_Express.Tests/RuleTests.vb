Imports System.IO
Imports Express

''' <summary>Rules and error paths the jobs rest on.</summary>
Public Class RuleTests
    <Fact>
    Public Sub LaunchCheckRefusesAWrongCode()
        ' Zero is one value the launch check refuses; no accepted code is exercised here.
        Assert.False(MainMenu.IsCodeValid(0UL))
    End Sub

    <Fact>
    Public Sub ProjectFromTheHostMustBeAnExistingLowerCaseExpFile()
        ' An empty file is enough, because only the name and the file's existence are checked.
        Dim file = Path.Combine(Path.GetTempPath(), "rule.exp")
        IO.File.WriteAllText(file, "")
        Assert.True(MainMenu.IsEXPFilenameValid(file))
        ' On a Windows file system the ".EXP" path finds the same file, so the refusal rests only
        ' on the extension's letter case.
        Assert.False(MainMenu.IsEXPFilenameValid(Path.ChangeExtension(file, ".EXP")))
        Assert.False(MainMenu.IsEXPFilenameValid(Path.Combine(Path.GetTempPath(), "missing.exp")))
        Assert.False(MainMenu.IsEXPFilenameValid(Nothing))
    End Sub

    <Fact>
    Public Sub NumbersAreReadFromTheirLeadingDigits()
        ' The number is read from the leading digits, and the trailing " ft" is ignored.
        Assert.Equal(12.0!, HHVal("12 ft"))
        Assert.Equal(2.5!, HHVal("2.5"))
    End Sub

    <Fact>
    Public Sub ChannelRunRefusesAZeroBottomWidth()
        Using w = OpenMainWindow()
            Dim menu As MainMenu = w.Panel1
            menu.TaskBut1.PerformClick() : Application.DoEvents()
            ' The flag is cleared first, so the final assertion shows that the refused run did not
            ' mark the channel as computed.
            ChCurrentCalc(Sc) = False
            Enter(menu, 2, "0", 4, "3", 5, "100", 6, "1", 7, "0.013", 8, "ExpressApp_Known_Q", 9, "50")
            Dim boxes = Answering(Sub() menu.RunBut.PerformClick())
            Assert.Contains("ExpressApp_Bottom_Width", Assert.Single(boxes))
            Assert.False(ChCurrentCalc(Sc))
        End Using
    End Sub

    <Fact>
    Public Sub ProjectInOtherUnitsIsRefused()
        Dim file = Path.Combine(Harness.DataDir, "Units.hxp")
        Using w = OpenMainWindow()
            FILN = file
            ' The project is saved while IsSI is False and then opened after switching to SI, so
            ' its units no longer match.
            Answering(Sub() FileModule.SaveFile())
            UnitConvertersManager.IsSI = True
            Try
                Dim boxes = Answering(Sub() FileModule.OpenFile())
                Assert.Contains("FileModule_Incompatible_unit_title", boxes(0))
                Assert.Equal(String.Empty, FILN)
                Assert.Equal("ExpressApp_New_hxp", Title)
            Finally
                ' Restored in Finally so that later tests start in US units even when an assertion
                ' above fails.
                UnitConvertersManager.IsSI = False
            End Try
        End Using
    End Sub
End Class
