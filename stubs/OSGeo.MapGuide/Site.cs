// Stand-in for the map server platform API: the site connection that hands out the services (the
// resource service over the stand-in's repository, the feature service over the feature data
// library stand-in).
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
        public void Open(MgUserInformation userInformation) { }

        public MgService CreateService(int serviceType)
        {
            switch (serviceType)
            {
                case MgServiceType.ResourceService: return new MgResourceService();
                case MgServiceType.FeatureService: return new MgFeatureService();
                default: throw new MgServiceNotSupportedException(serviceType);
            }
        }
    }

    public class MgServiceNotSupportedException : MgException
    {
        public MgServiceNotSupportedException(int serviceType) : base("Service not supported: " + serviceType) { }
    }
}
