Option Explicit On
Option Strict On

Imports System
Imports System.Windows.Forms

Public Class EnterAsTabDataGrid
    Inherits DataGridView
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' Masking modifiers lets Shift+Enter match; keyData keeps Shift, so it moves backward like
        ' Shift+Tab.
        Select Case keyData And Keys.KeyCode
            Case Keys.Enter
                Return ProcessTabKey(keyData)
        End Select
        Return MyBase.ProcessDialogKey(keyData)
    End Function
    ''' <summary>
    ''' Covers Enter outside cell editing; ProcessDialogKey covers it while editing.
    ''' </summary>
    Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
        Select Case e.KeyCode
            Case Keys.Enter
                Return ProcessTabKey(e.KeyData)
        End Select
        Return MyBase.ProcessDataGridViewKey(e)
    End Function
End Class
