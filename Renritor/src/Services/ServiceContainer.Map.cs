namespace Renritor.Services
{
    /// <summary>Registering and removing one service, as the map interface does with its own.</summary>
    public partial class ServiceContainer
    {
        public void RegisterService(IService service)
        {
            RegisterService(service, false, true);
        }

        public void DeregisterService(object service)
        {
            lock (services)
                services.Remove(service);
        }
    }
}
