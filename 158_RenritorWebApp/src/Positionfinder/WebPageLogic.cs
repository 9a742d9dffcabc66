/*
 * Page logic that gives web pages read access to the signed-in user, to per-user and web settings
 * and to the connection's workspaces, and that calls into two application plug-ins. User and
 * workspace reads catch any failure and rethrow a System.Exception carrying a localized message,
 * with the original as inner exception. The snap settings fall back to built-in defaults only when
 * absent. OpenWorkspace and GetLinkInfo each scan the application's plug-ins for one class by name
 * and namespace, cast its object, and throw NullReferenceException at the first step that finds
 * nothing.
 */
using System;
using System.Collections;
using System.Web;

using Renritor.Data.Sys;
using Renritor.Forms;
using Renritor.Forms.Web;
using Renritor.Settings;
using Renritor.Map;
using Renritor.Management;
using Renritor.MapImpl;
using Renritor.Web.App.Properties;

namespace Renritor.Web.App.Positionfinder
{
    /// <summary>
    /// Page logic giving web pages access to the user, the settings and the workspaces
    /// </summary>
    public class WebPageLogic : PageLogic
    {
        #region Constructors
        /// <summary>
        ///     Creates a new WebPageLogic
        /// </summary>
        /// <param name="application">The application framework instance</param>
        public WebPageLogic(Application application)
            : base(application)
        {

        }
        #endregion

        #region Properties

        /// <summary>
        /// Bring TB name on the page
        /// </summary>
        public string TBUserName
        {
            // Any failure reading the user name is rethrown as a plain System.Exception. Its
            // message is the resource text formatted with the cause's message, and the cause stays
            // as the inner exception.
            get
            {
                string message;
                try
                {
                    return Application.Username;
                }
                catch (System.Exception ex)
                {
                    message = String.Format(Resources.WebPageLogicCantGetName, ex.Message);
                    throw new System.Exception(message, ex);
                }
            }
        }

        /// <summary>
        /// Bring TB id on the page
        /// </summary>
        public string TBUserId
        {
            get
            {
                string message;
                try
                {
                    return Application.UserId;
                }
                catch (System.Exception ex)
                {
                    message = String.Format(Resources.WebPageLogicCantGetIdUser, ex.Message);
                    throw new System.Exception(message, ex);
                }
            }
        }

        /// <summary>
        /// Bring TB id groups on the page
        /// </summary>
        [Obsolete("With TB2011 a User can be member of more than one UserGroup")]
        public string TBUserGroupId
        {
            get
            {
                string message, result;
                try
                {
                    // Only the first user group is returned. When the user has no groups, the
                    // index fails and the error is rethrown with the group-specific message.
                    result = Application.User.UserGroups[0].ID.ToString();
                }
                catch (System.Exception ex)
                {
                    message = String.Format(Resources.WebPageLogicCantGetIdUserGroup, ex.Message);
                    throw new System.Exception(message, ex);
                }
                return result;
            }
        }

        /// <summary>
        /// Get WebMap BackGround Color
        /// </summary>
        public string BackColorWeb
        {
            get
            {
                // Getter and setter use the same Web section, BackColor key and WebOption level.
                // The getter passes the stored text through unchanged, with no default.
                return Application.Settings.ReadString("Web", "BackColor", Dependency.WebOption) ;
            }
            set
            {
                Application.Settings.Write("Web", "BackColor", Dependency.WebOption, value);
            }
        }

        public bool ObjectSnapEnabled
        {
            get
            {
                // True is the default only when the setting is absent (null). A stored value that
                // Convert.ToBoolean rejects, such as an empty string or "yes", throws instead of
                // falling back.
                bool result = true;
                string sResult = Application.Settings.ReadString("WEBOPTIONS",
                                                                 "OBJECTSNAP", 
                                                                 Dependency.WebOptionUser);
                if (sResult != null)
                {
                    try
                    {
                        result = System.Convert.ToBoolean(sResult);
                    }
                    catch (System.Exception ex)
                    {
                        string message = String.Format(Resources.WebPageLogicCantGetSnapEnableInfo, ex.Message);
                        throw new System.Exception(message, ex);
                    }
                }
                return result;
            }
        }

        public double ObjectSnapRadius
        {
            get
            {
                double result = 2.5;
                string sResult = Application.Settings.ReadString("WEBOPTIONS",
                                                                 "OBJECTSNAPRADIUS",
                                                                 Dependency.WebOptionUser);
                if (sResult != null)
                {
                    try
                    {
                        result = System.Convert.ToDouble(sResult);
                    }
                    catch (System.Exception ex)
                    {
                        string message = String.Format(Resources.WebPageLogicCantGetSnapRadius, ex.Message);
                        throw new System.Exception(message, ex);
                    }
                }
                return result;
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Gives workspaces of the user's connection
        /// </summary>
        /// <return>An ArrayList containing TBWorkspace</return>
        public ArrayList Workspaces
        {
            get
            {
                ArrayList res;
                string message;
                try
                {
                    // A new list is built on every read, so callers get a snapshot they can change
                    // without touching the connection; each workspace Guid is stored as a string.
                    res = new ArrayList();
                    foreach (Workspace ws in Application.Connection.Workspaces)
                    {
                        res.Add(new TBWorkspace(ws.Name, ws.ID.ToString()));
                    }
                    return res;
                }
                catch (System.Exception ex)
                {
                    message = String.Format(Resources.WebPageLogicCantGetWorkspcUser, ex.Message);
                    throw new System.Exception(message, ex);
                }
            }
        }

        /// <summary>
        /// Opens a workspace for the server application
        /// </summary>
        /// <param name="WorkspaceId">The workspace identifier</param>
        /// <exception cref="NullReferenceException">If the workspace doesn't exist
        /// or if the workspace management plugin doesn't exist</exception>
        public bool OpenWorkspace(Guid WorkspaceId)
        {
            // The workspace is looked up by ID in the connection first, so an unknown ID fails
            // before any plug-in search.
            Workspace ws = Application.Connection.Workspaces[WorkspaceId];
            if (ws == null)
            {
                throw new NullReferenceException(Resources.WebPageLogicCantGetWorksapce + WorkspaceId.ToString() + Resources.WebPageLogicFromApplicationOpen);
            }
            String className = "WorkspacePlugIn";
            String classNamespace = "Renritor.Management";
            PlugIn plugIn = null;
            PlugIns plugIns = Application.PlugIns;
            // Linear scan for the first plug-in whose class name and namespace both match exactly,
            // case included.
            foreach (PlugIn plugInFound in plugIns)
            {
                if (plugInFound.ClassName.Equals(className) && plugInFound.ClassNamespace.Equals(classNamespace))
                {
                    plugIn = plugInFound;
                    break;
                }
            }
            if (plugIn == null)
            {
                throw new NullReferenceException(Resources.WebPageLogicCantGetPlugin + classNamespace + "." + className + Resources.WebPageLogicFromApplication);
            }
            // The as-cast yields null when the plug-in object is of another type, and that case is
            // reported separately from a missing plug-in.
            WorkspacePlugIn workspacePlugIn = plugIn.PlugInObject as WorkspacePlugIn;
            if (workspacePlugIn == null)
            {
                throw new NullReferenceException(Resources.WebPageLogicCantGetWorkspcPlugin + classNamespace + "." + className + "].");
            }
            // OpenWorkspace takes no argument, so assigning SelectedWorkspace first is how the
            // chosen workspace reaches it. The method returns true on success and signals every
            // failure by exception.
            workspacePlugIn.SelectedWorkspace = ws;
            workspacePlugIn.OpenWorkspace();
            return true;
        }
        /// <summary>
        /// Return workspace with Workapce Name
        /// </summary>
        /// <param name="WorkspaceName"></param>
        /// <returns></returns>
        public Guid GetWorkspaceID(string WorkspaceName)
        {
            // Null or empty input means no workspace and returns Guid.Empty without touching the
            // connection.
            if (WorkspaceName == null || WorkspaceName == string.Empty)
            {
                return Guid.Empty;
            }
            Guid WorkspaceId = Guid.Empty;
            Guid parsedId;
            // Input that parses as a guid is matched against IDs only, never against names. The
            // text of Guid.Empty itself parses to Empty and so falls through to the name search.
            if (Guid.TryParse(WorkspaceName, out parsedId))
            {
                WorkspaceId = parsedId;
            }
            if (WorkspaceId != Guid.Empty)  // WorkspaceId passed
            {
                // A well-formed guid is returned only when a workspace has it; otherwise
                // Guid.Empty means not found.
                Guid passedId = WorkspaceId;
                WorkspaceId = Guid.Empty;
                foreach (Workspace ws in Application.Connection.Workspaces)
                {
                    if (ws.ID == passedId)
                    {
                        WorkspaceId = ws.ID;
                        break;
                    }
                }
            }
            else
            {   // passed value is not guid
                // Names compare case-insensitively through ToUpper on both sides. For example,
                // "roads" finds a workspace named "Roads", and the first match wins. A name that
                // matches nothing leaves Guid.Empty.
                WorkspaceName = WorkspaceName.ToUpper();
                foreach (Workspace ws in Application.Connection.Workspaces)
                {
                    if (ws.Name.ToUpper() == WorkspaceName)
                    {
                        WorkspaceId = ws.ID;
                        break;
                    }
                }
            }
            return WorkspaceId;
        }
        /// <summary>
        /// Getting DefaultWorkspace
        /// </summary>
        /// <returns></returns>
        public string DefaultWorkspaceID()
        {
            // Reads MANAGEMENT/DEFAULT_WORKSPACE at the WebOptionUser level; a missing setting and
            // an empty one both come back as null.
            string sWorkspaceID = Application.Settings.ReadString("MANAGEMENT",
                                                                  "DEFAULT_WORKSPACE",
                                                                  Dependency.WebOptionUser) ;
            if (sWorkspaceID == null || sWorkspaceID == string.Empty)
            {
                return null;
            }
            return sWorkspaceID.ToString();
        }
        /// <summary>
        /// getDefaultWorkspaceID
        /// </summary>
        /// <returns></returns>
        public string getDefaultWorkspaceID()
        {
            // Same lookup as DefaultWorkspaceID, but null becomes an empty string for callers that
            // need a non-null value.
            string sWSID = DefaultWorkspaceID();
            if (sWSID == null)
            {
                return string.Empty;
            }
            return sWSID;
        }
        /// <summary>
        /// Return LinkInfo with object selected
        /// </summary>
        public void GetLinkInfo()
        {
            // Same plug-in search as OpenWorkspace, here for the MapApplication class in the map
            // namespace. A missing plug-in, or one of another type, throws NullReferenceException
            // before ShowLinkInfo runs.
            String className = "MapApplication";
            String classNamespace = "Renritor.Map";
            PlugIn plugIn = null;
            PlugIns plugIns = Application.PlugIns;
            foreach (PlugIn plugInFound in plugIns)
            {
                if (plugInFound.ClassName.Equals(className) && plugInFound.ClassNamespace.Equals(classNamespace))
                {
                    plugIn = plugInFound;
                    break;
                }
            }
            if (plugIn == null)
            {
                throw new NullReferenceException(Resources.WebPageLogicCantGetPlugin + className + "." + classNamespace + Resources.WebPageLogicFromApplication);
            }
            MapApplication mapApplication = plugIn.PlugInObject as MapApplication;
            if (mapApplication == null)
            {
                throw new NullReferenceException(Resources.WebPageLogicCantGetMapApplicationPlugin + classNamespace + "." + className + "].");
            }
            // Nothing is returned here; the work is handed entirely to the map application
            // plug-in.
            mapApplication.ShowLinkInfo();
        }
        #endregion
    }
}
