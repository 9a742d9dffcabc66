/*
 * Adds three items to the host's menus when they are built: "open workspace" and "log out" in the
 * File menu, and "memory information" in the System menu. The first two carry browser-side click
 * code that calls a top-level function when a Fusion object exists, or otherwise the same function
 * in a nested frame. The memory item is handled on the server, where its click handler queues
 * script that opens an information page.
 */
using System.Text;
using Renritor.Forms;
using Renritor.Web.App.Properties;

namespace Renritor.Web.App
{
    public class ApplicationPlugIn : Renritor.Forms.ApplicationPlugIn
    {
        private MenuItem mnuLogout = new MenuItem();
        private MenuItem mnuOpenWorkspace = new MenuItem();
        private MenuItem mnuMemoryInfo = new MenuItem();

        public ApplicationPlugIn()
        { }

        public override void OnInitMenus(object sender, Forms.Events.MenusEventArgs e)
        {
            Menu menu = e.Menus.Item(Renritor.Forms.ApplicationMenuType.mitopFile);

            mnuOpenWorkspace.Web.OnClickCode = "if(typeof(Fusion)!='undefined' && Fusion!=null) {TBOpenWorkspace();} else {self.top.frames[1].frames[1].TBOpenWorkspace();}";
            mnuLogout.Web.OnClickCode = "if(typeof(Fusion)!='undefined' && Fusion!=null){TBLogOut('ServerSideClose');} else {self.top.frames[1].frames[1].TBLogOut('ServerSideClose');} ";

            menu.MenuItems.Add(mnuOpenWorkspace, Resources.OpenWorkspace);
            menu.MenuItems.Add(mnuLogout, Resources.Logout);

            menu = e.Menus.Item(Renritor.Forms.ApplicationMenuType.mitopSystem);
            menu.MenuItems.Add(mnuMemoryInfo, Resources.MemoryInformation);

            mnuMemoryInfo.Click += new Forms.Events.MenuItemClickEventHandler(mnuMemoryInfo_Click);
        }

        void mnuMemoryInfo_Click(object sender, Forms.Events.MenuItemClickEventArgs e)
        {
            StringBuilder builder = new StringBuilder();
            // Under Fusion the page path is prefixed with the Fusion URL; otherwise baseURL is
            // empty, so '../appext/Info.aspx' resolves against the current page.
            builder.AppendLine("var baseURL=(typeof(Fusion)!='undefined' && Fusion!=null)?Fusion.getFusionURL() : '';");
            builder.AppendLine("window.open(baseURL+'../appext/Info.aspx');");

            Application.Web.AddJavaScriptCode(builder.ToString());
        }
    }
}
