/*
 * Logs a client-posted error report: Page_Load reads the whole raw request body, decodes it as
 * UTF-8, and writes it as a single Fatal entry to this class's log4net logger. A separator line
 * and the Time query value come before the body.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using log4net;

public partial class ErrorLog : System.Web.UI.Page
{
    /// <summary>
    /// The logger is named after the declaring type, so its entries follow ErrorLog's log4net
    /// configuration.
    /// </summary>
    private static readonly ILog logger = log4net.LogManager.GetLogger(
        System.Reflection.MethodBase.GetCurrentMethod().DeclaringType);

    protected void Page_Load(object sender, EventArgs e)
    {
        System.Text.StringBuilder str = new System.Text.StringBuilder();
        string Tm = null;
        string Error = "";
        int DataCount;
        int i;
        System.IO.Stream RequestStream;
        byte[] DataBytes;
        // A missing Time parameter yields just "Time:", because concatenating null gives an empty
        // string.
        Tm = "Time:" + Request.QueryString["Time"];
        RequestStream = Request.InputStream;
        // The buffer is sized from the body's full length, and Convert.ToInt32 throws
        // OverflowException above int.MaxValue bytes.
        DataCount = Convert.ToInt32(RequestStream.Length);
        DataBytes = new byte[DataCount];

        RequestStream.Read(DataBytes, 0, DataCount);
        char[] ErrorChars = new char[DataCount];
        for (i = 0; i < DataCount; i++)
        {
            ErrorChars[i] = Convert.ToChar(DataBytes[i]);
        }
        // Decoding goes straight from the byte buffer, so multibyte UTF-8 characters keep their
        // meaning.
        Error = System.Text.Encoding.UTF8.GetString(DataBytes, 0, DataCount);
        str.AppendLine("");
        str.AppendLine("////////////////////////////////////////////////////////////////////////////////////////////////////////////////");
        str.AppendLine(Tm);
        str.AppendLine("ErrorCode:");
        str.AppendLine(Error);
        // The separator, the Time line, the label and the body go out together as one multi-line
        // entry.
        logger.Fatal(str.ToString());

    }
    
}
