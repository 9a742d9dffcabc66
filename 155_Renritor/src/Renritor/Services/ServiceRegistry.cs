namespace Renritor.Services
{
    /// <summary>
    /// The services of the CAD session, found by the type they are asked for; the map editor service
    /// is there from the start.
    /// </summary>
    public sealed class ServiceRegistry : ServiceContainer
    {
        private static readonly ServiceRegistry instance = new ServiceRegistry();

        private ServiceRegistry()
        {
            RegisterService(new Renritor.Map.MapServices.MapEditorService.MapEditorService(), false, true);
        }

        public static ServiceRegistry Instance { get { return instance; } }
    }
}
