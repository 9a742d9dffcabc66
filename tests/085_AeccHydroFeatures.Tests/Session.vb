Imports Autodesk.AutoCAD.DatabaseServices
Imports Xunit

' The host and its dialogs are one per process: the test classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the plug-in's commands through CadHost with a line-per-prompt script while a timer plays the
''' user at the dialogs: each step waits for a visible, enabled form of its type and then acts on it, posted
''' to the form so that a dialog it opens runs its own loop. Steps left over fail the test, and so
''' do forms still open after a minute (they are cancelled so that a test cannot hang).
''' </summary>
Friend Class Session
    Private Shared ReadOnly Plugin As String = GetType(AeccHydroFeatures.AeccCmdHydroFeatures).Assembly.Location
    Public Shared ReadOnly Samples As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "samples")

    Private ReadOnly steps As New Queue(Of KeyValuePair(Of String, Action(Of Form)))
    Private Output As String = ""

    ''' <summary>The next step: act on the form of this type (MessageBoxForm for a message box).</summary>
    Public Function [On](formType As String, act As Action(Of Form)) As Session
        steps.Enqueue(New KeyValuePair(Of String, Action(Of Form))(formType, act))
        Return Me
    End Function

    Public Function Run(ParamArray lines() As String) As Session
        Dim started As DateTime = DateTime.Now
        Dim timedOut As Boolean = False
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                Dim open = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                If (DateTime.Now - started).TotalSeconds > 60 Then
                    timedOut = True
                    open.ForEach(Sub(f) f.DialogResult = DialogResult.Cancel)
                ElseIf steps.Count > 0 Then
                    Dim form As Form = open.LastOrDefault(Function(f) f.Enabled AndAlso f.GetType().Name = steps.Peek().Key)
                    If form IsNot Nothing Then
                        Dim act As Action(Of Form) = steps.Dequeue().Value
                        form.BeginInvoke(New Action(Sub() act(form)))
                    End If
                End If
            End Sub
        timer.Start()
        Dim writer As New StringWriter
        Try
            CadHost.Host.Run(New String() {Plugin}, New StringReader(String.Join(vbLf, lines)), writer)
        Finally
            timer.Dispose()
            Output = writer.ToString()
        End Try
        Assert.False(timedOut, "A dialog was still open after a minute" & vbLf & Output)
        Assert.True(steps.Count = 0, "Steps not taken: " & String.Join(", ", steps.Select(Function(s) s.Key)) & vbLf & Output)
        Return Me
    End Function

    Public Shared Function Script(name As String, ParamArray more() As String) As String()
        Return File.ReadAllLines(Path.Combine(Samples, name)).Concat(more).ToArray()
    End Function

    Public Shared Function Control(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    Public Shared Sub Click(form As Form, name As String)
        Control(Of Button)(form, name).PerformClick()
    End Sub

    ''' <summary>Presses OK in a message box.</summary>
    Public Shared Sub Ok(form As Form)
        form.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
    End Sub

    ''' <summary>The model-space entities of a type, opened for read in the transaction.</summary>
    Public Shared Function Entities(Of T As Entity)(tr As Transaction) As List(Of T)
        Dim blocks As BlockTable = CType(tr.GetObject(Database.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim space As BlockTableRecord = CType(tr.GetObject(blocks(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
        Return space.Cast(Of ObjectId)().Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of T)().ToList()
    End Function

    Public Shared ReadOnly Property Database As Database
        Get
            Return Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        End Get
    End Property
End Class
