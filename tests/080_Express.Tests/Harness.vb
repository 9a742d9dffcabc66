Imports System.Drawing.Printing
Imports System.IO
Imports Express

''' <summary>
''' Starts the program's state the way MyApplication_Startup leaves it after a passed launch check
''' (the check itself is never passed here), answers modal boxes, and catches printed pages.
''' </summary>
Module Harness
    Public ReadOnly DataDir As String = Path.Combine(Path.GetTempPath(), "express-tests")

    Public Sub StartBehindCheck()
        StartWindowManager()
        Directory.CreateDirectory(DataDir)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HHApps", "Express", "Express.ini"), Path.Combine(DataDir, "Express.ini"), True)
        LocalRootFolderExpress = DataDir
        LocalRootFolderIDF = DataDir
        MainMenu.m_bRunningFromC3D = True
        MainMenu.InitializeAtStartUp()
        ' The values each section type keeps for its radio button start empty, as in a program just started.
        ClearAllVariables()
    End Sub

    Public Function OpenMainWindow() As MainWindow
        StartBehindCheck()
        Return Show(New MainWindow())
    End Function

    Private WindowManager As Process

    ''' <summary>
    ''' Starts a window manager on the tests' display, as a desktop has one (the README starts the program with one):
    ''' under Mono only a window manager activates a window, and the dialogs set themselves up when activated. It is
    ''' ready once it activates a window shown on the display.
    ''' </summary>
    Private Sub StartWindowManager()
        If WindowManager IsNot Nothing Then Return
        WindowManager = Process.Start(New ProcessStartInfo("jwm") With {.UseShellExecute = False, .RedirectStandardError = True})
        WindowManager.BeginErrorReadLine()
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() If Not WindowManager.HasExited Then WindowManager.Kill()
        For i As Integer = 1 To 20
            Using probe As New Form()
                If Activate(probe, 1) Then Return
            End Using
        Next
        Throw New TimeoutException("the window manager activates no window")
    End Sub

    ''' <summary>Shows a form and waits until the window manager has activated it.</summary>
    Private Function Activate(ByVal form As Form, ByVal seconds As Double) As Boolean
        Dim activated As Boolean
        AddHandler form.Activated, Sub() activated = True
        form.Show()
        Dim clock As Stopwatch = Stopwatch.StartNew()
        Do Until activated OrElse clock.Elapsed.TotalSeconds > seconds
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return activated
    End Function

    Private ReadOnly GetActive As Reflection.MethodInfo = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI").GetMethod("GetActive", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)

    ''' <summary>Whether the window manager has made the form the active window (Mono's Form.ActiveForm tells no form
    ''' once a dialog has been closed and is shown again).</summary>
    Public Function IsActive(ByVal form As Form) As Boolean
        Return form.IsHandleCreated AndAlso CType(GetActive.Invoke(Nothing, Nothing), IntPtr) = form.Handle
    End Function

    ''' <summary>Shows a form as the program does; the window manager activates it.</summary>
    Public Function Show(Of T As Form)(ByVal form As T) As T
        Assert.True(Activate(form, 10), form.Name & " is not activated")
        Return form
    End Function

    ''' <summary>Runs an action that opens modal boxes, pressing their default button as a user would (No in a
    ''' message box when declining).</summary>
    Public Function Answering(ByVal action As Action, Optional ByVal fileName As String = Nothing, Optional ByVal declining As Boolean = False) As List(Of String)
        Dim seen As New List(Of String)
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If f.Modal Then
                                           seen.Add(f.Text & ": " & Describe(f))
                                           If fileName IsNot Nothing Then TypeFileName(f, fileName)
                                           If declining AndAlso f.GetType().Name = "MessageBoxForm" Then
                                               f.DialogResult = DialogResult.No
                                           ElseIf f.AcceptButton IsNot Nothing Then
                                               f.AcceptButton.PerformClick()
                                           Else
                                               f.Close()
                                           End If
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>Types the name into a file dialog's editable name box.</summary>
    Private Sub TypeFileName(ByVal c As Control, ByVal fileName As String)
        For Each child As Control In c.Controls
            If TypeOf child Is ComboBox AndAlso CType(child, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then child.Text = fileName
            TypeFileName(child, fileName)
        Next
    End Sub

    Private Function Describe(ByVal c As Control) As String
        Dim s As String = String.Empty
        For Each child As Control In c.Controls
            s &= child.Text & " " & Describe(child)
        Next
        Dim field = c.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If field IsNot Nothing Then s &= CStr(field.GetValue(c))
        Return s.Trim()
    End Function

    ''' <summary>Sets the current cell of a grid and edits it as typed, raising BeforeEdit and AfterEdit.</summary>
    Public Sub Type(ByVal grid As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, ByVal row As Integer, ByVal col As Integer, ByVal text As String)
        If grid.StartEditing(row, col) Then
            grid.Editor.Text = text
            grid.FinishEditing()
        End If
    End Sub

    ''' <summary>Types each (row, text) pair into the value column of the page's input grid.</summary>
    Public Sub Enter(ByVal menu As MainMenu, ByVal ParamArray rowsAndTexts() As Object)
        For i As Integer = 0 To rowsAndTexts.Length - 1 Step 2
            Type(menu.Grid, CInt(rowsAndTexts(i)), 2, CStr(rowsAndTexts(i + 1)))
        Next
    End Sub

    ''' <summary>Opens a value cell of the page's input grid and takes the entry at a position of the list the page built.</summary>
    Public Sub Choose(ByVal menu As MainMenu, ByVal row As Integer, ByVal entry As Integer)
        Assert.True(menu.Grid.StartEditing(row, 2))
        Assert.IsType(Of ComboBox)(menu.Grid.Editor).SelectedIndex = entry
        menu.Grid.FinishEditing()
    End Sub

    ''' <summary>Draws printed pages into bitmaps.</summary>
    Public Class PagePrinter
        Inherits PrintController
        Public ReadOnly Pages As New List(Of Bitmap)

        Public Overrides Function OnStartPage(ByVal document As PrintDocument, ByVal e As PrintPageEventArgs) As Graphics
            Dim page As New Bitmap(e.PageBounds.Width, e.PageBounds.Height)
            page.SetResolution(100, 100)
            Pages.Add(page)
            Dim g As Graphics = Graphics.FromImage(page)
            g.Clear(Color.White)
            Return g
        End Function

        Public Overrides Sub OnEndPage(ByVal document As PrintDocument, ByVal e As PrintPageEventArgs)
            e.Graphics.Dispose()
        End Sub

        Public Function Inked(ByVal page As Integer) As Integer
            Dim n As Integer
            For x As Integer = 0 To Pages(page).Width - 1 Step 3
                For y As Integer = 0 To Pages(page).Height - 1 Step 3
                    If Pages(page).GetPixel(x, y).GetBrightness() < 0.6 Then n += 1
                Next
            Next
            Return n
        End Function
    End Class

    Public Function CapturePrinter() As PagePrinter
        Dim pages As New PagePrinter()
        MainMenu.Printer = New Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer() With {.PrintController = pages}
        Return pages
    End Function
End Module
