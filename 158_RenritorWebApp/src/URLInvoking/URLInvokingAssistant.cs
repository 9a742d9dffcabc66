/*
 * Drives URL-invoked tasks and checks whether the MapGuide map of the current session is ready.
 * Parameters are validated by the registered IInvokingURLService as they are set, and PerformTask
 * hands them back to that service, so the setter must run before PerformTask. WaitForMapReady
 * opens a site connection from the session id held in the shared values. It works out the map name
 * from a shared value or from the workspace's web layout and tries to open that map. A positive
 * result is cached in HasMapInited so later calls skip the server.
 */
namespace Renritor.Web.App.URLInvoking
{
    using System.Collections.Specialized;
    using System.IO;
    using System.Text.RegularExpressions;
    using System.Xml.XPath;
    using OSGeo.MapGuide;
    using Renritor.Forms;
    using Renritor.Forms.Web;
    using Renritor.Web.App.Properties;

    /// <summary>
    /// url调用辅助类
    /// </summary>
    public class URLInvokingAssistant : PageLogic
    {
        /// <summary>
        /// 判断地图页载入成功
        /// </summary>
        private const string SHARED_VALUE_MG_SESSION_ID = "MgSessionId";

        /// <summary>
        /// 用于判断地图页载入是否成功，如果成功就为地图名称
        /// </summary>
        private const string SHARED_VALUE_MG_MAP_NAME = "MgMapName";

        /// <summary>
        /// 操作成功
        /// </summary>
        public const string SUCCESS = "Success";

        /// <summary>
        /// 操作失败
        /// </summary>
        public const string FAIL = "Fail";

        /// <summary>
        /// Stays null until the Parameters setter succeeds; a failed validation throws before
        /// assignment and leaves the previous value.
        /// </summary>
        private NameValueCollection mParameters;

        /// <summary>
        /// Initializes a new instance of the URLInvokingAssistant class.
        /// 构造函数
        /// </summary>
        /// <param name="application">应用程序对象</param>
        public URLInvokingAssistant(Application application)
            : base(application)
        { }

        /// <summary>
        /// 要执行任务的参数
        /// </summary>
        public NameValueCollection Parameters
        {
            set
            {
                IInvokingURLService urlService = this.Application.Services.GetService(typeof(IInvokingURLService)) as IInvokingURLService;
                if (urlService == null)
                {
                    throw new URLInvokingException(Resources.Exception_NoInvokingServiceInitiated);
                }

                // Validation throws on failure, so only accepted parameters are stored.
                urlService.ValidateParameters(value);

                this.mParameters = value;
            }
        }

        /// <summary>
        /// 执行url调用请求
        /// </summary>
        /// <exception cref="URLInvokingException">参数验证不通过</exception>
        public void PerformTask()
        {
            if (this.mParameters == null)
            {
                throw new URLInvokingException(Resources.Exception_NoParameter);
            }

            IInvokingURLService urlService = this.Application.Services.GetService(typeof(IInvokingURLService)) as IInvokingURLService;
            if (urlService == null)
            {
                throw new URLInvokingException(Resources.Exception_NoInvokingServiceInitiated);
            }

            // Passing true makes the service validate each task's parameters again before
            // executing it.
            urlService.PerformTasks(this.mParameters, true);
        }
        
        /// <summary>
        /// Set only by the private WaitForMapReady overload and never reset here, so once true
        /// every later call returns SUCCESS at once.
        /// </summary>
        public bool HasMapInited { get; private set; }

        public string WaitForMapReady()
        {
            if (this.HasMapInited)
            {
                return SUCCESS;
            }
            // A missing MapGuide session id throws instead of returning FAIL, since no site
            // connection can be opened without it.
            if (string.IsNullOrEmpty(this.Application.SharedValues.GetValue(SHARED_VALUE_MG_SESSION_ID)))
            {
                throw new URLInvokingException(Resources.Exception_NoMgSession);
            }
            
            MgUserInformation userInfo = new MgUserInformation(this.Application.SharedValues.GetValue(SHARED_VALUE_MG_SESSION_ID));
            MgSiteConnection siteConnection = new MgSiteConnection();
            MgResourceService resourceService = null;
            try
            {
                siteConnection.Open(userInfo);
                resourceService = (MgResourceService)siteConnection.CreateService(MgServiceType.ResourceService);
                return this.WaitForMapReady(resourceService);
            }
            finally
            {
                // Service, connection and user information are disposed in reverse order of
                // creation whether the check returns or throws. resourceService stays null if Open
                // or CreateService failed.
                if (resourceService != null)
                {
                    resourceService.Dispose();
                }

                siteConnection.Dispose();
                userInfo.Dispose();
            }
        }

        /// <summary>
        /// Returns SUCCESS, FAIL, or the localized text of Resources.Exception_CanNotFindMapName
        /// when no map name is found. Callers must compare against the two constants rather than
        /// test only for FAIL.
        /// </summary>
        private string WaitForMapReady(MgResourceService resourceService)
        {
            // A map name stored in the shared values takes precedence over one derived from the
            // web layout.
            string mapName = Application.SharedValues.GetValue(SHARED_VALUE_MG_MAP_NAME);
            if (string.IsNullOrEmpty(mapName))
            {
                // get map name from web layout
                if (Regex.IsMatch(Application.Workspace.WebLayout, "weblayout$", RegexOptions.IgnoreCase))
                {
                    // Mapguide 2006 weblayout
                    using (MgResourceIdentifier webLayoutID = new MgResourceIdentifier(Application.Workspace.WebLayout))
                    using (MgWebLayout webLayout = new MgWebLayout(resourceService, webLayoutID))
                    using (MgResourceIdentifier mapDefId = new MgResourceIdentifier(webLayout.GetMapDefinition()))
                    {
                        // For a basic web layout the map name is the name part of the map
                        // definition the layout points to.
                        mapName = mapDefId.GetName();
                    }
                }
                else if(Regex.IsMatch(Application.Workspace.WebLayout, "applicationdefinition$", RegexOptions.IgnoreCase))
                {
                    // For a path ending in "applicationdefinition" the resource content is read as
                    // XML and the map is found through its MapWidget.
                    using (MgResourceIdentifier appDefId = new MgResourceIdentifier(Application.Workspace.WebLayout))
                    using (MgByteReader appDefReader = resourceService.GetResourceContent(appDefId))
                    {
                        string appDefText = appDefReader.ToString();
                        if (!string.IsNullOrEmpty(appDefText))
                        {
                            XPathDocument appDef = new XPathDocument(new StringReader(appDefText));
                            XPathNavigator nav = appDef.CreateNavigator();

                            XPathNodeIterator mapIds = nav.Select("/ApplicationDefinition/WidgetSet/MapWidget/MapId");
                            // A count of zero fails MoveNext and a count over one fails the first
                            // test, so only a definition with exactly one MapWidget/MapId is used.
                            if (mapIds.Count <= 1 && mapIds.MoveNext())
                            {
                                string mapId = mapIds.Current.Value;

                                // search for the resourceId node of the maps in the map group with the given Id
                                XPathNodeIterator resourceIds = nav.Select(string.Format("/ApplicationDefinition/MapSet/MapGroup[@id='{0}']/child::Map/Extension/ResourceId", mapId));
                                // Takes the first non-empty ResourceId among the maps of the
                                // matching MapGroup; empty ones are skipped.
                                while (resourceIds.MoveNext())
                                {
                                    string resourceId = resourceIds.Current.Value;
                                    if (!string.IsNullOrEmpty(resourceId))
                                    {
                                        using (MgResourceIdentifier mapDefId = new MgResourceIdentifier(resourceId))
                                        {
                                            mapName = mapDefId.GetName();
                                        }
                                        // just use the first valid one
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }
            }

            if (string.IsNullOrEmpty(mapName))
            {
                return Resources.Exception_CanNotFindMapName;
            }

            bool isAjaxViewer = this.Application.Web.WebViewerType == WebViewerType.Ajax;
            MgMap mgMap = null;
            try
            {
                mgMap = new MgMap();
                mgMap.Open(resourceService, mapName);
                // With the Ajax viewer a successful open is enough; other viewers also need a
                // non-zero display width and height.
                if (isAjaxViewer)
                {
                    this.HasMapInited = true;
                }
                else if (mgMap.GetDisplayWidth() != 0 && mgMap.GetDisplayHeight() != 0)
                {
                    this.HasMapInited = true;
                }
            }
            catch (MgResourceNotFoundException)
            {
            }
            finally
            {
                if (mgMap != null)
                {
                    mgMap.Dispose();
                }
            }

            // A missing map resource is swallowed above and leaves HasMapInited false, giving
            // FAIL; other MapGuide exceptions propagate to the caller.
            return this.HasMapInited ? SUCCESS : FAIL;
        }
    }
}
