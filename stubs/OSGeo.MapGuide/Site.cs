// Stand-in for the map server platform API: the site connection that hands out the services (the
// resource service over the stand-in's repository, the feature service over the feature data
// library stand-in, the rendering service of Rendering.Plot156.cs, the mapping and KML services of Pages.Web.cs).
using System;

namespace OSGeo.MapGuide
{
    public partial class MgUserInformation : MgDisposable
    {
        public MgUserInformation() { }
        public MgUserInformation(string userName, string password) { UserName = userName; }
        public string UserName { get; private set; }
    }

    public class MgSiteConnection : MgGuardDisposable
    {
        private MgUserInformation user;

        public void Open(MgUserInformation userInformation) { user = userInformation; }

        public MgService CreateService(int serviceType)
        {
            MgService service;
            switch (serviceType)
            {
                case MgServiceType.ResourceService: service = new MgResourceService(); break;
                case MgServiceType.FeatureService: service = new MgFeatureService(); break;
                case MgServiceType.RenderingService: service = new MgRenderingService(); break;
                case MgServiceType.MappingService: service = new MgMappingService(); break;
                case MgServiceType.KmlService: service = new MgKmlService(); break;
                default: throw new MgServiceNotSupportedException(serviceType);
            }
            service.SessionId = user == null ? string.Empty : user.SessionId ?? string.Empty;
            return service;
        }
    }

    public class MgServiceNotSupportedException : MgException
    {
        public MgServiceNotSupportedException(int serviceType) : base("Service not supported: " + serviceType) { }
    }
}
