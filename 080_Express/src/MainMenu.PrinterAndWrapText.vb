' Provides the MainMenu control with a VB6-style printer that is created on first use, and with a
' word-wrap routine. WrapText splits text on single spaces and measures each word in the Tips
' control's font. It starts a new line with a carriage return whenever the current line, plus a
' space and the next word, would be wider than W.
Imports System.Drawing.Printing
Imports System.Math
Imports C1.Win.C1FlexGrid.Classic
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.IO
Imports System.Threading
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Imaging
Imports rtf
Imports System.Management
Partial Public Class MainMenu
   Inherits System.Windows.Forms.UserControl
#Region " Member Variables "
    Public WithEvents Grid As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Public WithEvents GridCR As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic

    Public Shared m_bRunningFromC3D As Boolean = False
    Public Shared EXPFileChanged As Boolean = False
#End Region

    Public Shared ReadOnly Property GetCurrentInstance() As MainMenu
        Get
            Return _currentInstance
        End Get
    End Property

#Region "STANDARD FORMS GETSET"

    Public Shared Property Printer() As PowerPacks.Printing.Compatibility.VB6.Printer
        Get
            ' The printer is built on first read, and later reads return the same object until the
            ' setter replaces it.
            If ExpressPrinter Is Nothing Then ExpressPrinter = New PowerPacks.Printing.Compatibility.VB6.Printer()
            Return ExpressPrinter
        End Get
        Set(ByVal value As PowerPacks.Printing.Compatibility.VB6.Printer)
            ExpressPrinter = value
        End Set
    End Property

    Public Function WrapText(ByVal str As String, ByVal W As Single) As String
        Dim ss As Graphics = Tips.CreateGraphics
        Dim StrFit As String
        Dim stSpace As Single, TmpStr As String
        Dim LW As Single
        Dim i As Integer
        Dim LineText() As String = str.Split(New Char() {" "c})
        Dim TmpStr2 As String
        LW = ss.MeasureString(" ", Tips.Font).Width

        ' A first word wider than W stays whole on the first line, because words are never split.
        ' Empty input gives one empty element and comes back empty.
        StrFit = LineText(0)
        TmpStr2 = LineText(0)
        For i = 1 To LineText.Count - 1
            stSpace = ss.MeasureString(TmpStr2, Tips.Font).Width
            TmpStr = LineText(i)
            ' With a line of width 80, a word of 30, a space of 5 and W of 110, the total is 115,
            ' so the word wraps.
            If stSpace + ss.MeasureString(TmpStr, Tips.Font).Width + LW <= W Then
                StrFit = StrFit & " " & LineText(i)
                TmpStr2 = TmpStr2 & " " & LineText(i)
            Else
                StrFit = StrFit & Chr(13) & LineText(i)
                TmpStr2 = LineText(i)
            End If
        Next
        ss.Dispose()
        Return StrFit
    End Function

#End Region

End Class
