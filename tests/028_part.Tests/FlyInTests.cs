using System.Text.RegularExpressions;
using Xunit;

namespace Renritor.Web.Site.Tests
{
    /// <summary>The fly-in pages (047, 097, 106), each showing its fly-in alone for the open workspace, and 028's AutoComplete web method.</summary>
    public class FlyInTests : IClassFixture<Site>
    {
        private readonly Site site;

        public FlyInTests(Site site)
        {
            this.site = site;
        }

        [Fact]
        public void FlyInPagesShowTheirFlyInForTheOpenWorkspace()
        {
            Browser browser = new Browser(site.BaseUrl);
            Assert.Equal("ExecuteNotLogIn", browser.Get("featureexplorerinner.aspx"));
            LoginTests.OpenWorkspace(browser);

            string workflows = browser.Get("WorkflowExplorerInner.aspx");
            Assert.Contains("<a href='WorkflowExplorerInner.aspx?Target=Execute&amp;Command=MapStartSSA'>MapStartSSA</a>", workflows);
            // A workflow's link runs its command in the open document.
            Assert.Equal("MapStartSSA", browser.Get("WorkflowExplorerInner.aspx?Target=Execute&Command=MapStartSSA"));
            Assert.Contains("<li>2.2.0 Wastewater</li>", browser.Get("featureexplorerinner.aspx"));
            Assert.Contains("<div class='ElectricExplorer'>Wastewater</div>", browser.Get("electricexplorerinner.aspx"));
        }

        [Fact]
        public void PlotLibraryExplorerShowsThePlotLibraryAndAnswersAClickOnItsNode()
        {
            Browser browser = new Browser(site.BaseUrl);
            LoginTests.OpenWorkspace(browser);
            string page = browser.Get("PlotLibraryExplorerInner.aspx");
            Assert.Contains("<div class='FlyIn' id='PlotFlyIn'>", page);
            // The library's root node, expanded; a click on it selects it (the page posts the click back).
            Match root = Regex.Match(page, "WebFormsEvent\\(&quot;([0-9a-f-]+)&quot;,&quot;Click&quot;[^>]*>Plot library</a>");
            Assert.True(root.Success, page);
            page = browser.PostBody("PlotLibraryExplorerInner.aspx", "EventGuid=" + root.Groups[1].Value + "&EventValue=Click");
            Assert.Contains("class='Selected' onclick='return WebFormsEvent(&quot;" + root.Groups[1].Value + "&quot;", page);
        }

        [Fact]
        public void AutoCompleteAnswersNothingWithoutThePositionFinderStatements()
        {
            Browser browser = new Browser(site.BaseUrl);
            string answer = browser.PostBody("AutoComplete.asmx/GetAutoCompleteResult", "prefix=M&fieldNumber=1");
            Assert.Contains("<ArrayOfAnyType", answer);
            Assert.DoesNotContain("<anyType", answer);
        }
    }
}
