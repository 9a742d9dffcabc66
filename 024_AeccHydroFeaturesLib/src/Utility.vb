' Replaces each case-sensitive occurrence of one substring with another.
Option Strict Off
Option Explicit On
Public Module Utility
    'Finds and replaces text within a string
    Function FRS(ByVal CurStr As String, ByVal OldChars As String, ByVal NewChars As String) As String
        Dim I As Integer
        Dim OldLen As Integer
        Dim NewLen As Integer

        OldLen = Len(OldChars)
        NewLen = Len(NewChars)

        ' An empty search text is never matched.
        I = IIf(OldLen > 0, InStr(1, CurStr, OldChars, CompareMethod.Binary), 0)


        Do While I > 0
            CurStr = (CurStr.Substring(0, I - 1) & NewChars & Mid(CurStr, I + OldLen))
            ' Searching past the inserted text stops a replacement containing the old text, such
            ' as a to aa, from matching again.
            I = InStr(I + NewLen, CurStr, OldChars, CompareMethod.Binary)
        Loop
        FRS = CurStr
    End Function
End Module
