Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports AeccCoGoEditor
Imports Autodesk.AutoCAD.Geometry

''' <summary>What a user does on the traverse editor: its buttons, grids and sample files.</summary>
Friend Module Editor

    Public Function Sample(name As String) As String
        Return Path.Combine(Path.GetDirectoryName(FormScript.Plugin), "samples", name)
    End Function

    Public Sub Click(form As Form, item As String, Optional strip As String = "TraverseToolStrip")
        FormScript.Control(Of ToolStrip)(form, strip).Items(item).PerformClick()
    End Sub

    Public Function Grid(form As Form, Optional name As String = "gridTraverseData") As DataGridView
        Return FormScript.Control(Of DataGridView)(form, name)
    End Function

    ''' <summary>Clicks a button cell: the current cell moves there and the grid reports the click.</summary>
    Public Sub ClickCell(grid As DataGridView, column As Integer, row As Integer)
        grid.CurrentCell = grid(column, row)
        GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.Instance Or BindingFlags.NonPublic) _
            .Invoke(grid, {New DataGridViewCellEventArgs(column, row)})
    End Sub

    ''' <summary>Types a value into a cell of the current row, as the grid takes an edit.</summary>
    Public Sub Type(grid As DataGridView, column As Integer, row As Integer, text As String)
        grid.CurrentCell = grid(column, row)
        grid(column, row).Value = text
    End Sub

    ''' <summary>Clicks a cell and types into it: the grid takes the text as the next cell is clicked.</summary>
    Public Sub TypeInto(grid As DataGridView, column As Integer, row As Integer, text As String)
        grid.CurrentCell = grid(column, row)
        grid.BeginEdit(True)
        grid.EditingControl.Text = text
    End Sub

    Public Sub SelectAdjustment(form As Form, index As Integer)
        CType(FormScript.Control(Of ToolStrip)(form, "TraverseToolStrip").Items("AdjustementDropDownList"), ToolStripComboBox).SelectedIndex = index
    End Sub

    ''' <summary>Closes the editor and the report window it may have left open.</summary>
    Public Sub CloseAll(form As Form)
        For Each other As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
            other.Close()
        Next
        form.Close()
    End Sub

    Public Function Legs(form As Form) As List(Of TraverseLeg)
        Return CType(form, DialogBase).g_Traverse.cLegs.Cast(Of TraverseLeg)().ToList()
    End Function

    Public Function XY(p As Point3d) As String
        Return p.X.ToString("0.0000") & "," & p.Y.ToString("0.0000")
    End Function
End Module
