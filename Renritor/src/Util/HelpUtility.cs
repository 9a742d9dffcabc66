using System.Web.UI;

namespace Renritor.Util.Help
{
    /// <summary>Opens the product's help on a topic.</summary>
    public static class HelpUtility
    {
        /// <summary>Opens the help page of the topic in a new browser window.</summary>
        public static void ShowWebHelp(Page page, string topic)
        {
            page.ClientScript.RegisterStartupScript(typeof(HelpUtility), "help",
                string.Format("window.open('Help/{0}', 'help');", System.Web.HttpUtility.JavaScriptStringEncode(topic)), true);
        }
    }
}
