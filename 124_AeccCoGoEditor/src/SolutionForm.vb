Public Class SolutionForm

    ' Class to enable user picks solution
    ' from two solutions presented as 2
    ' service entities on the drawing

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        ' Defines the two solutions color 
        Dim c1 As Autodesk.AutoCAD.Colors.Color
        Dim c2 As Autodesk.AutoCAD.Colors.Color
        c1 = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, My.Settings.TempGraphicsSolution1)
        c2 = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, My.Settings.TempGraphicsSolution2)
        ' ColorValue turns the ACI index from settings into an RGB colour, matching each button to
        ' its preview.
        Solution1Button.BackColor = c1.ColorValue
        Solution2Button.BackColor = c2.ColorValue
    End Sub

    ''' <summary>
    ''' This button's DialogResult is OK, which the caller reads as solution 1.
    ''' </summary>
    Private Sub Solution1Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Solution1Button.Click
        Me.Hide()
        Me.Dispose()
        Return
    End Sub

    ''' <summary>
    ''' Cancel here means solution 2, not abort.
    ''' </summary>
    Private Sub Solution2Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Solution2Button.Click
        Me.Hide()
        Me.Dispose()
        Return
    End Sub

End Class
