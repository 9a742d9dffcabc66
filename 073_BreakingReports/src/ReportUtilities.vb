' Gathers the shared helpers the report forms rely on. These cover reaching the host application,
' the active land and survey documents and the database through COM interop, showing message
' boxes, opening help and files, and launching a report form. RunReport is the entry point: it
' calls InitCivil3D, which needs an active document and database and makes sure the breaking-tools
' ARX is loaded, and only then shows the form modally. Each read of AeccApp or AeccSurveyApp
' builds and initialises a new COM application object, so AeccDoc, AeccDb and AeccSurveyDoc repeat
' that creation on every access.
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.UiSurvey
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.ApplicationServices

Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Runtime.InteropServices

Friend Class ReportUtilities

#Region "  常量定义"
    ' Help索引（都是相同的）
    Public Const IDH_AECC_SURFACE_CROSSING_BREAKLINE_REPORT_DLG As String = "IDH_AECC_SURFACE_CROSSING_BREAKLINE_REPORT_DLG"
    Public Const IDH_AECC_SURFACE_BREAKLINE_CHECK_REPORT_DLG As String = "IDH_AECC_SURFACE_BREAKLINE_CHECK_REPORT_DLG"
    <DllImportAttribute("kernel32.dll")> _
    Public Shared Function GetUserDefaultLCID() As UInteger
    End Function
#End Region

#Region "  Property"
    Public Shared ReadOnly Property QuadatorApp() As IQuadatorApplication
        Get
            Return Autodesk.AutoCAD.ApplicationServices.Application.QuadatorApplication
        End Get
    End Property

    ''' <summary>
    ''' Creates a new instance of the AeccApplication COM object
    ''' </summary>
    ''' <returns>IAeccApplication object</returns>
    Public Shared ReadOnly Property AeccApp() As UiLand.IAeccApplication
        Get
            ' A new object is created and initialised with the host application on every access;
            ' nothing is cached between calls.
            Dim newApp As New UiLand.AeccApplication
            newApp.Init(QuadatorApp)
            Return newApp
        End Get
    End Property

    ''' <summary>
    ''' Creates a new instance of the AeccSurveyApplication COM object
    ''' </summary>
    ''' <returns>IAeccSurveyApplication object</returns>
    Public Shared ReadOnly Property AeccSurveyApp() As UiSurvey.IAeccSurveyApplication
        Get
            Dim newApp As New UiSurvey.AeccSurveyApplication
            newApp.Init(QuadatorApp)
            Return newApp
        End Get
    End Property

    ''' <summary>
    ''' Reads the survey document
    ''' </summary>
    ''' <returns>IAeccSurveyDocument</returns>
    Public Shared ReadOnly Property AeccSurveyDoc() As UiSurvey.IAeccSurveyDocument
        Get
            Return AeccSurveyApp.ActiveDocument
        End Get
    End Property

    ''' <summary>
    ''' Returns the Current Land Desktop Document
    ''' </summary>
    ''' <returns>IAeccDocument</returns>
    Public Shared ReadOnly Property AeccDoc() As UiLand.IAeccDocument
        Get
            Return AeccApp.ActiveDocument
        End Get
    End Property

    ''' <summary>
    ''' Returns the Current Land Desktop Database
    ''' </summary>
    ''' <returns>IAeccDatabse</returns>
    Public Shared ReadOnly Property AeccDb() As Land.IAeccDatabase
        Get
            Try
                ' Any failure while reaching the active document's database yields Nothing instead
                ' of an exception, and InitCivil3D treats that as not ready.
                Return AeccApp.ActiveDocument.Database
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

#End Region

#Region "  方法"

#Region "   Check Initialize"
    Public Shared Function InitCivil3D() As Boolean
        ' Each property here builds its own application object. If either one is Nothing,
        ' initialisation stops before the ARX is checked or loaded.
        If IsNothing(AeccDoc) Or IsNothing(AeccDb) Then
            Return False
        End If
        ' Check for the ARX
        Call LoadArxBreakingTools()
        Return True
    End Function
#End Region

#Region "  封装ACAD的语句"
    ''' <summary>
    ''' 对ACAD的MsgBox进行封装
    ''' </summary>
    ''' <param name="msg">Message of the Msg Box</param>
    Shared Sub QUADATORMsgBox(ByVal msg As String, Optional ByVal title As String = Nothing)
        ' Only Nothing selects the default localized title; any other value passed in is used as
        ' the title as given.
        If (title Is Nothing) Then
            title = My.Resources.LocalizedStrings.ReportUtilitie_Msg_Title
        End If
        MsgBox(msg, MsgBoxStyle.OkOnly, title)
    End Sub
#End Region

#Region "  运行自己"
    ''' <summary>
    ''' 运行Form，对Form和Control进行封装
    ''' </summary>
    ''' <param name="frm"> VB的Form,自己继承自Form</param>
    Shared Sub RunReport(ByVal frm As Form)

        ' The form is shown only after initialisation succeeds. On failure the user sees the init
        ' error message and no form opens.
        If Not InitCivil3D() Then
            ' init denied - cannot report
            QUADATORMsgBox(My.Resources.LocalizedStrings.C3D_Msg_InitErr, My.Resources.LocalizedStrings.C3D_Msg_Title)
            Return
        End If

        ' ShowDialog blocks until the user closes the form.
        frm.ShowDialog()
        frm = Nothing
    End Sub

    ''' <summary>
    ''' 加载Arx（just-in-time）
    ''' </summary>
    Private Shared Sub LoadArxBreakingTools()
        Dim Arx() As String
        Dim objArx As String
        Dim boolLoad As Boolean
        ' ListArx supplies the names of the loaded ARX applications, and the loop stops at the
        ' first name equal to the breaking-tools file.
        Arx = QuadatorApp.ListArx
        boolLoad = False
        For Each objArx In Arx
            If objArx = "aeccuibreakingtools.arx" Then
                boolLoad = True
                Exit For
            End If
        Next
        ' Loading only when the name is absent keeps the same ARX from being loaded a second time.
        If Not boolLoad Then QuadatorApp.LoadArx("aeccuibreakingtools.arx")
    End Sub
#End Region

#Region "  打开Help文件"
    ''' <summary>
    ''' 打开acadland.chm文档
    ''' </summary>
    ''' <param name="topic">信息号</param>
    Shared Sub OpenHelp(ByVal topic As String)
        Try
            ' Any failure while reading the help path or opening help is swallowed, so the user
            ' sees nothing when help cannot be shown.
            Dim helpPath As String = QuadatorApp.Preferences.Files.HelpFilePath
            Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(helpPath, topic)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "打开html文档"
    ''' <summary>
    ''' 使用外部浏览器打开一个文件，主要是用于HTML文档
    ''' </summary>
    ''' <param name="fileName">文件名</param>
    Shared Sub OpenFileByDefaultBrowser(ByVal fileName As String)
        Try
            ' Process.Start hands the file to the program the system associates with it, such as
            ' the default browser for HTML. Failures are ignored silently.
            Process.Start(fileName)
        Catch ex As Exception
        End Try
    End Sub
#End Region


#End Region

End Class
