' Keeps the map frame from refreshing while a global record update runs, then refreshes it once
' the update is done. Each handler emits JavaScript into the web response. The script finds the
' main window by a session-specific name, takes its second frame as the map, and sets
' TB_NoRefresh. Updating sets it to 1, Updated sets it back to 0 and calls TBRefreshMap, and
' Canceled only sets it back to 0.
Imports Renritor.Forms.Events

<System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
Public Class Dialog
    Inherits Renritor.Forms.DialogPlugIn

    Public Sub New()
        MyBase.New()

    End Sub

    Private Sub Dialog_RecordGlobalUpdating(ByVal sender As Object, ByVal e As Renritor.Forms.Events.CancelEventArgs) Handles MyBase.RecordGlobalUpdating
        Dim code As String = ""
        ' Calling window.open with an empty URL and the name of an already open window returns
        ' that window without loading a page, so the session id suffix must match the name the
        ' main window was opened with.
        code &= "var MainWindow=window.open('','Main" & Application.SessionId & "');" & vbNewLine
        code &= "var MapWindow=MainWindow.frames[1];" & vbNewLine
        code &= "MapWindow.TB_NoRefresh=1;"
        Application.Web.AddJavaScriptCode(code)
    End Sub

    Private Sub MyDialog_RecordGlobalUpdated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.RecordGlobalUpdated
        Dim code As String = ""
        code &= "var MainWindow=window.open('','Main" & Application.SessionId & "');" & vbNewLine
        code &= "var MapWindow=MainWindow.frames[1];" & vbNewLine
        code &= "MapWindow.TB_NoRefresh=0;"
        code &= "MapWindow.TBRefreshMap();"
        Application.Web.AddJavaScriptCode(code)
    End Sub

    Private Sub MyDialog_RecordGlobalUpdatingCanceled(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.RecordGlobalUpdatingCanceled
        Dim code As String = ""
        code &= "var MainWindow=window.open('','Main" & Application.SessionId & "');" & vbNewLine
        code &= "var MapWindow=MainWindow.frames[1];" & vbNewLine
        code &= "MapWindow.TB_NoRefresh=0;"
        Application.Web.AddJavaScriptCode(code)
    End Sub
End Class
