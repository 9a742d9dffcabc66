/*
 * Wraps one FDO connection that the FDO connection manager creates for a provider name, configured
 * from a table of string parameters. StartTransaction only opens that connection.
 */
using System.Collections;
using OSGeo.FDO;
using OSGeo.FDO.Connections;
using OSGeo.FDO.ClientServices;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class IGWSFeatureSourceSession
    {
        private string provider;

        private IConnection connection;

        private IConnectionPropertyDictionary propertyDict;

        public IGWSFeatureSourceSession(string provider, Hashtable param)
        {
            this.provider = provider;

            IConnectionManager fdoConnMgr = FeatureAccessManager.GetConnectionManager();

            connection = fdoConnMgr.CreateConnection(provider);
            propertyDict = connection.ConnectionInfo.ConnectionProperties;

            foreach (string key in param.Keys)
            {
                // Each value is cast to string, so a non-string value in the table throws
                // InvalidCastException.
                propertyDict.SetProperty(key, (string)param[key]);
            }
        }

        public IConnection Connection
        {
            get { return connection; }
        }

        public void StartTransaction()
        {
            connection.Open();
        }
    }
}
