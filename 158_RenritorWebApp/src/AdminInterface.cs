using System;
using System.Collections.Generic;
using System.Linq;
using System.Security;
using System.Xml.Linq;
using OSGeo.MapGuide;
using Renritor.Display.Web;

namespace Renritor.Web.App
{
    /// <summary>
    /// Provides web interface for adminisitrator use. This is mainly used by configration application.
    /// Each method returns XML document with text encoding. 
    /// Root node of returned XML is in form of &lt;X&gt;…&lt;/X&gt;
    /// , while X could be any of the followings:
    /// <list type="table">
    ///   <item>
    ///     <term>ReturnValue</term>
    ///     <description>Normal return value are embedded under this node.</description>
    ///   </item>
    ///   <item>
    ///     <term>Exception</term>
    ///     <description>When server exception occur, detail of exception will be embedded under this node.</description>
    ///   </item>
    /// </list>
    /// </summary>
    public static class AdminInterface
    {
        /// <summary>
        /// Get the administrtor's privilege token.
        /// </summary>
        /// <returns>
        /// #Succeed
        /// <code>
        ///   &lt;ReturnValue&gt;
        ///     &lt;AdminPrivilegeContext&gt;
        ///       &lt;RootData&gt;...&lt;/RootData&gt;
        ///     &lt;/AdminPrivilegeContext&gt;
        ///   &lt;/ReturnValue&gt;
        /// </code>
        /// 
        /// #Fail
        /// <code>
        ///   &lt;Exception&gt;Withdrawn&lt;/Exception&gt;
        /// </code>
        /// </returns>
        public static string GetToken()
        {
            return AdminPrivilegeUtil.CreateToken();
        }

        /// <summary>
        /// Test login information without saving it.
        /// </summary>
        /// <param name="privilegeKey">
        /// Administrator's privilege key. This should be retrieved through GetToken method.
        /// </param>
        /// <param name="configFile">MapGuided web.config file path.</param>
        /// <param name="username">MapGuide id</param>
        /// <param name="password">MapGuide password</param>
        /// <returns>
        /// #Succeed
        /// <code>
        ///   &lt;ReturnValue /&gt;
        /// </code>
        /// 
        /// #Fail
        /// <code>
        ///   &lt;Exception&gt;Withdrawn&lt;/Exception&gt;
        /// </code>
        /// </returns>
        public static void TestLoginInfo(string privilegeKey, string configFile, string username, string password)
        {
            // Each admin call checks the key first, so a caller with no valid token from GetToken
            // gets a SecurityException and no MapGuide work is done.
            if (!IsAdminPrivilege(privilegeKey))
                throw new SecurityException(Web.App.Properties.Resources.Exception_NeedAdminPrivilege);

            MapGuideConfigUtil.TestLoginInfo(configFile, username, password);
        }

        /// <summary>
        /// Check login information using MapGuide Session web service. 
        /// Since MapGuide Server don't allow to check LoginInfo. Failing to set login information
        /// can also result in successing Login, if previous logged-in is maintained.
        /// </summary>
        /// <param name="privilegeKey">
        /// Administrator's privilege key. This should be retrieved through GetToken method.
        /// </param>
        /// <param name="username">MapGuide id</param>
        /// <param name="password">MapGuide password</param>
        /// <returns>
        /// #Succeed
        /// <code>
        ///   &lt;ReturnValue&gt;
        ///     &lt;Retuls&gt;True&lt;/Result&gt;
        ///   &lt;/ReturnValue&gt;
        /// </code>
        /// 
        /// #Fail
        /// <code>
        ///   &lt;Exception&gt;Withdrawn&lt;/Exception&gt;
        /// </code>
        /// </returns>
        public static bool CheckLoginInfo(string privilegeKey, string username, string password)
        {
            // Rejects the call before any login attempt is made with the given credentials.
            if (!IsAdminPrivilege(privilegeKey))
                throw new SecurityException(Web.App.Properties.Resources.Exception_NeedAdminPrivilege);

            return MapGuideConfigUtil.CheckLoginInfo(username, password);
        }

        /// <summary>
        /// If the given login information passes the TestLoginInfo test, 
        /// saves login information into TBWeb.config file.
        /// </summary>
        /// <param name="privilegeKey">
        /// Administrator's privilege key. This should be retrieved through GetToken method.
        /// </param>
        /// <param name="configFile">MapGuided web.config file path.</param>
        /// <param name="username">MapGuide id</param>
        /// <param name="password">MapGuide password</param>
        /// <returns>
        /// #Succeed
        /// <code>
        ///   &lt;ReturnValue /&gt;
        /// </code>
        /// 
        /// #Fail
        /// <code>
        ///   &lt;Exception&gt;Withdrawn&lt;/Exception&gt;
        /// </code>
        /// </returns>
        public static void SetLoginInfo(string privilegeKey, string configFile, string username, string password)
        {
            // The key check runs before anything is written to the config file.
            if (!IsAdminPrivilege(privilegeKey))
                throw new SecurityException(Web.App.Properties.Resources.Exception_NeedAdminPrivilege);

            MapGuideConfigUtil.SetLoginInfo(configFile, username, password);
        }

        /// <summary>
        /// Get XML reprentation of exception.
        /// </summary>
        /// <param name="e">Casuing exception.</param>
        /// <returns>
        /// #Succeed
        /// <code>
        ///   &lt;Exception&gt;
        ///     &lt;Message&gt;...&lt;/Message&gt;
        ///   &lt;/Exception&gt;
        /// </code>
        /// </returns>
        public static XDocument GetExceptionXML(Exception e)
        {
            // Only the message goes into the XML; the exception type and stack trace are left out.
            return new XDocument(
                new XElement("Exception",
                    new XElement("Message", e.Message)));
        }

        #region Helper Methods

        /// <summary>
        /// Check whether privilege key has administrator privilege.
        /// </summary>
        /// <param name="privilegeKey">Key to check.</param>
        private static bool IsAdminPrivilege(string privilegeKey)
        {
            // Any status other than RightKey counts as no privilege.
            return AdminPrivilegeUtil.CheckAdminPrivilegeKey(privilegeKey) == AdminPrivilegeKeyStatus.RightKey;
        }

        /// <summary>
        /// Gets the symbols of specifiied symbol library.
        /// </summary>
        public static IEnumerable<string> GetSymbols(string symbolLibrary)
        {
            // The resource service wrapper is disposed when this block exits, so the resource
            // content is read into an XDocument before the using block ends.
            using (var rs = new MgDisposableWrapper<MgResourceService>(
                MapGuideUtil.DefaultSiteConnection.CreateService(MgServiceType.ResourceService) as MgResourceService))
            {
                XDocument symbolList = MapGuideUtil.GetResourceContent(rs.MgObject, symbolLibrary);

                // The query runs over the already loaded XDocument, so enumerating it after the
                // service is disposed does not touch the service.
                return from node in symbolList.Descendants("Resource")
                       select node.Value;
            }
        }

        #endregion

        /// <summary>
        /// Takes resource types separated by '|', for example "MapDefinition|LayerDefinition", and
        /// returns the names found for each type in that order.
        /// </summary>
        public static IEnumerable<string> GetResourceList(string typeList)
        {
            using (var rs = new MgDisposableWrapper<MgResourceService>(
                MapGuideUtil.DefaultSiteConnection.CreateService(MgServiceType.ResourceService) as MgResourceService))
            {
                // The Split is not deferred, but SelectMany is, so each type is queried only as
                // the loop below reaches it.
                IEnumerable<string> names = typeList.Split('|')
                    .SelectMany(type => MapGuideUtil.GetListFromMapGuide(rs.MgObject, type));

                // Because this is an iterator, the service is created only on the first MoveNext
                // and lives until enumeration ends or the enumerator is disposed; yielding inside
                // the using keeps it open while the lazy queries run.
                foreach (string name in names)
                    yield return name;
            }
        }
    }
}
