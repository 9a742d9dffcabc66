/*
 * Answers a status query by reading the session's client object, fetching its shared value under
 * the WorkspaceOpener key and writing a single plain-text word as the response body.
 */
#pragma warning disable 1591

namespace ASP {
    
    
    public class WorkspaceOpenStatus : global::System.Web.UI.Page, global::System.Web.SessionState.IRequiresSessionState {

        protected global::System.Web.Profile.DefaultProfile Profile {
            get {
                return ((global::System.Web.Profile.DefaultProfile)(this.Context.Profile));
            }
        }

        protected global::ASP.global_asax ApplicationInstance {
            get {
                return ((global::ASP.global_asax)(this.Context.ApplicationInstance));
            }
        }

        protected void Page_Load(object sender, global::System.EventArgs e) {
            // No-cache stops a browser from reusing an earlier status answer on repeated requests.
            Response.CacheControl = "no-cache";

            Renritor.Web.App.Client curClient = (Renritor.Web.App.Client)Session["TBWeb"];
            if (curClient == null) {
                Response.Write(global::Resources.Resource.ExecuteNotLogIn);
                return;
            }

            string status = curClient.GetSharedValue(Renritor.Web.App.WorkspaceOpener.WORKSPACEOPEN);
            // An empty value and the opening marker both give "fail", so a caller cannot tell "not
            // started" from "still opening".
            if (string.IsNullOrEmpty(status) || status == Renritor.Web.App.WorkspaceOpener.WORKSPACE_OPENING) {
                Response.Write("fail");
                return;
            }
            if (status == "success") {
                Response.Write(status);
                return;
            }
            // Any other value is kept in session as error text, and only the word "Exception" is
            // returned.
            Session["ExceptionContent"] = status;
            Response.Write("Exception");

        }
    }
}

#pragma warning restore 1591
