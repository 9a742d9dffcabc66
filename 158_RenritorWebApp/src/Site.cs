using System;
using System.IO;
using System.Linq;
using System.Web;
using System.Xml.XPath;
using OSGeo.MapGuide;
using Renritor.Forms;
using Renritor.Forms.Web;

namespace Renritor.Web.App
{
    /// <summary>
    /// this class is used to connect to web site and return session information
    /// </summary>
    public class Site : PageLogic
    {
        /// <summary>
        /// the path of webconfig.ini file.
        /// </summary>
        private string _configPath;

        /// <summary>
        /// Initializes a new instance of the <see cref="Site"/> class.
        /// </summary>
        /// <param name="application">The application.</param>
        public Site(Application application)
            : base(application)
        {
        }

        /// <summary>
        /// build connection from web.Configuration file and server configuration.
        /// </summary>
        /// <param name="configPath">the path of webconfig.ini file.</param>
        /// <returns>MapGuide Session Id</returns>
        public string Create(string configPath)
        {
            string sessionId = "";

            // Checked up front so a missing file fails with a message naming the path, before the
            // web tier is initialised with it.
            if (!File.Exists(configPath))
            {
                string message = string.Format(Properties.Resources.SiteCannotFindFile, configPath);
                throw new FileNotFoundException(message);
            }

            // Kept so the later calls can initialise the web tier again with the same file.
            _configPath = configPath;

            MapGuideApi.MgInitializeWebTier(_configPath);
            // Both settings fall back to the given defaults when they are absent from the
            // settings.
            string userName = Application.Settings.ReadString("Web", "MGUsername", Settings.Dependency.BasedOnPathDependent, "Administrator");
            string password = Application.Settings.ReadString("Web", "MGPassword", Settings.Dependency.BasedOnPathDependent, "admin");
            MgUserInformation userInfo = new MgUserInformation(userName, password);

            MgSite site = new MgSite();
            // Logs on with user name and password; the session created here is returned as the id
            // for all later calls, which log on with it instead of credentials.
            site.Open(userInfo);
            try
            {
                sessionId = site.CreateSession();
            }
            finally
            {
                site.Close();
            }

            return sessionId;
        }

        /// <summary>
        /// close site.
        /// </summary>
        /// <param name="sessionId">The session id.</param>
        public void CloseSite(string sessionId)
        {
            // No session, nothing to destroy; the call is a no-op.
            if (string.IsNullOrEmpty(sessionId))
            {
                return;
            }

            // Logs on with the session itself, so it must still be valid in order to be destroyed.
            MgUserInformation userInfo = new MgUserInformation(sessionId);
            MgSite site = new MgSite();
            site.Open(userInfo);
            site.DestroySession(sessionId);
            site.Close();
        }

        /// <summary>
        /// Gets the flexible layout web address.
        /// </summary>
        /// <param name="appDef">application definition</param>
        /// <param name="mgSessionId">MapGuide Session Id</param>
        /// <returns>flexible layout web address.</returns>
        public string GetFelexibleLayoutWebAddress(string appDef, string mgSessionId)
        {
            MgResourceService resourceService = null;
            MgResourceIdentifier resourceID = null;
            XPathDocument myXPathDoc = null;
            XPathNavigator nav= null;
            XPathNavigator resultNav = null;

            try
            {
                // Only initialised once Create has stored a path on this instance; otherwise the
                // web tier is assumed to be initialised already.
                if (!string.IsNullOrEmpty(_configPath))
                {
                    MapGuideApi.MgInitializeWebTier(_configPath);
                }

                MgUserInformation userInfo = new MgUserInformation(mgSessionId);
                MgSiteConnection siteConn = new MgSiteConnection();
                siteConn.Open(userInfo);

                //get resource service
                resourceService = siteConn.CreateService(MgServiceType.ResourceService) as MgResourceService;

                //create resource identifier of the application definition
                resourceID = new MgResourceIdentifier(appDef);

                MgByteReader content = resourceService.GetResourceContent(resourceID);

                string contentText = content.ToString();

                // An empty definition is rejected before parsing, as an empty string is not valid
                // XML.
                if (string.IsNullOrEmpty(contentText))
                {
                    throw new System.ArgumentNullException("Application Definition is null");
                }

                myXPathDoc= new XPathDocument(new StringReader(contentText));
                nav = myXPathDoc.CreateNavigator();
                // Takes the first TemplateUrl element at any depth; if there is none, the result
                // is null rather than an exception.
                resultNav = nav.SelectSingleNode("//TemplateUrl");

				// Value returns the element's text, so any escaped characters in the address are
				// returned unescaped.
				string url = resultNav != null ? resultNav.Value : null;
				
				return url;
            }
            catch (System.Exception ex)
            {
                throw ex;
            }
            finally
            {
                // The service and identifier are disposed in every case, including when parsing
                // throws; the site connection and byte reader are not disposed here.
                if (resourceService != null)
                {
                    resourceService.Dispose();
                }

                if (resourceID != null)
                {
                    resourceID.Dispose();
                }

                myXPathDoc = null;
                nav = null;
                resultNav = null;
            }
        }


        /// <summary>
        /// Determines whether [is resource exist] [the specified session id].
        /// </summary>
        /// <param name="sessionId">The session id.</param>
        /// <param name="resourceId">The resource id.</param>
        /// <returns>
        ///   <c>true</c> if [is resource exist] [the specified session id]; otherwise, <c>false</c>.
        /// </returns>
        public bool IsResourceExist(string sessionId, string resourceId)
        {
            // Same rule as in GetFelexibleLayoutWebAddress: the web tier is initialised again only
            // if Create ran on this instance.
            if (!string.IsNullOrEmpty(_configPath))
            {
                MapGuideApi.MgInitializeWebTier(_configPath);
            }

            // Each nested wrapper disposes its object when the block ends, so the return inside
            // the innermost block still releases all four objects in reverse order.
            using (MgDisposableWrapper<MgUserInformation> userWrapper = new MgDisposableWrapper<MgUserInformation>(new MgUserInformation(sessionId)))
            {
                using (MgDisposableWrapper<MgSiteConnection> connWrapper = new MgDisposableWrapper<MgSiteConnection>(new MgSiteConnection()))
                {
                    connWrapper.MgObject.Open(userWrapper.MgObject);

                    using (MgDisposableWrapper<MgResourceService> serviceWrapper = new MgDisposableWrapper<MgResourceService>(connWrapper.MgObject.CreateService(MgServiceType.ResourceService) as MgResourceService))
                    {
                        using (MgDisposableWrapper<MgResourceIdentifier> resourceIdWrapper = new MgDisposableWrapper<MgResourceIdentifier>(new MgResourceIdentifier(resourceId)))
                        {
                            return serviceWrapper.MgObject.ResourceExists(resourceIdWrapper.MgObject);
                        }
                    }
                }
            }
        }
    }
}
