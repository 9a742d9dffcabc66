using System;
using System.Collections;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using Autodesk.Gis.Map.Platform;
using Autodesk.MapGuide.Studio.Site;
using Microsoft.Win32;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.MapPublish
{
    /// <summary>
    /// Connecting to a site, publishing the current map to it, and the settings and recent sites kept
    /// between sessions.
    /// </summary>
    public partial class MapPublisher
    {
        private MapPublisher()
        {
            m_assemblyPath = Path.GetDirectoryName(typeof(MapPublisher).Assembly.Location);
            m_arrayTempFileToDel = new ArrayList();
            m_settings = new MapPublishSettings();
        }

        /// <summary>
        /// Logs in to the site; a failed login leaves the publisher disconnected and throws. The site
        /// goes to the front of the recent sites.
        /// </summary>
        public void Connect(string siteUrl, string userName, string password)
        {
            Disconnect();
            m_connection = new SiteConnection(siteUrl, userName, password);
            m_connected = true;
            m_siteUrl = siteUrl;
            SITE_HEAD = siteUrl;
            ArrayList sites = RecentSites;
            sites.Remove(siteUrl);
            sites.Insert(0, siteUrl);
            RecentSites = sites;
        }

        public void Disconnect()
        {
            m_connected = false;
            m_connection = null;
        }

        /// <summary>
        /// Publishes the current map: its map definition, layers and feature sources go into the folder
        /// of the map's name under path (a numbered new folder when the map is there and option is
        /// NewCopy; nothing when it is Cancel).
        /// </summary>
        public void UploadTo(string path, PublishingOptions option, AcMapMgpLog log)
        {
            if (!m_connected || m_connection == null)
                throw new MapPublishException(LocalizedStrings.GetString("ErrorMessage.InvalidConnection"));
            AcMapMap map = AcMapMap.GetCurrentMap();
            MgSiteConnection site = new MgSiteConnection();
            MgResourceService resourceService = (MgResourceService)site.CreateService(MgServiceType.ResourceService);
            UploadMap(path, option, log, resourceService, map.GetMapDefinition(), map.GetName());
        }

        /// <summary>
        /// Publishes one map definition of the add-on's repository under the site's folder path.
        /// </summary>
        public void UploadMap(string path, PublishingOptions option, AcMapMgpLog log, MgResourceService source, MgResourceIdentifier mapDefinition, string mapName)
        {
            if (option == PublishingOptions.Cancel)
                return;
            m_destinationPath = path;
            FireBeforePublishEvent(m_siteUrl, m_connection.UserName, path);
            string folder = ResourcePath.Combine(path, mapName);
            if (MapIsExisted(mapName + "/" + mapName) && option == PublishingOptions.NewCopy)
                folder = GetNewDestinationPath(mapName);
            CreateFolderIfNeeded(folder);

            m_package = new PackageWriter();
            AcMapMgpUploader uploader = new AcMapMgpUploader(this, log, source);
            m_browserTargetResourceId = uploader.Upload(mapDefinition, folder + "/", m_package);
            m_connection.Progress += SiteManagerProgressUpdateHandler;
            m_bProgressbarStarted = true;
            try
            {
                m_connection.ApplyPackage(m_package);
            }
            finally
            {
                m_connection.Progress -= SiteManagerProgressUpdateHandler;
                m_bProgressbarStarted = false;
            }
            FireAfterPublishEvent();
        }

        /// <summary>The CAD program's status bar shows publishing progress on its command line here.</summary>
        private void SetStatusBarProgressMeterPos(int pos)
        {
            var documents = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager;
            var document = documents == null ? null : documents.MdiActiveDocument;
            if (m_bProgressbarStarted && document != null)
                document.Editor.WriteMessage("\nPublishing {0}%", pos);
        }

        private void WriteRecentSites()
        {
            File.WriteAllLines(m_assemblyPath + "\\" + "MapPulish_Sites.mps", (string[])m_recentSites.ToArray(typeof(string)));
        }

        /// <summary>The user name, and the password when it is to be remembered (protected for this user).</summary>
        private void ReadSettings()
        {
            m_settings = new MapPublishSettings();
            m_settings.RememberPassword = Convert.ToInt32(Registry.GetValue(keyName, valueNameSave, 0) ?? 0) != 0;
            m_settings.UserName = (string)Registry.GetValue(keyName, valueNameName, "") ?? "";
            string data = (string)Registry.GetValue(keyName, valueNameData, "");
            if (m_settings.RememberPassword && !string.IsNullOrEmpty(data))
                m_settings.Password = Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(data), null, DataProtectionScope.CurrentUser));
        }

        private void WriteSettings()
        {
            Registry.SetValue(keyName, valueNameSave, m_settings.RememberPassword ? 1 : 0);
            Registry.SetValue(keyName, valueNameName, m_settings.UserName ?? "");
            string data = m_settings.RememberPassword && !string.IsNullOrEmpty(m_settings.Password)
                ? Convert.ToBase64String(ProtectedData.Protect(Encoding.UTF8.GetBytes(m_settings.Password), null, DataProtectionScope.CurrentUser))
                : "";
            Registry.SetValue(keyName, valueNameData, data);
        }
    }

    public class MapPublishException : Exception
    {
        public MapPublishException(string message) : base(message) { }
    }
}
