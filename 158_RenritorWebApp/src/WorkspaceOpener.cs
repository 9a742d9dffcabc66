/*
 * Opens a workspace on a background thread and reports progress through one shared value,
 * WORKSPACEOPEN, in the application's SharedValues. The value is empty before any attempt,
 * WORKSPACE_OPENING while a thread works, "success" after a good open, and error text otherwise;
 * Status maps these to WorkspaceOpenStatus. A page calls OpenWorkspace and then serves the HTML
 * from GetWaitPageHTML, whose script polls a URL every second and moves on when that URL answers
 * "success". A static lock lets only one thread move the value from empty to opening.
 */
namespace Renritor.Web.App
{
    using System;
    using System.Text;
    using System.Text.RegularExpressions;
    using System.Threading;
    using Renritor.Data.Sys;
    using Renritor.Forms;
    using Renritor.Forms.Web;
    using Renritor.Settings;
    using Renritor.Web.App.Properties;

    /// <summary>
    /// <see cref="Application"/>的WorkspaceOpener 负责启动后台线程去载入工作区
    /// </summary>
    public class WorkspaceOpener : PageLogic
    {
        private const string SETTING_THEMA = "Web";
        private const string WORKSPACE_OPEN_TIMEOUT = "WORKSPACE_OPEN_TIMEOUT";
        /// <summary>
        /// The default is in milliseconds; the page script compares it with a counter that grows by
        /// 1000 per poll.
        /// </summary>
        private const double DEFAULT_WORKSPACE_OPEN_TIMEOUT = 600000d;
        /// <summary>
        /// Set by OpenWorkspace before the thread starts and read by that thread.
        /// </summary>
        private string workspaceName;
        /// <summary>
        /// Static, so it guards the status check across all instances.
        /// </summary>
        private static readonly object OpenLock = new object();

        /// <summary>
        /// 工作区是否在打开状态
        /// </summary>
        public static readonly string WORKSPACEOPEN = "WORKSPACEOPEN";

        /// <summary>
        /// 打开工作区状态是"正在打开"时的值
        /// </summary>
        public static readonly string WORKSPACE_OPENING = "WORKSPACE_OPENING";

        /// <summary>
        /// 打开工作区状态是"打开成功"时的值
        /// </summary>
        public static readonly string WORKSPACE_OPEN_SUCCESS = "success";

        /// <summary>
        /// 等待工作区打开的Script
        /// </summary>
        private const string WAITING_WORKSPACE_SCRIPT = "alert('{0}');";

        /// <summary>
        /// 等待工作区打开的页面
        /// {0}=等待页面路径，{1}=跳转页面路径
        /// </summary>
        private const string WAITING_WORKSPACE_PAGE_TEMPLATE = @"
<html>
	<body>
		{2}
		<script language='javascript' type='text/javascript'>
			function WorkspaceOpenCreateTBRequestHandler()
			{{
				var agent = navigator.userAgent.toLowerCase();
				var msie = agent.indexOf('msie') != -1;
				if(msie)
				{{
					return new ActiveXObject('Microsoft.XMLHTTP');
				}}
				else
				{{
					return new XMLHttpRequest();
				}}
			}}

			var workspaceOpenAjaxObj;
			var workspaceOpenInitTimer;
			var workspaceOpenWaitCount = 0;

			function WorkspaceOpenAJAXRequest(url, resultDelegate)
			{{
				workspaceOpenWaitCount = workspaceOpenWaitCount + 1000;
				if(workspaceOpenWaitCount > {4})
				{{
					clearInterval(workspaceOpenInitTimer);
					alert(""{3}"");
				}}
				workspaceOpenAjaxObj = WorkspaceOpenCreateTBRequestHandler();
				if (workspaceOpenAjaxObj)
				{{
					workspaceOpenAjaxObj.open('GET', url, true);
					workspaceOpenAjaxObj.onreadystatechange = function()
					{{
						if (workspaceOpenAjaxObj.readyState == 4 )
						{{
							if (workspaceOpenAjaxObj.status == 200)
							{{
								var returnText = workspaceOpenAjaxObj.responseText;
								resultDelegate(returnText);
							}}
							else if(workspaceOpenAjaxObj.status != 0)
							{{
								alert(workspaceOpenAjaxObj.status);
							}}
						}}
					}}
					window.setTimeout(function() {{ workspaceOpenAjaxObj.send(null); }} , 0);
				}}
			}}

			function AJAXToWaitWorkspaceOpen()
			{{
				WorkspaceOpenAJAXRequest('{0}', OnWorkspaceOpened);
			}}

			function OnWorkspaceOpened(resultText)
			{{
				if(resultText == 'success')
				{{
					clearInterval(workspaceOpenInitTimer);
					window.location = '{1}';
				}}
				else if(resultText != 'fail')
				{{
					clearInterval(workspaceOpenInitTimer);
					window.top.location='Exception.aspx';
				}}
			}}

			function WorkspaceOpenExecuteJS(js)
			{{
				try
				{{
					eval(js);
				}}
				catch(e)
				{{
                    var baseURL=(typeof(Fusion)!='undefined' && Fusion!=null)?Fusion.getFusionURL() : '';
					workspaceOpenAjaxObj.open('Post',baseURL +'../appext/ErrorLog.aspx?Time='+(new Date()).toString());
					workspaceOpenAjaxObj.send(responseText);
					alert(e.message);
				}}
			}}

			workspaceOpenInitTimer = setInterval(AJAXToWaitWorkspaceOpen, 1000);
		</script>
	</body>
</html>
";

        /// <summary>
        /// Initializes a new instance of the <see cref="WorkspaceOpener"/> class.
        /// </summary>
        /// <param name="application">应用程序对象</param>
        public WorkspaceOpener(Application application)
            : base(application)
        { }

        /// <summary>
        /// 尝试打开工作区
        /// </summary>
        /// <param name="name">工作区的名称</param>
        public void OpenWorkspace(string name)
        {
            Workspace toOpen = this.Application.Connection.Workspaces[name];
            if (toOpen == null)
            {
                // Storing the error text makes the status non-empty, so the thread started below
                // returns at its first check without opening anything.
                this.Application.SharedValues.SetValue(WORKSPACEOPEN, string.Format(Resources.Exception_NoWorkspace, name));
            }

            this.workspaceName = name;

            // The new thread copies the caller's culture and UI culture, so the localized texts it
            // stores use the requesting user's language.
            Thread getWorkspaceThread = new Thread(this.TryOpenWorkspace)
            {
                CurrentCulture = Thread.CurrentThread.CurrentCulture,
                CurrentUICulture = Thread.CurrentThread.CurrentUICulture
            };

            getWorkspaceThread.Start();
        }

        /// <summary>
        /// 工作区是否已经打开
        /// </summary>
        public bool IsWorkspaceReady
        {
            get
            {
                return this.Status == WorkspaceOpenStatus.Opened;
            }
        }

        /// <summary>
        /// 工作区的打开状态
        /// </summary>
        public WorkspaceOpenStatus Status
        {
            get
            {
                string opendValue = this.Application.SharedValues.GetValue(WORKSPACEOPEN);
                if (string.IsNullOrEmpty(opendValue))
                {
                    return WorkspaceOpenStatus.NoWorkspace;
                }

                if (WORKSPACE_OPENING == opendValue)
                {
                    return WorkspaceOpenStatus.Opening;
                }

                if (WORKSPACE_OPEN_SUCCESS == opendValue)
                {
                    return WorkspaceOpenStatus.Opened;
                }

                // Any other text, such as an exception dump or an InitErrors description, is
                // treated as an error.
                return WorkspaceOpenStatus.Error;
            }
        }

        private void TryOpenWorkspace()
        {
            try
            {
                // Checking and setting the status under the lock lets only one thread claim an
                // empty status. A stored success or error also makes later attempts return here.
                lock (OpenLock)
                {
                    if (!string.IsNullOrEmpty(this.Application.SharedValues.GetValue(WORKSPACEOPEN)))
                    {
                        return;
                    }

                    this.Application.SharedValues.SetValue(WORKSPACEOPEN, WORKSPACE_OPENING);
                }

                // The Fusion map name is read before the current workspace is closed.
                string mgMapName = this.Application.SharedValues.GetValue("FusionMapName");
                
                if (this.Application.Workspace != null)
                {
                    this.Application.CloseWorkspace();
                }

                Workspace toOpen = this.Application.Connection.Workspaces[this.workspaceName];
                // For Fusion application definitions the viewer type is set to Fusion before
                // opening. The Fusion map name is copied to MgMapName, the key
                // URLInvokingAssistant reads to find its map.
                if (Regex.IsMatch(toOpen.WebLayout, "applicationdefinition$", RegexOptions.IgnoreCase))
                {
                    this.Application.Web.WebViewerType = WebViewerType.Fusion;
                    if (!string.IsNullOrEmpty(mgMapName))
                    {
                        this.Application.SharedValues.SetValue("MgMapName", mgMapName);
                    }
                }

                bool opened = this.Application.OpenWorkspace(this.workspaceName);
                // After opening, the viewer type is recomputed from the workspace's WebViewerMode,
                // replacing the Fusion value set above.
                this.Application.Web.WebViewerType = WorkspaceInfoGetter.ParseWebViewerType(toOpen);

                if (opened)
                {
                    this.Application.SharedValues.SetValue("TBWorkspace", this.workspaceName);
                    this.Application.SharedValues.SetValue("MgWebLayout", toOpen.WebLayout);
                }

                // Writing the final status last means pollers see success only after TBWorkspace
                // and MgWebLayout are stored.
                this.Application.SharedValues.SetValue(WORKSPACEOPEN, opened ? WORKSPACE_OPEN_SUCCESS : this.Application.InitErrors.Description);
            }
            catch (Exception e)
            {
                // Any exception becomes the status text: message, source and stack trace of the
                // exception and then of each inner exception, separated by blank lines.
                StringBuilder sb = new StringBuilder();
                sb.Append(string.Format("{0}\r\n{1}\r\n{2}", e.Message, e.Source, e.StackTrace));
                for (Exception curExc = e.InnerException; curExc != null; curExc = curExc.InnerException)
                {
                    sb.Append("\r\n").Append("\r\n")
                        .Append(string.Format("{0}\r\n{1}\r\n{2}", curExc.Message, curExc.Source, curExc.StackTrace));
                }

                this.Application.SharedValues.SetValue(WORKSPACEOPEN, sb.ToString());
            }
        }

        /// <summary>
        /// 获取等待工作开打开页面的HTML代码
        /// </summary>
        /// <param name="waitPageURL">等待页面路径</param>
        /// <param name="originalURL">跳转页面路径</param>
        /// <returns>页面HTML代码</returns>
        public string GetWaitPageHTML(string waitPageURL, string originalURL)
        {
            // The page template takes five arguments: {0} is the polling URL and {1} the target
            // URL after success. {2} is the opening message shown in the body, {3} the timeout
            // alert text and {4} the timeout in milliseconds. Literal braces in its script are
            // doubled for string.Format.
            double timeOut = this.Application.Settings.ReadDouble(SETTING_THEMA, WORKSPACE_OPEN_TIMEOUT, Dependency.Application, DEFAULT_WORKSPACE_OPEN_TIMEOUT);
            // Each poll adds 1000 to a counter before comparing it with the timeout, so with the
            // default 600000 the alert comes on the 601st poll, about ten minutes in. A "fail"
            // reply keeps polling, "success" redirects to {1}, and any other reply goes to
            // Exception.aspx.
            return string.Format(WAITING_WORKSPACE_PAGE_TEMPLATE, EncodeJsString(waitPageURL), EncodeJsString(originalURL), Resources.Message_WorkspaceOpening, Resources.Exception_WorkspaceOpenTimeOut, timeOut);
        }

        private static string EncodeJsString(string value)
        {
            if (string.IsNullOrEmpty(value))
            {
                return string.Empty;
            }

            StringBuilder sb = new StringBuilder(value.Length);
            foreach (char c in value)
            {
                if (c == '\\' || c == '\'' || c == '"' || c == '<' || c == '>' || c == '&'
                    || c == '\u2028' || c == '\u2029' || char.IsControl(c))
                {
                    sb.AppendFormat("\\u{0:x4}", (int)c);
                }
                else
                {
                    sb.Append(c);
                }
            }

            return sb.ToString();
        }

        /// <summary>
        /// 获取等待工作开打开页面的Script
        /// </summary>
        /// <returns>Script</returns>
        public static string GetWaitScript()
        {
            // Builds a one-line alert call showing the opening message.
            return string.Format(WAITING_WORKSPACE_SCRIPT, Resources.Message_WorkspaceOpening);
        }
    }
}
