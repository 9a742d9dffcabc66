using System.Collections.Generic;
using System.Text.RegularExpressions;
using Xunit;

namespace Renritor.Web.Site.Tests
{
    /// <summary>The position finder (039 with 044's control and 046's standard search) on the sample database's entries.</summary>
    public class PositionFinderTests : IClassFixture<Site>
    {
        private readonly Site site;

        public PositionFinderTests(Site site)
        {
            this.site = site;
        }

        [Fact]
        public void StandardSearchListsEachStepsValuesFromTheChosenOnes()
        {
            Browser browser = new Browser(site.BaseUrl);
            Assert.StartsWith("ExecuteNotLogIn<", browser.Get("TBWebPositionFinder.aspx"));
            LoginTests.OpenWorkspace(browser);

            // The only document and its only entry are chosen by themselves: the first step lists the materials.
            string page = browser.Get("TBWebPositionFinder.aspx");
            Assert.Contains("<option selected=\"selected\" value=\"5b2f7c1e-3d4a-4e8b-9f10-2a6c8d0e4b71\">Wastewater</option>", page);
            Assert.Contains("<option value=\"PVC\">PVC</option>", page);

            // Choosing a material lists the manholes its pipes join.
            string list1 = Regex.Match(page, "name=\"([^\"]*Dropdownlist1)\"").Groups[1].Value;
            page = browser.Post("TBWebPositionFinder.aspx", page, new Dictionary<string, string> { { "__EVENTTARGET", list1 }, { list1, "Concrete" } });
            System.IO.File.WriteAllText("/tmp/pf2.html", page);
            Assert.Contains("<option value=\"3\">MH-003</option>", page);
            Assert.DoesNotContain("MH-001", page);
        }
    }
}
