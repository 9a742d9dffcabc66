/*
 * Answers page queries about the workspaces of the application's connection. It gives the names of
 * workspaces with a web layout and, after WorkspaceName is set, that workspace's web layout and
 * viewer type. A failed lookup is recorded as text for InitErrors instead of thrown.
 * WorkspaceOpener also uses ParseWebViewerType to set the application's viewer type.
 */
namespace Renritor.Web.App
{
    using System.Collections;
    using Renritor.Data.Sys;
    using Renritor.Forms;
    using Renritor.Forms.Web;
    using Renritor.Web.App.Properties;    

    /// <summary>
    /// WorkspaceInfoGetter,用于获取工作区信息
    /// </summary>
    public class WorkspaceInfoGetter : PageLogic
    {
        /// <summary>
        /// Null until WorkspaceName is set with a known name. WebLayout reads it, so the setter
        /// must run first.
        /// </summary>
        private Workspace _CurrentWorkspace;

        private string _InitErrors = string.Empty;

        private WebViewerType _viewerType = WebViewerType.NonWeb;

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the WorkspaceInfoGetter class.
        /// 构造函数
        /// </summary>
        /// <param name="application">应用程序对象</param>
        public WorkspaceInfoGetter(Application application)
            : base(application)
        { }
        #endregion

        #region Method

        /// <summary>
        /// 工作区名称
        /// </summary>
        public string WorkspaceName
        {
            set
            {
                _CurrentWorkspace = this.Application.Connection.Workspaces[value];
                if (_CurrentWorkspace == null)
                {
                    // On an unknown name the viewer type keeps its previous value, which is NonWeb
                    // unless set before.
                    _InitErrors = string.Format(Resources.Exception_NoWorkspace, value);
                    return;
                }

                _viewerType = ParseWebViewerType(_CurrentWorkspace);
            }
        }

        /// <summary>
        /// 获取数据连接信息列表
        /// </summary>
        /// <returns>ArrayList</returns>
        public ArrayList GetItems()
        {
            ArrayList al = new ArrayList();
            foreach (Workspace ws in this.Application.Connection.Workspaces)
            {
                // Only workspaces whose WebLayout is not the empty string are listed.
                if (ws.WebLayout != "")
                {
                    al.Add(ws.Name);
                }
            }

            return al;
        }

        /// <summary>
        /// 获取初始化时的错误信息
        /// </summary>
        /// <returns>错误信息</returns>
        public string InitErrors()
        {
            // Holds the message from the most recent failed lookup; a later successful lookup does
            // not clear it.
            return _InitErrors;
        }

        /// <summary>
        /// 获取WEB配置文件路径
        /// </summary>
        /// <returns>WEB配置文件路径</returns>
        public string WebLayout()
        {
            return _CurrentWorkspace.WebLayout;
        }

        /// <summary>
        /// get current workspace's web viewer type. non-web/mapguide2006/ajax/fusion。
        /// </summary>
        public WebViewerType WebViewer
        {
            get
            {
                return _viewerType;
            }
        }

        public Application App
        {
            get
            {
                return this.Application;
            }
        }

        public static WebViewerType ParseWebViewerType(Workspace selected)
        {
            // Maps WebViewerMode 0 to MapGuide2006, 1 to Ajax and 2 to Fusion; any other value,
            // including negative ones, gives NonWeb.
            switch (selected.WebViewerMode)
            {
                case 0: return WebViewerType.MapGuide2006;
                case 1: return WebViewerType.Ajax;
                case 2: return WebViewerType.Fusion;
                default: return WebViewerType.NonWeb;
            }
        }
        #endregion
    }

    /// <summary>
    /// WorkspaceOpenStatus
    /// </summary>
    public enum WorkspaceOpenStatus
    {
        /// <summary>
        /// 没有工作区
        /// </summary>
        NoWorkspace,

        /// <summary>
        /// 正在打开工作区
        /// </summary>
        Opening,

        /// <summary>
        /// 已经打开工作区
        /// </summary>
        Opened,

        /// <summary>
        /// 工作区打开时出错
        /// </summary>
        Error
    }
}
