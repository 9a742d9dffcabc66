/*
 * Represents a feature source for one provider name. Create gives it between zero and four
 * generated layer names, Connect builds a session from connection parameters, and StartSession
 * opens that session's connection. Connect must be called before StartSession, because the session
 * field stays null until then.
 */
using System;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class IGWSFeatureSource
    {
        private IGWSFeatureSourceSession session;
        private bool isConnected;
        private string provider;

        private string[] m_names;

        public static IGWSFeatureSource Create(string provider)
        {
            IGWSFeatureSource feaSource = new IGWSFeatureSource(provider);

            Random rand = new Random();
            // Next(5) returns 0 to 4. With provider "P" and a count of 2, the names are
            // "PFeatureLayer0_2" and "PFeatureLayer1_2".
            int count = rand.Next(5);
            string[] layerNames = new string[count];
            for (int i = 0; i < count; i++)
            {
                layerNames[i] = provider + "FeatureLayer" + i + "_" + count;
            }
            feaSource.LayerNames = layerNames;

            return feaSource;
        }

        public void Connect(IGWSConnectionParameters param)
        {
            session = new IGWSFeatureSourceSession(provider, param.Name2ValueMap);
            isConnected = true;
        }

        public IGWSFeatureSourceSession StartSession()
        {
            session.StartTransaction();
            return session;
        }

        public void Disconnect()
        {
            // Only clears the flag; the session and its connection are left as they are.
            isConnected = false;
        }

        public string[] LayerNames
        {
            get { return m_names; }
            set { m_names = value; }
        }

        public bool IsConnected
        {
            get { return isConnected; }
        }

        private IGWSFeatureSource(string provider)
        {
            this.provider = provider;
        }
    }
}
