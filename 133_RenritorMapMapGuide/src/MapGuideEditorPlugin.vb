' Makes sure the application has one MapGuideEditorService before it loads. OnPreLoad looks the
' service up by type and registers a new one, built from the application, only when none exists
' yet.
Imports System

Public Class MapGuideEditorPlugin
    Inherits Renritor.Forms.ApplicationPlugIn

    Public Sub New()
    End Sub

#Region "Load Application"
    Public Overrides Sub OnPreLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim service As MapGuideEditorService = CType(Application.Services.GetService(GetType(MapGuideEditorService)), MapGuideEditorService)
        If service Is Nothing Then
            Dim newService As New MapGuideEditorService(Application)
            Application.Services.RegisterService(newService)
        End If

    End Sub

#End Region


End Class
