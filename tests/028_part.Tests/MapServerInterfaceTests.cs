using System.Collections.Generic;
using Xunit;

namespace Renritor.Web.Site.Tests
{
    /// <summary>login.aspx with the map interface parameter: the map server's (133) is loaded into the session from the site's bin.</summary>
    public class MapServerInterfaceTests : IClassFixture<Site>
    {
        private readonly Site site;

        public MapServerInterfaceTests(Site site)
        {
            this.site = site;
        }

        [Fact]
        public void SignInWithTheMapServerMapInterfaceHandsItToTheViewer()
        {
            Browser browser = new Browser(site.BaseUrl);
            string login = browser.Get("login.aspx?MapInterface=MapGuideWeb");
            string open = browser.Post("login.aspx?MapInterface=MapGuideWeb", login, new Dictionary<string, string>
            {
                { "Txt_Username", "admin" }, { "Txt_Password", "renritor" },
                { "Txt_SystemUser", "system" }, { "Txt_SystemPassword", "system" }, { "Txt_ServiceName", Site.Service },
                { "ButtonLogin", "OK" }
            });
            Assert.EndsWith("/OpenProject.aspx", browser.Url);
            Assert.Contains("Wastewater</a>", open);
            Assert.Contains("WEBLAYOUT=Library://Renritor/Wastewater.WebLayout&MapInterface=MapGuideWeb", browser.Get("Main.aspx?Project=Wastewater"));
        }
    }
}
