Option Strict Off
Option Explicit On

''' <summary>
''' Start-up screen the application framework shows while the main window loads: the program's
''' title and version.
''' </summary>
Public NotInheritable Class SplashScreen
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(360, 120)
        Me.Controls.Add(New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, _
            .Font = New Font("Arial", 12.0!, FontStyle.Bold), _
            .Text = My.Application.Info.Title & vbNewLine & "Version " & My.Application.Info.Version.ToString()})
    End Sub
End Class
