using System;
using System.Collections.Generic;

namespace Renritor.Services
{
    /// <summary>A service of the product's application, registered in its <see cref="ServiceContainer"/>.</summary>
    public interface IService
    {
        /// <summary>Whether this service can stand beside the given one.</summary>
        bool IsCompatible(IService service);

        /// <summary>Registers the services this one needs.</summary>
        void RegisterRequiredServices();
    }

    /// <summary>The application's services, found by the type they are asked for.</summary>
    public partial class ServiceContainer
    {
        private readonly List<object> services = new List<object>();

        /// <summary>Registers the service (replacing one of its kind where asked), then the services it needs.</summary>
        public void RegisterService(IService service, bool replace, bool startNow)
        {
            lock (services)
            {
                if (replace)
                    services.RemoveAll(s => s.GetType() == service.GetType());
                services.Add(service);
            }
            service.RegisterRequiredServices();
        }

        /// <summary>The first service of (or derived from) the type; null when none is registered.</summary>
        public object GetService(Type type)
        {
            lock (services)
                return services.Find(type.IsInstanceOfType);
        }

        public T GetService<T>() where T : class
        {
            return GetService(typeof(T)) as T;
        }
    }
}
