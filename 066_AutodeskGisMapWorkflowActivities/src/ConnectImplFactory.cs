/*
 * Chooses the ConnectImpl subclass for a provider name. The SDF and SHP provider strings get their
 * file-based implementations, and every other name gets the generic one.
 */
namespace Autodesk.Gis.Map.Workflow.Activities
{
    internal class ConnectImplFactory
    {
        public static ConnectImpl CreateConnection(string provider, ConnectToFdoDataStore activity)
        {
            ConnectImpl connectImpl = null;

            // Matching is exact and case-sensitive, so an SDF or SHP name with any other version
            // suffix falls through to the generic implementation.
            switch(provider)
            {
                case "OSGeo.SDF.3.6":
                    connectImpl = new SDFConnectImpl(activity);
                    break;
                case "OSGeo.SHP.3.6":
                    connectImpl = new SHPConnectImpl(activity);
                    break;
                default:
                    connectImpl = new GenericConnectImpl(activity);
                    break;
            }

            return connectImpl;
        }
    }
}
