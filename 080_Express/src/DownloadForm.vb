' Downloads an update zip for the running application into an Updates folder beside the
' executable. Activated must run before any click, because it picks the news, zip and version file
' names from the assembly name and enables the download button only when a zip name was found.
' Load centers the form and hides the progress bar. The download button's caption is the only
' download state: the click handler sets it to Cancel, runs ModuleH.DownloadFile, then reads the
' caption again to decide whether to close quietly or show where the file was saved.
' DownloadProgress moves the bar from a percentage string.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class DownloadForm
    Inherits System.Windows.Forms.Form

    Private NewsText As String
    Private FileText As String
    Private VersionText As String
    ''' <summary>
    ''' Creates the folder through a late-bound Scripting.FileSystemObject only when it is absent,
    ''' so repeated downloads reuse the same Updates folder.
    ''' </summary>
    Sub FoldExists(ByRef Folder As String)
        Dim fso = CreateObject("Scripting.FileSystemObject")

        If fso.FolderExists(Folder) = False Then
            fso.CreateFolder(Folder)
        End If

    End Sub

    Private Sub cmdDownload_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDownload.Click

        ' A click while the caption reads Cancel only resets it to Download and exits; the earlier
        ' click, still inside DownloadFile, checks the caption when the download returns.
        If cmdDownload.Text = "Cancel" Then
            cmdDownload.Text = "Download"
            On Error GoTo 0
            Exit Sub
        End If

        cmdDownload.Text = "Cancel"
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True

        On Error GoTo ErrorTrap
        FoldExists(My.Application.Info.DirectoryPath & "\Updates")
        DownloadFile("http://downloads.example/Downloads/" & FileText, My.Application.Info.DirectoryPath & "\Updates\" & FileText)

        ' A caption back at Download means a second click came while DownloadFile ran, so the form
        ' closes without the saved-file message.
        If cmdDownload.Text = "Download" Then
            ProgressBar1.Value = 0
            ProgressBar1.Visible = False
            On Error GoTo 0
            Me.Close()
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
        If cmdDownload.Text = "Cancel" Then
            MsgBox("Your download has been saved to:" & vbCr & My.Application.Info.DirectoryPath & "\Updates" & vbCr & "Please read instructions contained therein for updating.")
            ProgressBar1.Visible = False
            cmdDownload.Text = "Download"
            On Error GoTo 0
            Me.Close()
            Exit Sub
        End If

        'Make sure we free the resource

ErrorTrap: ' Yes bad form but Microsoft forces us to use them
        ' Both caption checks above exit the sub, so this runs after a runtime error, including
        ' one raised inside ModuleH.DownloadFile; FileClose with no arguments closes every file
        ' opened through FileOpen.
        MsgBox("An error ocurred while downloading.", MsgBoxStyle.Information)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ProgressBar1.Visible = False
        FileClose()

        On Error GoTo 0
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

    End Sub

    Private Sub DownloadForm_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

        ' The version is appended only when it is absent, because Activated fires each time the
        ' form regains focus.
        If InStr(Label1.Text, " This version = ") = 0 Then
            ' Major, Minor and Revision are joined by dots, and Build is not used. For example,
            ' 3, 1, 5 shows 3.1.5, and 3, 1, 12 shows 3.1.12.
            Label1.Text = Label1.Text & " This version = " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
        End If

        cmdDownload.Text = "Download"

        ' Any other assembly name leaves all three file names Nothing, and Download disabled.
        Select Case My.Application.Info.AssemblyName
            Case "Hydro2004"
                NewsText = "Hydro2004News.txt"
                FileText = "Hydro2004u.zip"
                VersionText = "Hydro2004Update.txt"
            Case "Hydro2007"
                NewsText = "Hydro2007News.txt"
                FileText = "Hydro2007u.zip"
                VersionText = "Hydro2007Update.txt"
            Case "Storm2005"
                NewsText = "Storm2005News.txt"
                FileText = "Storm2005u.zip"
                VersionText = "Storm2005Update.txt"
            Case "HydraflowExpress"
                NewsText = "ExpressNews.txt"
                FileText = "Express2006u.zip"
                VersionText = "HydraflowExpressUpdate.txt"
            Case Else
                NewsText = Nothing
                FileText = Nothing
                VersionText = Nothing

        End Select

        cmdDownload.Enabled = FileText IsNot Nothing

    End Sub

    Private Sub DownloadForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        With Me
            ' Centers the form on the primary screen, converting pixels to twips and back; only X
            ' and Y are specified, so the zero width and height are ignored. A 1024-pixel-wide
            ' screen and a 400-pixel form give X = (1024 - 400) / 2 = 312.
            .SetBounds(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2), VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2), 0, 0, CType(Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y, Windows.Forms.BoundsSpecified))
            Me.Text = "Download Program Updates"
        End With

        ProgressBar1.Visible = False

    End Sub

    ''' <summary>
    ''' The string goes through CSng and then into the Integer Value, so "42" sets 42; text that is
    ''' not a number, or a value outside the bar's Minimum to Maximum, raises an error.
    ''' </summary>
    Sub DownloadProgress(ByRef intPercent As String)
        ProgressBar1.Value = CSng(intPercent)
    End Sub

    ''' <summary>
    ''' Forwards both arguments to ModuleH.DownloadFile, so an error it raises reaches the click
    ''' handler's ErrorTrap.
    ''' </summary>
    Private Sub DownloadFile(ByRef strURL As String, ByRef strDestination As String)
        ModuleH.DownloadFile(strURL, strDestination)
    End Sub

End Class
