''' <summary>Raises MessageReceived for a message before it is shown; a listener may cancel showing it.</summary>
Partial Public Class MapInterface

    Protected Sub OnMessageReceived(ByVal hintImportant As Boolean, ByVal message As String, ByVal cancelArgs As System.ComponentModel.CancelEventArgs)
        RaiseEvent MessageReceived(Me, New Renritor.Map.MessageReceivedEventArgs(hintImportant, message, cancelArgs))
    End Sub

End Class
