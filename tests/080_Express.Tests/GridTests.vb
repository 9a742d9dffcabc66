Imports Express

''' <summary>The grids' cell editors and the dialogs' lists, driven by pointer and key messages as a user types into them.</summary>
Public Class GridTests
    Private Shared ReadOnly XplatUI As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI")
    Private Shared ReadOnly WndProc As Reflection.MethodInfo = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

    ''' <summary>One step per key: its down and up messages posted to the control with the keyboard focus, as the
    ''' display sends them; the characters come from the key downs.</summary>
    Private Shared Function Press(ByVal ParamArray keys() As Keys) As IEnumerable(Of Action)
        Dim msgType = GetType(Control).Assembly.GetType("System.Windows.Forms.Msg")
        Dim post = XplatUI.GetMethod("PostMessage", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic, Nothing, {GetType(IntPtr), msgType, GetType(IntPtr), GetType(IntPtr)}, Nothing)
        Return keys.Select(Of Action)(Function(k) Sub()
                                                      Dim focus = XplatUI.GetMethod("GetFocus", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).Invoke(Nothing, Nothing)
                                                      For Each msg In {"WM_KEYDOWN", "WM_KEYUP"}
                                                          post.Invoke(Nothing, {focus, msgType.GetField(msg).GetValue(Nothing), New IntPtr(k), IntPtr.Zero})
                                                      Next
                                                  End Sub)
    End Function

    ''' <summary>The steps that type a number's digits and point, then a last key.</summary>
    Private Shared Function Typed(ByVal number As String, ByVal last As Keys) As IEnumerable(Of Action)
        Return Press(number.Select(Function(ch) If(ch = "."c, Keys.OemPeriod, CType(AscW(ch), Keys))).Concat({last}).ToArray())
    End Function

    ''' <summary>Clicks a point of a control with the pointer.</summary>
    Private Shared Sub Click(ByVal target As Control, ByVal p As Point)
        For Each msg In {&H200, &H201, &H202}
            WndProc.Invoke(target, {Message.Create(target.Handle, msg, New IntPtr(If(msg = &H201, 1, 0)), New IntPtr((p.Y << 16) Or p.X))})
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>The middle of a grid's cell.</summary>
    Private Shared Function Cell(ByVal grid As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, ByVal row As Integer, ByVal col As Integer) As Point
        Return New Point(Enumerable.Range(0, col).Sum(Function(c) grid.ColWidth(c)) + grid.ColWidth(col) \ 2, Enumerable.Range(0, row).Sum(Function(r) grid.RowHeight(r)) + grid.RowHeight(row) \ 2)
    End Function

    ''' <summary>Chooses a page and its section type, then clicks the value cell of a row twice: the first click makes it
    ''' current, the second opens its editor.</summary>
    Private Shared Sub OpenCell(ByVal menu As MainMenu, ByVal task As RadioButton, ByVal section As RadioButton, ByVal row As Integer)
        task.PerformClick()
        section.PerformClick()
        Application.DoEvents()
        Click(menu.Grid, Cell(menu.Grid, row, 2))
        Click(menu.Grid, Cell(menu.Grid, row, 2))
    End Sub

    ''' <summary>Runs a user's steps in the modal dialog an action opens, one step a turn of the dialog's own message
    ''' loop, which takes the keys a step posts as it takes typed keys. Each step finds the dialog open.</summary>
    Private Shared Sub InDialog(Of T As Form)(ByVal open As Action, ByVal user As Func(Of T, IEnumerable(Of Action)))
        Dim failure As Exception = Nothing
        Dim steps As IEnumerator(Of Action) = Nothing
        Dim clock As Stopwatch = Stopwatch.StartNew()
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                   If f Is Nothing Then Return
                                   Try
                                       If steps Is Nothing Then
                                           ' The first step waits until the window manager has activated the dialog (its Activated sets it up).
                                           If Not IsActive(f) AndAlso clock.Elapsed.TotalSeconds < 10 Then Return
                                           steps = user(f).GetEnumerator()
                                       End If
                                       If steps.MoveNext() Then steps.Current()() Else timer.Stop()
                                   Catch ex As Exception
                                       failure = ex
                                       f.Close()
                                   End Try
                               End Sub
        timer.Start()
        open()
        timer.Dispose()
        If failure IsNot Nothing Then Throw New Xunit.Sdk.XunitException(failure.ToString())
        Assert.True(steps IsNot Nothing AndAlso Not steps.MoveNext(), GetType(T).Name & " closed before the user's last step")
    End Sub

    <Fact>
    Public Sub StaElevTakesRowsTypedWithEnterBetweenCells()
        Using w = OpenMainWindow()
            Dim menu As MainMenu = w.Panel1
            ' The user-defined channel's section cell opens the station-elevation dialog.
            InDialog(Of StaElev)(Sub() OpenCell(menu, menu.TaskBut1, menu.RadioButton5, 4),
                                 Function(f)
                                     Dim grid = f.GridStaElev
                                     ' The dialog is laid out; row 1's station cell is current: each value is typed and Enter ends its
                                     ' edit; a click moves on.
                                     Dim steps As New List(Of Action) From {Sub() AssertLaidOut(f)}
                                     steps.AddRange(Typed("0", Keys.Enter))
                                     For Each entry In {(1, 2, "105"), (2, 1, "10"), (2, 2, "100.5"), (3, 1, "99")}
                                         steps.Add(Sub() Click(grid, Cell(grid, entry.Item1, entry.Item2)))
                                         steps.AddRange(Typed(entry.Item3, If(entry.Item3 = "99", Keys.Escape, Keys.Enter)))
                                     Next
                                     ' Escape in the open cell dropped what was typed there, and the dialog stays.
                                     steps.Add(Sub() Assert.Equal("", grid.TextMatrix(3, 1)))
                                     steps.AddRange(Typed("20", Keys.Enter))
                                     steps.Add(Sub() Click(grid, Cell(grid, 3, 2)))
                                     steps.AddRange(Typed("104", Keys.Enter))
                                     steps.Add(Sub() Click(f.OKButton, New Point(f.OKButton.Width \ 2, f.OKButton.Height \ 2)))
                                     Return steps
                                 End Function)
        End Using
        ' The rows as typed, and nothing below them, come back to the main window; the lowest point is the invert.
        Assert.Equal({0!, 105.0!, 10.0!, 100.5!, 20.0!, 104.0!, 0!}, {StaEl(1, 0, Sc).Value, StaEl(1, 1, Sc).Value, StaEl(2, 0, Sc).Value, StaEl(2, 1, Sc).Value, StaEl(3, 0, Sc).Value, StaEl(3, 1, Sc).Value, StaEl(4, 0, Sc).Value})
        Assert.Equal(100.5!, ChInvEl(Sc).Value)
    End Sub

    <Fact>
    Public Sub DropDownListsAreAsWideAsTheirEntries()
        Using w = OpenMainWindow()
            Dim menu As MainMenu = w.Panel1
            ' The SCS hydrograph's Tc method cell opens its list, which drops on a click on it.
            OpenCell(menu, menu.TaskBut3, menu.RadioButton13, 4)
            Dim combo = Assert.IsType(Of ComboBox)(menu.Grid.Editor)
            Click(combo, New Point(combo.Width \ 2, combo.Height \ 2))
            Assert.True(combo.DroppedDown)
            Dim list = CType(GetType(ComboBox).GetField("listbox_ctrl", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(combo), Control)
            For Each item As String In combo.Items
                Assert.True(TextRenderer.MeasureText(item, list.Font).Width <= list.ClientSize.Width, item & " is wider than the list, " & list.ClientSize.Width)
            Next
            combo.DroppedDown = False
        End Using
    End Sub

    <Fact>
    Public Sub ReturnInAnOpenListOfTR55TakesTheEntryAndKeepsTheDialog()
        Using w = OpenMainWindow()
            Dim menu As MainMenu = w.Panel1
            ' The SCS hydrograph's Tc method TR55, from its list; its Tc cell opens the dialog.
            menu.TaskBut3.PerformClick()
            menu.RadioButton13.PerformClick()
            Choose(menu, 4, 2)
            InDialog(Of TR55)(Sub() OpenCell(menu, menu.TaskBut3, menu.RadioButton13, 5),
                              Function(f)
                                  Dim computed = Function() f.TCPANEL.Text <> "TR55_Time_of_conc___Tc___"
                                  Dim steps As New List(Of Action) From {Sub() AssertLaidOut(f)}
                                  ' In each kind of list (a fixed list and one that also takes typing) a click drops it, Down
                                  ' highlights the next entry and Return takes it: the list closes, the dialog stays and nothing
                                  ' is computed.
                                  For Each entry In {(f.SHALLOWV(0), "TR55_Unpaved"), (f.SHEETN(0), "0.013")}
                                      Dim list As ComboBox = entry.Item1
                                      steps.Add(Sub() Click(list, New Point(list.Width - 8, list.Height \ 2)))
                                      steps.Add(Sub() Assert.True(list.DroppedDown, list.Name))
                                      steps.AddRange(Press(Keys.Down, Keys.Return))
                                      steps.Add(Sub() Assert.Equal({entry.Item2, "False", "False"}, {list.Text, list.DroppedDown.ToString(), computed().ToString()}))
                                  Next
                                  ' Return elsewhere presses Compute, the default button.
                                  steps.Add(Sub() Click(f.SHEETL(0), New Point(4, f.SHEETL(0).Height \ 2)))
                                  steps.AddRange(Typed("100", Keys.Return))
                                  steps.Add(Sub() Assert.True(computed(), f.TCPANEL.Text))
                                  steps.Add(Sub() Click(f.EXITBUT, New Point(f.EXITBUT.Width \ 2, f.EXITBUT.Height \ 2)))
                                  Return steps
                              End Function)
        End Using
    End Sub
End Class
