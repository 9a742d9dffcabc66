/*
 * Keeps the MapGuide web tier initialised and hands out site connections. Every Connect call first
 * initialises the web tier with the chosen config file and records it in CurrentConfigFile.
 * DefaultSiteConnection keeps one admin connection for the whole process. Two extension methods
 * read resource listings and resource XML from a resource service.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using OSGeo.MapGuide;

namespace Renritor.Web.App
{
    static class MapGuideUtil
    {
        /// <summary>
        /// The setter is public so MapGuideConfigUtil can mark the web tier as not initialised
        /// after a test login.
        /// </summary>
        public static bool IsMgWebTierInited { get; set; }
        public static string CurrentConfigFile { get; private set; }

        public static void InitMgWebTier()
        {
            InitMgWebTier(MapGuideConfigUtil.DefaultConfigFilePath);
        }

        public static void InitMgWebTier(string configFile)
        {
            // A missing file throws before anything changes, so the state below is updated only
            // after initialisation succeeds.
            if (!File.Exists(configFile))
                throw new FileNotFoundException(Properties.Resources.WebConfigFileNotFound);

            MapGuideApi.MgInitializeWebTier(configFile);
            CurrentConfigFile = configFile;
            IsMgWebTierInited = true;
        }

        private static bool mIsSiteConnectionCreated;
        private static MgSiteConnection mDefaultSiteconnection;
        public static MgSiteConnection DefaultSiteConnection
        {
            get
            {
                // The connection is created once and shared; if the admin name is missing or
                // Connect throws, the flag stays unset and the next access tries again.
                if (!mIsSiteConnectionCreated)
                {
                    string username = MapGuideConfigUtil.DefaultAdminUsername;
                    if (string.IsNullOrEmpty(username))
                    {
                        throw new ArgumentException(Properties.Resources.AdminUsernameNotFound);
                    }
                    string password = MapGuideConfigUtil.DefaultAdminPassword;

                    mDefaultSiteconnection =
                       Connect(username, password);

                    mIsSiteConnectionCreated = true;
                }

                return mDefaultSiteconnection;
            }
        }

        public static MgSiteConnection Connect(string username, string password)
        {
            return Connect(MapGuideConfigUtil.DefaultConfigFilePath, username, password);
        }

        public static MgSiteConnection Connect(string configFile, string username, string password)
        {
            MgSiteConnection conn = null;
            try
            {
                InitMgWebTier(configFile);

                conn = new MgSiteConnection();

                // The user information is disposed as soon as the connection is open. On any
                // failure the connection is disposed and the exception rethrown; otherwise the
                // caller owns it.
                using (var userInfo = new MgDisposableWrapper<MgUserInformation>(new MgUserInformation(username, password)))
                {
                    conn.Open(userInfo.MgObject);
                }

                return conn;
            }
            catch
            {
                if (conn != null) conn.Dispose();
                throw;
            }
        }

        public static IEnumerable<string> GetListFromMapGuide(this MgResourceService rs, string type)
        {
            using (var resourceIdentifier = new MgDisposableWrapper<MgResourceIdentifier>(new MgResourceIdentifier("Library://")))
            using (var resources = new MgDisposableWrapper<MgByteReader>(rs.EnumerateResources(resourceIdentifier.MgObject, -1, type)))
            {
                var xml = resources.MgObject.ToString();

                XDocument document = XDocument.Parse(xml);
                return document.Descendants("ResourceId").Where(node => node.Value.EndsWith(type, StringComparison.InvariantCultureIgnoreCase)).Select(node => node.Value);
            }
        }

        public static XDocument GetResourceContent(this MgResourceService rs, string resourceId)
        {
            using (var fid = new MgDisposableWrapper<MgResourceIdentifier>(new MgResourceIdentifier(resourceId)))
            using (var resource = new MgDisposableWrapper<MgByteReader>(rs.GetResourceContent(fid.MgObject)))
            {
                string xml = resource.MgObject.ToString();
                return XDocument.Parse(xml);
            }
        }
    }
}
