//------------------------------------------------------------------------------
// Designer part of WebCtrlPositionFinderPlugin: the controls its code-behind uses, declared in its markup
// (WebCtrlPositionFinderPlugin.ascx).
//------------------------------------------------------------------------------

public partial class WebCtrlPositionFinderPlugin {

    protected global::System.Web.UI.WebControls.Panel Panel1;

    protected global::System.Web.UI.WebControls.Label LblTitle1;

    protected global::System.Web.UI.WebControls.TextBox Input1;

    protected global::System.Web.UI.WebControls.Panel Panel2;

    protected global::System.Web.UI.WebControls.Label LblTitle2;

    protected global::System.Web.UI.WebControls.TextBox Input2;

    protected global::System.Web.UI.WebControls.Panel Panel3;

    protected global::System.Web.UI.WebControls.Label LblTitle3;

    protected global::System.Web.UI.WebControls.TextBox Input3;

    protected global::System.Web.UI.WebControls.Panel Panel4;

    protected global::System.Web.UI.WebControls.Label LblTitle4;

    protected global::System.Web.UI.WebControls.TextBox Input4;

    protected global::System.Web.UI.WebControls.Panel Panel5;

    protected global::System.Web.UI.WebControls.Label LblTitle5;

    protected global::System.Web.UI.WebControls.TextBox Input5;

    protected global::System.Web.UI.WebControls.Button butFind;

    protected global::System.Web.UI.WebControls.Label lblMessage;
}
