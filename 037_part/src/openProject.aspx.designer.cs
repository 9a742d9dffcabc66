// The controls of openProject.aspx that its code-behind uses without declaring them.
public partial class OpenProject
{
    protected global::System.Web.UI.WebControls.PlaceHolder WorkspaceTableHolder;
}
