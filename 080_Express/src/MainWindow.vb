''' <summary>
''' Hosts the Panel1 menu control in the top-level window. It copies Panel1's text into the window
''' caption, lets Panel1 veto closing through ReadyToClose, and loads Panel1 only when
''' MainMenu.m_bRunningFromC3D is set; otherwise the window closes and the application exits.
''' Activating the window also brings it to the foreground.
''' </summary>
Public Class MainWindow
    Inherits System.Windows.Forms.Form


    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer


    Public Sub MainMenuTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.TextChanged
        Me.Text = Panel1.Text
    End Sub
    Private Sub MainWindow_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        SetForegroundWindow(Me.Handle)
        Me.Focus()

    End Sub

    Private Sub MainWindow_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = Not Panel1.ReadyToClose()

    End Sub


    Private Sub MainWindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If (Not MainMenu.m_bRunningFromC3D) Then
            Me.Close()
            Application.Exit()
            Return
        End If

        Panel1.mainmenu_Load()
        SetForegroundWindow(Me.Handle)
        Me.Focus()

    End Sub
End Class
