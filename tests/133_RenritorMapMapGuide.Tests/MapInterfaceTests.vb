Imports System.Text.RegularExpressions
Imports System.Threading.Tasks
Imports Renritor.Data.Provider
Imports Renritor.Map.MapGuide
Imports Renritor.Map.PromptResults
Imports Xunit

Partial Public Class MapInterfaceTests

    ''' <summary>A signed-in session's application with the map interface and its editor plug-in loaded.</summary>
    Private Shared Function LoadSession(ByRef application As Renritor.Forms.Application) As MapInterface
        application = New Renritor.Forms.Application()
        application.Login(New ConnectionIdentifier.SQLite(SampleDatabase()), "admin", "renritor")
        application.SessionId = "S1"
        Dim map As New MapInterface(application)
        Dim plugIn As New MapGuideEditorPlugin()
        plugIn.Application = application
        plugIn.OnPreLoad(plugIn, EventArgs.Empty)
        Return map
    End Function

    ''' <summary>The script sent to the browser up to the prompt on its command line.</summary>
    Private Shared Function PromptScript(ByVal application As Renritor.Forms.Application) As String
        ' Each TakeJavaScriptCode result is appended, so several pieces of queued script can be
        ' joined. Polling stops once the command-line call appears, or after 100 tries 50 ms apart
        ' (about five seconds). On a timeout the partial script is returned and the caller's regex
        ' then finds no match.
        Dim script As String = ""
        For i As Integer = 1 To 100
            script &= application.Web.TakeJavaScriptCode()
            If script.Contains("TB_CmdLineExecute") Then Exit For
            Threading.Thread.Sleep(50)
        Next
        Return script
    End Function

    <Fact>
    Public Sub NumberPromptWaitsForTheBrowsersAnswer()
        Dim application As Renritor.Forms.Application = Nothing
        Dim map As MapInterface = LoadSession(application)
        Dim editor As MapGuideEditorService = CType(application.Services.GetService(GetType(MapGuideEditorService)), MapGuideEditorService)

        ' On a server whose culture writes a decimal comma, the user accepts the offered default.
        Dim prompt As Task(Of MapPromptDoubleResult) = Task.Run(Function()
                                                                     ' The culture is set only on the worker thread that
                                                                     ' runs GetNumber. The default 2.5 must survive a
                                                                     ' decimal-comma culture and come back as 2.5.
                                                                     Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
                                                                     Return editor.GetNumber(New MapPromptDoubleOptions("Height") With {.DefaultValue = 2.5})
                                                                 End Function)
        Dim script As String = PromptScript(application)
        ' Group 1 captures the first quoted argument, used as the interaction key. Group 2
        ' captures the offered default, which may be empty. Sending that default back as the
        ' answer stands for the user accepting it.
        Dim answer As Match = Regex.Match(script, "TB_CmdLineExecute\(""([^""]+)"",""Height"",""double"",""([^""]*)""")
        ' The script has to open the main window named after the session id set in LoadSession.
        ' Changing SessionId there changes 'MainS1'.
        Assert.StartsWith("var MainWindow=window.open('','MainS1');", script)
        Assert.True(Renritor.Forms.Web.Interaction.Answer(answer.Groups(1).Value, answer.Groups(2).Value))

        ' The five-second wait keeps the test from hanging if the answer never releases GetNumber.
        Assert.True(prompt.Wait(5000))
        Assert.Equal(MapPromptStatus.OK, prompt.Result.Status)
        Assert.Equal(2.5, prompt.Result.Value)
    End Sub

    <Fact>
    Public Sub PromptWithoutMessageOrWithEscapeEndsWithoutANumber()
        Dim application As Renritor.Forms.Application = Nothing
        Dim map As MapInterface = LoadSession(application)
        Dim editor As MapGuideEditorService = CType(application.Services.GetService(GetType(MapGuideEditorService)), MapGuideEditorService)
        ' An empty message returns NullOrEmpty at once, without waiting for the browser, so no
        ' task is needed here.
        Assert.Equal(MapPromptStatus.NullOrEmpty, editor.GetNumber(New MapPromptDoubleOptions("")).Status)

        Dim prompt As Task(Of MapPromptStringResult) = Task.Run(Function() editor.GetString(New MapPromptStringOptions("Name")))
        Dim script As String = PromptScript(application)
        ' Answering with "KeyPressing_Esc" instead of a value ends the string prompt as Canceled.
        Renritor.Forms.Web.Interaction.Answer(Regex.Match(script, "TB_CmdLineExecute\(""([^""]+)""").Groups(1).Value, "KeyPressing_Esc")
        Assert.True(prompt.Wait(5000))
        Assert.Equal(MapPromptStatus.Canceled, prompt.Result.Status)
    End Sub

    <Fact>
    Public Sub OnlyAConnectionAddedToTheMapHasLayersInIt()
        ' A session without a map interface: the editor service finds no map and no layers.
        Dim bare As New Renritor.Forms.Application()
        ' This application gets the plug-in but no MapInterface.
        bare.Login(New ConnectionIdentifier.SQLite(SampleDatabase()), "admin", "renritor")
        Dim plugIn As New MapGuideEditorPlugin()
        plugIn.Application = bare
        plugIn.OnPreLoad(plugIn, EventArgs.Empty)
        Dim editor As MapGuideEditorService = CType(bare.Services.GetService(GetType(MapGuideEditorService)), MapGuideEditorService)
        ' Without a map interface the result is False even for a connection of this very session.
        Assert.False(editor.HasRenritorLayers(New Renritor.Data.TBConnection(bare.Connection)))

        Dim application As Renritor.Forms.Application = Nothing
        Dim map As MapInterface = LoadSession(application)
        editor = CType(application.Services.GetService(GetType(MapGuideEditorService)), MapGuideEditorService)
        Dim shown As New Renritor.Data.TBConnection(application.Connection)
        ' Jobs are set with job 7 selected before the connection is added, as in the messages test
        ' below.
        shown.Jobs = New Renritor.Data.JobCollection()
        shown.Jobs.Selected = New Renritor.Data.Job() With {.ID = 7}
        map.AddConnection(shown)
        ' Only the TBConnection object passed to AddConnection counts. A fresh one over the same
        ' application.Connection, never added and without jobs, reports no layers.
        Assert.True(editor.HasRenritorLayers(shown))
        Assert.False(editor.HasRenritorLayers(New Renritor.Data.TBConnection(application.Connection)))
    End Sub

    <Fact>
    Public Sub MessagesGoToTheStatusLineUnlessAListenerCancelsThem()
        Dim application As Renritor.Forms.Application = Nothing
        Dim map As MapInterface = LoadSession(application)
        ' The connection's jobs with the one selected, as the map interface reads them (the core leaves them unset).
        Dim connection As New Renritor.Data.TBConnection(application.Connection)
        connection.Jobs = New Renritor.Data.JobCollection()
        connection.Jobs.Selected = New Renritor.Data.Job() With {.ID = 7}
        Dim handle As Integer = map.AddConnection(connection)
        ' The first added connection gets handle 1, and Connections lists the handles in use.
        Assert.Equal(1, handle)
        Assert.Equal(New Integer() {1}, map.Connections)

        ' The CR and LF each become a space, and the angle brackets are HTML-escaped. For example,
        ' "Pipe" & vbCrLf & "<7>" is sent as "Pipe  &lt;7&gt;" with two spaces.
        map.WriteMessage("Pipe" & vbCrLf & "<7>")
        Assert.Contains("MapWindow.SetWebStatusMsg(""Pipe  &lt;7&gt;"");", application.Web.TakeJavaScriptCode())

        ' Setting e.Cancel in a MessageReceived handler stops the message before any status-line
        ' script is queued.
        AddHandler map.MessageReceived, Sub(sender, e) e.Cancel = True
        map.WriteMessage("Hidden")
        Assert.DoesNotContain("Hidden", application.Web.TakeJavaScriptCode())
    End Sub

End Class
