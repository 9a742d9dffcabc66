using System;
using System.IO;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using Resources;


public partial class UploadFileToSvr : BasePage
{
    #region private members

    /// <summary>
    /// Filled from the query string in Page_Load, which ASP.NET runs before the click handler on
    /// each postback, so UploadFileClick sees the current request's value.
    /// </summary>
    private string mServerFileName = "";

    #endregion

    #region methods

    protected void Page_Load(object sender, System.EventArgs e)
    {
        // This is null when the parameter is absent; Path.Combine then throws, and the catch block
        // reports the error.
        mServerFileName = Request.QueryString["ServerFileName"];

        if (Request.QueryString["Title"] != null)
        {
            Page.Title = Request.QueryString["Title"];
        }
        else
        {
            Page.Title = Resource.UploadFileToServer;
        }
    }

    public void UploadFileClick(System.Object sender, EventArgs e)
    {
        if (FileInput.PostedFile != null)
        {
            try
            {
                //保存客户端文件路径
                Session["ClientFileName"] = this.FileInput.Value;
                // The file is saved only inside the server's temporary folder.
                string folder = Path.GetTempPath();
                // GetFullPath collapses ".." segments, so "..\x.txt" resolves outside the temp
                // folder. A rooted name replaces the folder entirely.
                string serverFileName = Path.GetFullPath(Path.Combine(folder, mServerFileName));
                // Either case fails this prefix test and is reported through the catch block
                // without saving.
                if (!serverFileName.StartsWith(folder, StringComparison.OrdinalIgnoreCase))
                {
                    throw new UnauthorizedAccessException(mServerFileName);
                }
                FileInput.PostedFile.SaveAs(serverFileName);

                LabelError.Text = Resource.FileUploadSuccess;

                // The session client is notified only after a successful save, and only when
                // present.
                Renritor.Web.App.Client comClient = Session["TBWeb"]
                                                   as Renritor.Web.App.Client;

                if (comClient != null)
                {
                    comClient.FileUpload(this);
                }
            }
            catch (Exception ee)
            {
                // Null names, rejected paths and save failures all show this text plus the
                // exception message.
                LabelError.Text = Resource.FileUploadError + ee.Message;
            }
        }
    }

    #endregion
}
