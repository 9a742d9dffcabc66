Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports CadHost

''' <summary>
''' Runs a command through the CadHost stand-in and drives the dialogs it opens as a user would:
''' each step waits until a form of its type is open, then acts on it (typing,
''' clicking). Message boxes no step waits for are read and closed with OK. A form left waiting
''' longer than the timeout is closed, so a broken job fails the test instead of hanging it.
''' </summary>
Friend Class FormScript
    Private ReadOnly steps As New Queue(Of KeyValuePair(Of String, Action(Of Form)))
    Private WithEvents timer As New Timer With {.Interval = 100}
    Private waited As Integer
    Private failure As Exception
    Public ReadOnly Messages As New List(Of String)
    Public TimedOut As Boolean
    Private ReadOnly seen As New HashSet(Of Form)

    Public Shared ReadOnly Plugin As String = GetType(AeccCoGoEditor.CoGoEditor).Assembly.Location

    Shared Sub New()
        ' The editor saves My.Settings in the user's settings folder; each test run starts with a
        ' fresh one, so settings saved by earlier runs do not count.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "124_AeccCoGoEditor.Tests-settings")
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", folder)
    End Sub

    Public Function [On](formType As String, act As Action(Of Form)) As FormScript
        steps.Enqueue(New KeyValuePair(Of String, Action(Of Form))(formType, act))
        Return Me
    End Function

    ''' <summary>Answers the next message box with the given button.</summary>
    Public Function Answer(result As DialogResult) As FormScript
        Return [On]("MessageBoxForm", Sub(f)
                                          Messages.Add(MessageText(f))
                                          f.DialogResult = result
                                      End Sub)
    End Function

    ''' <summary>Types a path into the open or save file dialog and presses its Open/Save button.</summary>
    Public Function ChooseFile(path As String) As FormScript
        Return [On]("DialogForm", Sub(f)
                                      Dim dialog As Object = Field(f, "owner")
                                      CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = path
                                      CType(Field(dialog, "openSaveButton"), Button).PerformClick()
                                  End Sub)
    End Function

    Public Function Run(ParamArray lines() As String) As String
        Dim output As New StringWriter()
        timer.Start()
        Try
            Host.Run({Plugin}, New StringReader(String.Join(vbLf, lines)), output)
        Finally
            timer.Stop()
            ' Dialogs closed but not disposed are disposed now, while drawing still works: under
            ' Mono, finalizing them at unload fails in GDI+ and takes the runner down.
            For Each f As Form In seen
                If Not f.IsDisposed Then f.Dispose()
            Next
        End Try
        If failure IsNot Nothing Then Throw New Exception("A step failed; output:" & vbLf & output.ToString(), failure)
        If steps.Count > 0 Then TimedOut = True
        Return output.ToString()
    End Function

    Private Sub Tick(sender As Object, e As EventArgs) Handles timer.Tick
        Dim shown As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
        seen.UnionWith(shown)
        Dim target As Form = If(steps.Count = 0, Nothing, shown.LastOrDefault(Function(f) f.GetType().Name = steps.Peek().Key))
        Dim box As Form = shown.LastOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
        If target IsNot Nothing Then
            waited = 0
            ' Run outside the tick: the host's timer does not tick again while a tick runs, and an
            ' action may open a nested dialog that later steps must reach.
            Dim act As Action(Of Form) = steps.Dequeue().Value
            target.BeginInvoke(New Action(Sub()
                                              Try
                                                  act(target)
                                              Catch ex As Exception
                                                  failure = If(failure, ex)
                                                  target.Close()
                                              End Try
                                          End Sub))
        ElseIf box IsNot Nothing Then
            Messages.Add(MessageText(box))
            box.DialogResult = DialogResult.OK
        ElseIf shown.Count > 0 Then
            waited += 1
            If waited > 100 Then
                TimedOut = True
                shown.Last().Close()
            End If
        End If
    End Sub

    Public Shared Function Control(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    Public Shared Function Field(target As Object, name As String) As Object
        Dim type As Type = target.GetType()
        While type IsNot Nothing
            Dim f As FieldInfo = type.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If f IsNot Nothing Then Return f.GetValue(target)
            type = type.BaseType
        End While
        Throw New MissingFieldException(target.GetType().Name, name)
    End Function

    Private Shared Function MessageText(box As Form) As String
        Return CStr(Field(box, "msgbox_text"))
    End Function
End Class
