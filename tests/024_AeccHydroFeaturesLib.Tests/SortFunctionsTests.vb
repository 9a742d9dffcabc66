Imports AeccHydroFeaturesLib
Imports Xunit

Public Class SortFunctionsTests
    ' The export writes the sections in the order this sort leaves them; its pivot is random, so
    ' several seeds are tried.
    <Fact>
    Public Sub SampleLinesAreSortedByStationWhateverPivotsAreDrawn()
        Dim stations As Double() = {500, 100, 900, 300, 700}
        For seed As Integer = 1 To 50
            VBMath.Rnd(-1)
            VBMath.Randomize(seed)
            Dim lines As C3DFuncs.SampleLineData() = stations.Select(Function(s) New C3DFuncs.SampleLineData With {.m_Station = s}).ToArray()
            SortFunctions.QuickSortSampleLines(lines, 0, lines.Length - 1)
            Assert.Equal({100.0, 300.0, 500.0, 700.0, 900.0}, lines.Select(Function(l) l.m_Station))
        Next
    End Sub
End Class
