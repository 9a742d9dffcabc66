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

    Private validatedCell As DataGridViewCellEventArgs
    ''' <summary>
    ''' Mono's grid raises CellValidated before it writes the edited value into the cell (so before
    ''' CellValueChanged) and then writes that value over what the handler put there; the framework
    ''' raises it with the value in the cell. It is held until the edit has ended, and in the new row,
    ''' whose cells Mono reads as empty until that edit has made it a row, until the cell is left.
    ''' </summary>
    Protected Overrides Sub OnCellValidated(ByVal e As DataGridViewCellEventArgs)
        If IsCurrentCellInEditMode Then validatedCell = e Else MyBase.OnCellValidated(e)
    End Sub
    Protected Overrides Sub OnCellEndEdit(ByVal e As DataGridViewCellEventArgs)
        If e.RowIndex <> NewRowIndex Then RaiseHeldCellValidated()
        MyBase.OnCellEndEdit(e)
    End Sub
    Protected Overrides Sub OnCellLeave(ByVal e As DataGridViewCellEventArgs)
        RaiseHeldCellValidated()
        MyBase.OnCellLeave(e)
    End Sub
    Private Sub RaiseHeldCellValidated()
        Dim validated As DataGridViewCellEventArgs = validatedCell
        validatedCell = Nothing
        If validated IsNot Nothing Then MyBase.OnCellValidated(validated)
    End Sub
    ''' <summary>
    ''' Mono's grid adds its new row without raising RowsAdded, so it is raised as the user enters
    ''' that row: what its handler writes is in the row typed into.
    ''' </summary>
    Protected Overrides Sub OnUserAddedRow(ByVal e As DataGridViewRowEventArgs)
        OnRowsAdded(New DataGridViewRowsAddedEventArgs(NewRowIndex, 1))
        MyBase.OnUserAddedRow(e)
    End Sub
End Class
