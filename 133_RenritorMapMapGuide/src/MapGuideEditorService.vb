Imports Renritor.Data
Imports Renritor.Forms
Imports Renritor.Forms.Web
Imports Renritor.Map.MapServices.MapInterfaceService
Imports Renritor.Services
Imports Renritor.Data.Tools
Imports Renritor.Map.PromptResults
Imports System.Globalization
Imports Renritor.Map.MapServices.MapEditorService

''' <summary>
''' This class implements the IMapEditorService, which will help with editting symbols of layers 
''' into the map control.
''' </summary>
''' <remarks></remarks>
Public Class MapGuideEditorService
	Implements IMapEditorService

#Region "Fields"

	Protected mapInterface As MapInterface = Nothing

	Private previousNumber As Double = 0
	''' <summary>
	''' Changed only by GetString after an accepted entry.
	''' </summary>
	Private previousString As String = ""

#End Region ' Fields

#Region "Functions"

	''' <summary>
	''' Obtains a number from the user using the command line on the current map control.
	''' </summary>
	''' <remarks></remarks>
	Public Function GetNumber(ByVal doubleOpt As MapPromptDoubleOptions) As MapPromptDoubleResult Implements IMapEditorService.GetNumber
		Dim sb As Text.StringBuilder
		Dim defaultValue As Double?
		Dim result As MapPromptDoubleResult = Nothing

		If mapInterface Is Nothing Then
			Return New MapPromptDoubleResult(MapPromptStatus.NoMapControl, Nothing)
		End If

		If String.IsNullOrEmpty(doubleOpt.PromptMessage) Then
			Return New MapPromptDoubleResult(MapPromptStatus.NullOrEmpty, Nothing)
		End If

		Dim mInteraction As New Renritor.Forms.Web.Interaction

		If Not mInteraction.IsAvailable Then
			' The user is told why no prompt appears before the status is returned.
			mapInterface.Application.MessageBox(My.Resources.MapInterfaceUseInteractionInfo)
			Return New MapPromptDoubleResult(MapPromptStatus.IsInteractionNotAvailable, Nothing)
		End If

		mapInterface.ApplyResources()

		sb = New Text.StringBuilder
		defaultValue = doubleOpt.DefaultValue
		' AppendFormat adds no line break, so the next statement follows on the same line;
		' they stay separate because each ends in a semicolon. An empty URL with the name
		' "Main" plus the session id returns the already open window of that name.
		sb.AppendFormat("var MainWindow=window.open('','Main{0}');", mapInterface.Application.SessionId)
		sb.AppendLine("var MapWindow=MainWindow.frames[1];")

		' The prompt is only started when the viewer reports it is ready; otherwise the script
		' does nothing.
		sb.AppendLine("if (MapWindow.getViewerStatus(0))")
		sb.AppendLine("{")
		sb.AppendFormat(vbTab & "MapWindow.TB_CmdLineExecute(""{0}"",""{1}"",""double"",""{2}"");", mInteraction.Guid, EscapeJavaScript(doubleOpt.PromptMessage), If(defaultValue.HasValue, defaultValue.Value.ToString(CultureInfo.InvariantCulture), String.Empty))
		sb.AppendLine("}")
		mapInterface.Application.Web.AddJavaScriptCode(sb.ToString)

		' If Run returns False, the call ends with UndefinedError.
		If mInteraction.Run Then
			Dim res As String = mInteraction.Value
			' An empty reply or the Escape marker counts as a cancel; checking it before
			' parsing keeps a cancel from being reported as UndefinedError.
			If String.IsNullOrEmpty(res) OrElse res.Contains("KeyPressing_Esc") Then
				Return New MapPromptDoubleResult(MapPromptStatus.Canceled, Nothing)
			End If
			'We test if the returned value could be parsed
			Dim numParse As Double = Double.NaN
			' Invariant culture makes "1.5" read as 1.5 whatever the server culture is. Text
			' that does not parse falls through to UndefinedError.
			If Double.TryParse(res, NumberStyles.Float, CultureInfo.InvariantCulture, numParse) Then
				previousNumber = numParse
				Return New MapPromptDoubleResult(MapPromptStatus.OK, numParse)
			End If
		End If

		Return New MapPromptDoubleResult(MapPromptStatus.UndefinedError, Nothing)
	End Function

	''' <summary>
	''' Obtains a string from the user using the command line on the current map control.
	''' </summary>
	''' <remarks></remarks>
	Public Function GetString(ByVal stringOptions As MapPromptStringOptions) As MapPromptStringResult Implements IMapEditorService.GetString
		Dim sb As Text.StringBuilder
		Dim result As MapPromptDoubleResult = Nothing
		If mapInterface Is Nothing Then
			Return New MapPromptStringResult(MapPromptStatus.NoMapControl, Nothing)
		End If

		If String.IsNullOrEmpty(stringOptions.PromptMessage) Then
			Return New MapPromptStringResult(MapPromptStatus.NullOrEmpty, Nothing)
		End If

		Dim mInteraction As New Renritor.Forms.Web.Interaction

		If Not mInteraction.IsAvailable Then
			mapInterface.Application.MessageBox(My.Resources.MapInterfaceUseInteractionInfo)
			Return New MapPromptStringResult(MapPromptStatus.IsInteractionNotAvailable, Nothing)
		End If

		mapInterface.ApplyResources()


		sb = New Text.StringBuilder
		sb.AppendFormat("var MainWindow=window.open('','Main{0}');", mapInterface.Application.SessionId)
		sb.AppendLine("var MapWindow=MainWindow.frames[1];")

		sb.AppendLine("if (MapWindow.getViewerStatus(0))")
		sb.AppendLine("{")
		If Not stringOptions.AllowSpaces Then
			' The flag must be set before TB_CmdLineExecute, so it applies to this prompt.
			sb.AppendLine(" MapWindow.tbCmdLine.bAllowSpace=false;")
		End If
		' The last accepted string is offered as the default value, so the user can accept it
		' again.
		sb.AppendFormat(vbTab & "MapWindow.TB_CmdLineExecute(""{0}"",""{1}"",""string"",""{2}"");", mInteraction.Guid, EscapeJavaScript(stringOptions.PromptMessage), EscapeJavaScript(previousString))
		sb.AppendLine("}")
		mapInterface.Application.Web.AddJavaScriptCode(sb.ToString)

		If mInteraction.Run Then
			Dim res As String = mInteraction.Value
			If String.IsNullOrEmpty(res) OrElse res.Contains("KeyPressing_Esc") Then
				Return New MapPromptStringResult(MapPromptStatus.Canceled, Nothing)
			End If
			' Only stored after a non-empty entry that was not cancelled.
			previousString = res
			Return New MapPromptStringResult(MapPromptStatus.OK, res)
		End If
		Return New MapPromptStringResult(MapPromptStatus.UndefinedError, Nothing)
	End Function

	''' <summary>
	''' Makes a text safe to be placed inside a double-quoted JavaScript string.
	''' </summary>
	Private Shared Function EscapeJavaScript(ByVal value As String) As String
		' Nothing is returned unchanged, and the format call inserts it as empty text.
		If value Is Nothing Then
			Return value
		End If
		' Backslashes must be doubled first; otherwise the backslashes added for quotes and
		' line breaks would be doubled again. Example: a"b becomes a\"b, and a\b becomes a\\b.
		Return value.Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n")
	End Function

	''' <summary>
	''' Returns true if the current map contains layers connected to the given db.
	''' </summary>
	''' <param name="tbConnection">The db connection</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function HasRenritorLayers(ByVal tbConnection As TBConnection) As Boolean Implements IMapEditorService.HasRenritorLayers
		' Without a map no layers are shown; with one, those of the connections added to it.
		Return mapInterface IsNot Nothing AndAlso tbConnection IsNot Nothing AndAlso mapInterface.GetConnectionHandle(tbConnection) <> 0
	End Function

	''' <summary>
	''' This method should return true if the given service is compatible with the current 
	''' map engine service.
	''' </summary>
	''' <param name="service"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function IsCompatible(ByVal service As IService) As Boolean Implements IMapEditorService.IsCompatible
		' Only another MapGuideEditorService counts as compatible; Nothing gives False.
		If TypeOf service Is MapGuideEditorService Then
			Return True
		End If
		Return False
	End Function

	''' <summary>
	''' This says the type of services that should be registered in the application.
	''' </summary>
	''' <remarks></remarks>
	Public Sub RegisterRequiredServices() Implements Renritor.Services.IService.RegisterRequiredServices

	End Sub

	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
		End If
		Me.disposedValue = True
	End Sub

#Region " IDisposable Support "
	Private disposedValue As Boolean = False        ' To detect redundant calls

	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region

#End Region ' Functions

#Region "Constructor"

	''' <summary>
	''' This creates a new instance of the MapGuideEditorService object.
	''' </summary>
	''' <param name="application"></param>
	''' <remarks></remarks>
	Public Sub New(ByRef application As Renritor.Forms.Application)
		' Attach the map control, if possible
		Dim service As IMapInterfaceService
		Dim serviceType As Type = GetType(IMapInterfaceService)
		service = CType(application.Services.GetService(serviceType), IMapInterfaceService)
		' Without this service, mapInterface stays Nothing, and both prompts return
		' NoMapControl.
		If service IsNot Nothing Then
			mapInterface = CType(service.MapInterface, MapInterface)
		End If
	End Sub

#End Region ' Constructor

End Class
