Namespace Global.Renritor.Map.MapServices.MapEditorService
    ''' <summary>
    ''' The map's editor service: numbers and strings asked for on the map's command line, and
    ''' whether a connection's data is shown in the map.
    ''' </summary>
    Public Interface IMapEditorService
        Inherits Renritor.Services.IService, IDisposable

        Function GetNumber(ByVal doubleOpt As Renritor.Map.PromptResults.MapPromptDoubleOptions) As Renritor.Map.PromptResults.MapPromptDoubleResult
        Function GetString(ByVal stringOptions As Renritor.Map.PromptResults.MapPromptStringOptions) As Renritor.Map.PromptResults.MapPromptStringResult
        Function HasRenritorLayers(ByVal tbConnection As Renritor.Data.TBConnection) As Boolean
    End Interface
End Namespace
