// The controls of uploadfiletosvr.aspx that its code-behind uses without declaring them.
public partial class UploadFileToSvr
{
    protected global::System.Web.UI.HtmlControls.HtmlInputFile FileInput;
    protected global::System.Web.UI.WebControls.Label LabelError;
}
