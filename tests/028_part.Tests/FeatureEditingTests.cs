using Xunit;

namespace Renritor.Web.Site.Tests
{
    /// <summary>featureeditingupdate.aspx (032): the map viewer's edited geometry through 158's feature editing updater.</summary>
    public class FeatureEditingTests : IClassFixture<Site>
    {
        private const string Query = "featureeditingupdate.aspx?mapname=Wastewater&session={0}&id=1&geometry=POINT(1010%202005)&layername=Manholes";
        private readonly Site site;

        public FeatureEditingTests(Site site)
        {
            this.site = site;
        }

        [Fact]
        public void FeatureEditingUpdateAnswersWhyTheFeatureCannotBeUpdated()
        {
            Browser browser = new Browser(site.BaseUrl);
            // A request missing one of its five values answers nothing; without a signed-in session it says so.
            Assert.Equal(string.Empty, browser.Get("featureeditingupdate.aspx?mapname=Wastewater&session=s&id=1&geometry=POINT(1%202)"));
            Assert.Equal("MainSessionHasAbandoned", browser.Get(string.Format(Query, "s")));
            LoginTests.OpenWorkspace(browser);
            // Signed in, the updater opens the session's runtime map, which only the map viewer makes.
            Assert.Equal("Resource not found: Session map Wastewater", browser.Get(string.Format(Query, "s")));
        }
    }
}
