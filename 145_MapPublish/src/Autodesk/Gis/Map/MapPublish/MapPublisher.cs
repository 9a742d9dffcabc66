/*
 * Keeps a lazily created shared MapPublisher that browses and changes folders and resources on a
 * connected publishing site, and passes upload callbacks on to subscribed handlers. The public
 * folder operations first check that a connection exists. They then build a folder or map info
 * object for the given path from that connection and act on it. Callers subscribe through the
 * event accessors, and the Fire methods and overridden listener methods invoke those handlers.
 * Temporary files are queued with PushTempFile and deleted in one pass by ClearTempFiles, while
 * static predicates sort web exceptions by status and message text.
 */
using System;
using System.IO;
using System.Collections;
using System.Windows.Forms;
using Autodesk.MapGuide.Studio.Site;

namespace Autodesk.Gis.Map.MapPublish
{
    /// <summary>
    /// Orders ResourceInfo objects for Array.Sort using two keys, type and name, and the
    /// constructor flag picks which key comes first while the other only breaks ties.
    /// </summary>
    class ResourceInfoComparer : IComparer
    {
        private bool m_sortByType;

        public ResourceInfoComparer(bool sortByType)
        {
            m_sortByType = sortByType;
        }

        /// <summary>
        /// Type order subtracts the enum values as ints, so a smaller ResourceType sorts first. For
        /// example, with m_sortByType true, types 2 and 5 give -3, and the first object sorts ahead
        /// whatever the names are. Names compare with String.Compare, which is culture-sensitive.
        /// </summary>
        public virtual int Compare(object object0, object object1)
        {
            ResourceInfo ri0 = object0 as ResourceInfo;
            ResourceInfo ri1 = object1 as ResourceInfo;

            int returnVal;
            if (m_sortByType)
            {
                returnVal = (int)ri0.ResourceType - (int)ri1.ResourceType;
                if(returnVal == 0)
                    returnVal = String.Compare(ri0.Name, ri1.Name);
            }
            else
            {
                returnVal = String.Compare(ri0.Name, ri1.Name);
                if (returnVal == 0)
                    returnVal = (int)ri0.ResourceType - (int)ri1.ResourceType;
            }
            return returnVal;
        }
        
    }

    /// <summary>
    /// Orders folders by Name alone for GetFolders. Equal names compare as 0, and Array.Sort does
    /// not keep their input order.
    /// </summary>
    class FolderInfoComparer:IComparer
    {
        public FolderInfoComparer()
        {}

        public virtual int Compare(object object0, object object1)
        {
            FolderInfo fi0 = object0 as FolderInfo;
            FolderInfo fi1 = object1 as FolderInfo;

            return String.Compare(fi0.Name, fi1.Name);
        }
    }
    

    public partial class MapPublisher : IMgpUploaderListener
    {
        #region Export function

        /// <summary>
        /// Shared instance handed out by GetMapPublisher; it is built on the first request and
        /// reused after that.
        /// </summary>
        private static MapPublisher m_pMapPublisher = null;

        //registry info
        static string keyName = @"HKEY_CURRENT_USER\Software\Classes\CLSID\{36540CCD-8763-4956-B119-37AB2C1376D6}";
        static string valueNameSave = "MgPublishSave";
        static string valueNameName = "MgPublishName";
        static string valueNameData = "MgPublishData";

        #endregion

        #region Events define
        public delegate void BeforePublishEventHander(
                        String siteUrl,
                        String userName,
                        String path);

        public delegate void AfterPublishEventHander(object sender,EventArgs args);

        public delegate void FeatureSourceTobeAddedEventHandler(
                    string fSUrl,
                    string fSDefinitionXml); 

        /// <summary>
        /// A handler may return replacement layer XML; a null or empty return keeps the original
        /// XML, as LayerToBeAdded shows.
        /// </summary>
        public delegate string LayerToBeAddedEventHandler(
                    string layerUrl,
                    string layerDefinitionXml);

        public delegate void MapToBeAddedEventHandler(
            string mapResourceId);

        public delegate System.IO.Stream WebLayoutToBeAddedEventHandler(
                    string siteUrl,
                    string mapResourceId,
                    System.IO.Stream appDefinition);

        public delegate void  PacketAppliedEventHandler(InitialViewData initialView);

        public delegate string UpdateTemplateURLEventHandler();
                
        /// <summary>
        /// Private multicast delegates behind the public events. Each add or remove accessor
        /// combines or removes a handler here, and the firing methods test them for null because a
        /// delegate with no subscribers is null.
        /// </summary>
        private BeforePublishEventHander    OnBeforePublishEvent;
        private AfterPublishEventHander     OnAfterPublishEvent;

        private FeatureSourceTobeAddedEventHandler OnFeatureSourceToBeAddedEvent;
        private LayerToBeAddedEventHandler OnLayerToBeAddedEvent;
        private MapToBeAddedEventHandler OnMapToBeAddedEvent;
        private WebLayoutToBeAddedEventHandler OnWebLayoutToBeAddedEvent;
        private PacketAppliedEventHandler OnPacketAppliedEvent;
        private UpdateTemplateURLEventHandler OnUpdateTemplateURLEvent;

        public event BeforePublishEventHander OnBeforePublish
        {
            add
            {
                this.OnBeforePublishEvent += value;
            }
            remove
            {
                this.OnBeforePublishEvent -= value;
            }
        }

        public event AfterPublishEventHander OnAfterPublish
        {
            add
            {
                this.OnAfterPublishEvent += value;
            }
            remove
            {
                this.OnAfterPublishEvent -= value;
            }
        }

        public event FeatureSourceTobeAddedEventHandler OnFeatureSourceToBeAdded
        {
            add
            {
                this.OnFeatureSourceToBeAddedEvent += value;
            }
            remove
            {
                this.OnFeatureSourceToBeAddedEvent -= value;
            }
        }

        public event LayerToBeAddedEventHandler OnLayerToBeAdded
        {
            add
            {
                this.OnLayerToBeAddedEvent += value;
            }
            remove
            {
                this.OnLayerToBeAddedEvent -= value;
            }
        }

        public event MapToBeAddedEventHandler OnMapToBeAdded
        {
            add
            {
                this.OnMapToBeAddedEvent += value;
            }
            remove
            {
                this.OnMapToBeAddedEvent -= value;
            }
        }

        public event WebLayoutToBeAddedEventHandler OnWebLayoutToBeAdded
        {
            add
            {
                this.OnWebLayoutToBeAddedEvent += value;
            }
            remove
            {
                this.OnWebLayoutToBeAddedEvent -= value;
            }
        }

        public event PacketAppliedEventHandler OnPacketApplied
        {
            add
            {
                this.OnPacketAppliedEvent += value;
            }
            remove
            {
                this.OnPacketAppliedEvent -= value;
            }
        }

        public event UpdateTemplateURLEventHandler OnUpdateTemplateURL
        {
            add
            {
                this.OnUpdateTemplateURLEvent += value;
            }
            remove
            {
                this.OnUpdateTemplateURLEvent -= value;
            }
        }
        #endregion
    
        private string SITE_HEAD;

        /// <summary>
        /// The first call constructs the instance, and every later call returns the same object.
        /// </summary>
        public static MapPublisher GetMapPublisher()
        {
            if (null == m_pMapPublisher) // Create a MapPublisher     
                m_pMapPublisher = new MapPublisher();

            return m_pMapPublisher;
        }

        //site operations

        private bool m_connected;
        private string m_siteUrl;
        /// <summary>
        /// Base folder into which GetNewDestinationPath and MapIsExisted combine a map name.
        /// </summary>
        private string m_destinationPath;
        private string m_browserTargetResourceId;

        /// <summary>
        /// Rebuilt from disk on every RecentSites read, so changes made only in memory are lost on
        /// the next read.
        /// </summary>
        private ArrayList m_recentSites;
        private MapPublishSettings m_settings;

        /// <summary>
        /// All folder operations go through this connection; IsValid needs it non-null and
        /// m_connected true.
        /// </summary>
        private SiteConnection m_connection;
        private PackageWriter m_package;

        private string m_assemblyPath;
        private unsafe AcMapProgressIndicator* m_pProgressIndicator;
        private bool m_bProgressbarStarted;
        /// <summary>
        /// Paths queued by PushTempFile and emptied by ClearTempFiles; PushTempFile adds nothing
        /// while this is null.
        /// </summary>
        private ArrayList m_arrayTempFileToDel;

        #region MapPublisher Kernel

        /// <summary>
        /// Throws MapPublishException when there is no connection; otherwise lists the subfolders
        /// of path and sorts the array in place by name before returning it.
        /// </summary>
        public FolderInfo[] GetFolders(string path)
        {            
            if (!m_connected || m_connection == null)
                throw new MapPublishException(LocalizedStrings.GetString("ErrorMessage.InvalidConnection"));

            FolderInfo[] folders = m_connection.NewFolderInfo(path).GetFolders();

            // Sort
            Array.Sort(folders, new FolderInfoComparer());

            return folders;
        }

        public ResourceInfo[] GetResources(string path)
        {
            if (!m_connected || m_connection == null)
                throw new MapPublishException(LocalizedStrings.GetString("ErrorMessage.InvalidConnection"));

            ResourceInfo[] resources =
                m_connection.NewFolderInfo(path).GetResources();
            // Passing false makes name the first key and type only a tiebreak, so a resource named
            // "Parcels" sorts before "Roads" whatever their types.
            Array.Sort(resources, new ResourceInfoComparer(false));
            return resources;
        }

        /// <summary>
        /// Returns the info for path, creating the folder when it is missing; an existing folder is
        /// refreshed before it is returned.
        /// </summary>
        public FolderInfo CreateFolderIfNeeded(string path)
        {
            if (!m_connected || m_connection == null)
                throw new MapPublishException(LocalizedStrings.GetString("ErrorMessage.InvalidConnection"));

            FolderInfo info = m_connection.NewFolderInfo(path);
            if (!info.Exists)
                info.Create();
            else
                info.Refresh();
            return info;
        }

        public void RemoveFolder(string path, bool recursive)
        {
            if (!m_connected || m_connection == null)
                throw new MapPublishException(LocalizedStrings.GetString("ErrorMessage.InvalidConnection"));

            // The recursive flag is passed straight to Delete.
            m_connection.NewFolderInfo(path).Delete(recursive);
        }

        public void RenameFolder(string oldPath, string newPath, bool overwrite)
        {
            if (!m_connected || m_connection == null)
                throw new MapPublishException(LocalizedStrings.GetString("ErrorMessage.InvalidConnection"));

            // Equal paths skip the move. The comparison is ordinal and case-sensitive, so paths
            // that differ only in case still go to MoveTo.
            if (oldPath != newPath)
            {
                m_connection.NewFolderInfo(oldPath).MoveTo(newPath, overwrite, false);
            }
        }

        /// <summary>
        /// Creates a fresh log and hands off to the three-argument UploadTo overload.
        /// </summary>
        public void UploadTo(
            string path,
            PublishingOptions option)
        {
            AcMapMgpLog log = new AcMapMgpLog();
            this.UploadTo(path, option, log);
        }

        /// <summary>
        /// Same test the folder operations use as their guard, so true means they will not throw
        /// the invalid-connection error.
        /// </summary>
        public bool IsValid()
        {
            return (m_connected && m_connection != null);
        }

        /// <summary>
        /// For each queued path that still exists, deletes the file and then its whole containing
        /// directory. Failures are reported through Debug.Assert, which acts only in debug builds,
        /// and the loop goes on to the next path. The finally block clears the queue even when an
        /// error escapes, so no path is tried twice.
        /// </summary>
        public void ClearTempFiles()
        {
            try
            {
                for (int i = 0; i < m_arrayTempFileToDel.Count; i++)
                {
                    string strFile = m_arrayTempFileToDel[i] as string;
                        
                    if (null != strFile && System.IO.File.Exists(strFile))
                    {
                        try
                        {
                            System.IO.File.Delete(strFile);
                            // The recursive delete removes the parent folder with everything in
                            // it. If two queued files share a folder, the second is skipped by
                            // File.Exists because the first pass already removed it.
                            System.IO.Directory.Delete(System.IO.Path.GetDirectoryName(strFile), true);
                        }
                        catch(Exception ex)
                        {
                            System.Diagnostics.Debug.Assert(false, ex.Message);
                        }
                    }
                }
            }
            catch(Exception e)
            {
                System.Diagnostics.Debug.Assert(false, e.Message);
            }
            finally
            {
                m_arrayTempFileToDel.Clear();
            }
        }

        /// <summary>
        /// Adds a path unless it is already queued. Paths are compared in lowercase, so
        /// "C:\Tmp\A.dwf" and "c:\tmp\a.dwf" count as one entry.
        /// </summary>
        public void PushTempFile(String tempFile)
        {
            ArrayList arr = m_arrayTempFileToDel;
            if(null != arr)
            {
                for (int i = 0; i < m_arrayTempFileToDel.Count; ++i)
                {
                    if (0 == String.Compare((m_arrayTempFileToDel[i] as string).ToLower(), tempFile.ToLower()))
                        return;
                }

                m_arrayTempFileToDel.Add(tempFile);
            }
        }

        //events
        public override void FeatureSourceToBeAdded(string fSUrl, string fSDefinitionXml)
        {
            // Forwards the listener callback only when at least one handler is subscribed.
            if (null != OnFeatureSourceToBeAddedEvent)
                OnFeatureSourceToBeAddedEvent(fSUrl, fSDefinitionXml);
        }

        /// <summary>
        /// Lets a subscriber rewrite the layer definition XML. With no subscriber, or one that
        /// returns null or empty, the original XML comes back unchanged. With several handlers,
        /// only the last one's return value is used, as with any multicast delegate.
        /// </summary>
        public override string LayerToBeAdded(string layerUrl, string layerDefinitionXml)
        {
            string sRetVal = null;
            if (null != OnLayerToBeAddedEvent)
                sRetVal = OnLayerToBeAddedEvent(layerUrl, layerDefinitionXml);

            if (string.IsNullOrEmpty(sRetVal))
                return layerDefinitionXml;

            return sRetVal;
        }
        
    	public override void MapToBeAdded(string mapResourceId)
    	{
    		// Passes the map resource id on to subscribers, if there are any.
    		if (null != OnMapToBeAddedEvent)
                OnMapToBeAddedEvent(mapResourceId);
    	}

        #endregion

        /*
        * Function         IsInvalidResourceNameException
        *           detect the exception when the name is invalidated.
        * 
        */
        public static bool IsInvalidResourceNameException(
            Exception e)
        {
            // Returns true only for a protocol error whose message contains one of the two marker
            // texts. Any other exception, and null, gives false.
            System.Net.WebException webException = e as System.Net.WebException;
            if (null != webException
                && webException.Status == System.Net.WebExceptionStatus.ProtocolError)
            {
                if (webException.Message.Contains("InvalidResourceName") ||
                    webException.Message.Contains("InvalidResourcePath"))
                    return true;
            }

            return false;
        }

        /*
         * Function         FailedToParseXml
         *           detect the exception when author fails to parse a XML.
         * 
         */
        public static bool FailedToParseXml(
            Exception e)
        {
            // Matches any protocol-error message that contains "Xml"; the check is case-sensitive,
            // so "xml" alone does not match.
            System.Net.WebException webException = e as System.Net.WebException;
            if (null != webException
                && webException.Status == System.Net.WebExceptionStatus.ProtocolError
                && webException.Message.Contains("Xml"))
                return true;
            else
                return false;
        }


        public static bool PermissionDenied(
            Exception e)
        {
            // Lowercases the message first, so this match ignores case.
            System.Net.WebException webException = e as System.Net.WebException;
            if (null != webException
                && webException.Status == System.Net.WebExceptionStatus.ProtocolError
                && webException.Message.ToLower().Contains("permissiondenied"))
                return true;
            else
                return false;
        }

        public static bool SessionExpired(
            Exception e)
        {
            // Finds the status code by searching the message text for "(559)" rather than reading
            // a response object.
            System.Net.WebException webException = e as System.Net.WebException;
            if (null != webException
                && webException.Status == System.Net.WebExceptionStatus.ProtocolError
                && webException.Message.Contains("(559)"))
                return true;
            else
                return false;
        }

        public static bool OperationTimedOut(
            Exception e)
        {
            // Decides on the status alone; the message is not examined.
            System.Net.WebException webException = e as System.Net.WebException;
            if (null != webException
                && webException.Status == System.Net.WebExceptionStatus.Timeout)
                return true;
            else
                return false;
        }

        //These funtions are to connect with AutoCAD MAP
        public static string GetHelpFilePath()
        {
            // The native call returns a pointer, and new string copies characters from it up to
            // the terminating null.
            unsafe
            {
                return new string(Module1.GetHelpFilePath());
            }
        }

        #region Helper Functions
        /// <summary>
        /// Moves the status bar meter to the estimated percentage, then calls DoEvents so pending
        /// window messages are handled and the UI repaints while the operation runs on this thread.
        /// </summary>
        private void SiteManagerProgressUpdateHandler(
            object sender,
            ProgressEventArgs e)
        {
            SetStatusBarProgressMeterPos(e.EstimatedPercentComplete);
            System.Windows.Forms.Application.DoEvents();
        }

        /// <summary>
        /// Finds the first free "name (n)" folder under the destination, starting at 1, with one
        /// server lookup for each candidate. For example, if "Maps/City (1)" and "Maps/City (2)"
        /// exist, the result is "Maps/City (3)". The result always carries a number suffix and is
        /// never the bare name.
        /// </summary>
        private string GetNewDestinationPath(string mapName)
        {
            string uploadFolderPath = null;

            int index = 1;
            string postfix = index.ToString();
            string basePath = Autodesk.MapGuide.Studio.Site.ResourcePath.Combine(m_destinationPath, mapName);
            uploadFolderPath = basePath + " (" + postfix + ")";
            FolderInfo folderInfo = m_connection.NewFolderInfo(uploadFolderPath);
           
            if (folderInfo.Exists)
            {
                do
                {
                    index++;
                    postfix = index.ToString();

                    uploadFolderPath = basePath + " (" + postfix + ")";
                    folderInfo = m_connection.NewFolderInfo(uploadFolderPath);

                } while (folderInfo.Exists);
            }
            return uploadFolderPath;
        }

        /// <summary>
        /// Checks whether a map called mapName exists directly under the destination path. This
        /// method does not check the connection, so the caller must already be connected.
        /// </summary>
        private bool MapIsExisted(string mapName)
        {
            string path =  m_destinationPath;
            return m_connection.NewMapInfo(
                        Autodesk.MapGuide.Studio.Site.ResourcePath.Combine(path, mapName)).Exists;
        }

        /// <summary>
        /// Rebuilds the list from a text file in the assembly folder, one site per line, skipping
        /// empty lines. A missing file or any read error leaves an empty list.
        /// </summary>
        private void ReadRecentSites()
        {
            try
            {
                m_recentSites = new System.Collections.ArrayList();
                string fileName = m_assemblyPath + "\\" + "MapPulish_Sites.mps";
                if (System.IO.File.Exists(fileName))
                {
                    string[] mSites = System.IO.File.ReadAllLines(fileName);
                    for (int i = 0; i < mSites.Length; ++i)
                    {
                        if (!string.IsNullOrEmpty(mSites[i]))
                            m_recentSites.Add(mSites[i]);
                    }
                }
             }
            catch (System.Exception )
            {
                m_recentSites = new System.Collections.ArrayList();
            }
        }

        #region others

        public void FireBeforePublishEvent(String siteUrl,
                        String userName,
                        String path)
        {
            // Does nothing when no handler is subscribed.
            if (null != this.OnBeforePublishEvent)
                this.OnBeforePublishEvent(siteUrl, userName, path);
        }
        public void FireAfterPublishEvent()
        {
          // Handlers receive this instance as sender and an empty EventArgs.
          EventArgs e = new EventArgs();
          if (null != this.OnAfterPublishEvent)
            this.OnAfterPublishEvent(this,e);
        }

#endregion
        #endregion


        #region Publikc properties
        public bool Connected
        {
            get 
            {
                return m_connected;
            }
        }

        public string DestinationPath
        {
            get 
            {
                return m_destinationPath;
            }
        }

        public string BrowserTargetResourceId
        {
            get 
            {
                return m_browserTargetResourceId;
            }
        }

        /// <summary>
        /// The getter rereads the file on every access, and the setter stores the list and then
        /// writes it back.
        /// </summary>
        public ArrayList RecentSites
        {
            get
            {
                ReadRecentSites();
                return m_recentSites;
            }
            set
            {
                m_recentSites = value;
                WriteRecentSites();
            }
        }

        /// <summary>
        /// Each read reloads the settings before returning them, and each write stores and saves
        /// them.
        /// </summary>
        public MapPublishSettings Settings
        {
            get
            {
                ReadSettings();
                return m_settings;
            }
            set
            {
                m_settings = value;
                WriteSettings();
            }
        }

        public SiteConnection CurrentConnection
        {
            get
            {
                return m_connection;
            }
        }

        /// <summary>
        /// Returns the same field as CurrentConnection, which is null until a connection exists.
        /// </summary>
        public SiteConnection GetCurrentConnection()
        {
            return m_connection;
        }
        
        public PackageWriter CurrentPackage
        {
            get
            {
                return m_package;
            }
        }

        private string GetAssemblyPath()
        {
            return m_assemblyPath;
        }
        #endregion
    }
}
