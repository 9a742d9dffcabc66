using System.Collections.Generic;
using System.IO;
using Mono.Data.Sqlite;
using System.Text.RegularExpressions;
using Xunit;

namespace Renritor.Web.Site.Tests
{
    /// <summary>
    /// The position finder (039 with 044's control, 046's step-by-step and 045's flat search, 038's result
    /// page, 028's AutoComplete service) on the sample database's entries.
    /// </summary>
    public class PositionFinderTests : IClassFixture<Site>
    {
        private const string Document = "5b2f7c1e-3d4a-4e8b-9f10-2a6c8d0e4b71";
        private readonly Site site;

        public PositionFinderTests(Site site)
        {
            this.site = site;
        }

        /// <summary>The finder page with the workspace's only document chosen by itself and the entry of the id chosen.</summary>
        internal static string ChooseEntry(Browser browser, string entryId)
        {
            string page = browser.Get("TBWebPositionFinder.aspx");
            Assert.Contains("<option selected=\"selected\" value=\"" + Document + "\">Wastewater</option>", page);
            return PostBack(browser, page, "PosFinder$ListQuery", entryId);
        }

        private static string PostBack(Browser browser, string page, string name, string value)
        {
            return browser.Post("TBWebPositionFinder.aspx", page, new Dictionary<string, string> { { "__EVENTTARGET", name }, { name, value } });
        }

        internal static string Field(string page, string suffix)
        {
            return Regex.Match(page, "name=\"([^\"]*\\$" + suffix + ")\"").Groups[1].Value;
        }

        /// <summary>
        /// Manholes at national-grid places, their values with more digits than a single-precision float holds (SQLite's
        /// REAL is an 8-byte float), with entries finding them by their coordinates: 4 step by step by X, 5 a flat search by
        /// X (with suggestions) and Y.
        /// </summary>
        private const string NationalGridManholes = "DELETE FROM TB_POSITIONFINDER_STEP WHERE POSITIONFINDER_ID IN (4, 5);"
            + "INSERT OR REPLACE INTO WW_MANHOLE (ID, NAME, X, Y, COVER_LEVEL, DEPTH, GEOM) VALUES"
            + " (308, 'SV-308', 3512345.37, 5401234.63, 409.123456789, 1.23456789, 'POINT (3512345.37 5401234.63)'),"
            + " (309, 'SV-309', 3512351.93, 5401240.18, 409.2, 1.5, 'POINT (3512351.93 5401240.18)');"
            + "INSERT OR REPLACE INTO TB_POSITIONFINDER VALUES (4, 'Manhole by X', 0, 'WW_MANHOLE', 'ID', NULL), (5, 'Manhole by place', 1, 'WW_MANHOLE', 'ID', 'GEOM');"
            + "INSERT INTO TB_POSITIONFINDER_STEP VALUES (4, 1, 'X', 'X', 0, 'SELECT X, X FROM WW_MANHOLE ORDER BY X', 'SELECT ID FROM WW_MANHOLE WHERE X = {0}', 'No manhole'),"
            + " (5, 1, 'X', 'X', 3, NULL, NULL, NULL), (5, 2, 'Y', 'Y', 2, NULL, NULL, NULL);";

        /// <summary>Runs statements on the site's database.</summary>
        internal static void Execute(Site site, string sql)
        {
            using (SqliteConnection connection = new SqliteConnection("Data Source=" + Path.Combine(site.OutFolder, Site.Service + ".db")))
            using (SqliteCommand command = connection.CreateCommand())
            {
                connection.Open();
                command.CommandText = sql;
                command.ExecuteNonQuery();
            }
        }

        [Fact]
        public void StandardSearchListsEachStepsValuesFromTheChosenOnes()
        {
            Execute(site, NationalGridManholes);
            Browser browser = new Browser(site.BaseUrl);
            Assert.StartsWith("ExecuteNotLogIn<", browser.Get("TBWebPositionFinder.aspx"));
            MapPageTests.OpenMap(browser);

            string page = ChooseEntry(browser, "1");
            Assert.Contains("<option value=\"PVC\">PVC</option>", page);

            // Choosing a material lists the manholes its pipes join.
            page = PostBack(browser, page, Field(page, "Dropdownlist1"), "Concrete");
            Assert.Contains("<option value=\"3\">MH-003</option>", page);
            Assert.DoesNotContain("MH-001", page);

            // OK shows the chosen manhole: its feature id goes to the document's map.
            page = PostBack(browser, page, Field(page, "Dropdownlist2"), "3");
            page = browser.Post("TBWebPositionFinder.aspx", page, new Dictionary<string, string> { { Field(page, "butOk"), "OK" } });
            Assert.Contains("WebCtrlPositionFinderStandardDisplay", page);
            // Signed in with the map server's map interface, it is highlighted on the session's map.
            Assert.Contains("<Class id=\\\"Wastewater:Manhole\\\"><ID>3</ID></Class>", page);

            // A manhole is found by its national-grid X as its row holds it.
            page = ChooseEntry(browser, "4");
            Assert.Contains("<option value=\"3512345.37\">3512345.37</option>", page);
            page = PostBack(browser, page, Field(page, "Dropdownlist1"), "3512345.37");
            page = browser.Post("TBWebPositionFinder.aspx", page, new Dictionary<string, string> { { Field(page, "butOk"), "OK" } });
            Assert.Contains("<Class id=\\\"Wastewater:Manhole\\\"><ID>308</ID></Class>", page);
        }

        [Fact]
        public void FlatSearchSuggestsValuesAndListsTheMatchingRows()
        {
            Execute(site, NationalGridManholes);
            Browser browser = new Browser(site.BaseUrl);
            LoginTests.OpenWorkspace(browser);

            string page = ChooseEntry(browser, "2");
            Assert.Contains(">Name:</span>", page);
            Assert.Contains(">Depth:</span>", page);

            // The flat search's columns are offered by the AutoComplete service as the user types.
            string answer = browser.PostBody("AutoComplete.asmx/GetAutoCompleteResult", "prefix=mh-00&fieldNumber=1");
            Assert.Contains("<anyType xsi:type=\"xsd:string\">MH-003</anyType>", answer);

            // Find opens the result page for the typed values; it lists the matching manholes.
            page = browser.Post("TBWebPositionFinder.aspx", page, new Dictionary<string, string> { { Field(page, "Input1"), "MH-00*" }, { Field(page, "butFind"), "WebCtrlPositionFinderFlatFind" } });
            string address = Regex.Unescape(Regex.Match(page, @"window.open \('([^']*)'").Groups[1].Value);
            Assert.StartsWith("PositionFinderDataResult.aspx?PARA=MH-00*||||&ATTR=", address);
            string results = browser.Get(address);
            Assert.Contains("PositionFinderDataResultRecords", results);
            Assert.Contains("<td>MH-002</td>", results);

            // By a national-grid X: the suggestions are the values the rows hold; the one row found is taken at once (its
            // result page sends the finder's form back), which shows the row's X and Y.
            page = ChooseEntry(browser, "5");
            answer = browser.PostBody("AutoComplete.asmx/GetAutoCompleteResult", "prefix=35123&fieldNumber=1");
            Assert.Contains("<anyType xsi:type=\"xsd:string\">3512345.37</anyType>", answer);
            Assert.Contains("<anyType xsi:type=\"xsd:string\">3512351.93</anyType>", answer);
            page = browser.Post("TBWebPositionFinder.aspx", page, new Dictionary<string, string> { { Field(page, "Input1"), "3512345.37" }, { Field(page, "butFind"), "WebCtrlPositionFinderFlatFind" } });
            Assert.Contains("window.opener.document", browser.Get(Regex.Unescape(Regex.Match(page, @"window.open \('([^']*)'").Groups[1].Value)));
            page = browser.Post("TBWebPositionFinder.aspx", page, new Dictionary<string, string>());
            Assert.Contains("value=\"5401234.63\"", page);
        }

        [Fact]
        public void OkOnALaterPageOfResultsWithNoRowChosenTakesNone()
        {
            Execute(site, "INSERT OR REPLACE INTO WW_MANHOLE (ID, NAME, DEPTH) VALUES (401, 'PG-401', 1), (402, 'PG-402', 1), (403, 'PG-403', 1),"
                + " (404, 'PG-404', 1), (405, 'PG-405', 1), (406, 'PG-406', 1), (407, 'PG-407', 1), (408, 'PG-408', 1), (409, 'PG-409', 1),"
                + " (410, 'PG-410', 1), (411, 'PG-411', 1);");
            Browser browser = new Browser(site.BaseUrl);
            LoginTests.OpenWorkspace(browser);
            string page = ChooseEntry(browser, "2");
            page = browser.Post("TBWebPositionFinder.aspx", page, new Dictionary<string, string> { { Field(page, "Input1"), "PG-4*" }, { Field(page, "butFind"), "WebCtrlPositionFinderFlatFind" } });
            string address = Regex.Unescape(Regex.Match(page, @"window.open \('([^']*)'").Groups[1].Value);
            string results = browser.Post(address, browser.Get(address), new Dictionary<string, string> { { "__EVENTTARGET", "GridViewResults" }, { "__EVENTARGUMENT", "Page$2" } });
            Assert.Contains("<td>PG-411</td>", results);
            string ok = browser.Post(address, results, new Dictionary<string, string> { { "ButtonOK", "OK" } });
            Assert.Contains("PositionFinderDataResultPleaseSelectItem", ok);
            Assert.DoesNotContain("window.opener", ok);
        }
    }

    /// <summary>The plug-in search (044's plug-in control) with an entry naming this assembly's plug-in.</summary>
    public class PluginSearchTests : IClassFixture<Site>
    {
        private readonly Site site;

        public PluginSearchTests(Site site)
        {
            this.site = site;
        }

        [Fact]
        public void PlugInSearchAsksForTheNamedParametersAndFindsTheGeometry()
        {
            // The entry's first three statements name the plug-in's assembly (from the site's bin folder), namespace and class.
            PositionFinderTests.Execute(site, "INSERT INTO TB_POSITIONFINDER VALUES (3, 'Coordinates', 2, NULL, NULL, NULL);"
                + "INSERT INTO TB_POSITIONFINDER_STEP VALUES (3, 1, 'East', NULL, 2, '../../../tests/028_part.Tests/bin/028_part.Tests.dll', NULL, NULL);"
                + "INSERT INTO TB_POSITIONFINDER_STEP VALUES (3, 2, 'North', NULL, 2, 'Renritor.Web.Site.Tests', NULL, NULL);"
                + "INSERT INTO TB_POSITIONFINDER_STEP VALUES (3, 3, NULL, NULL, 2, 'CoordinatePlugIn', NULL, NULL);");
            Browser browser = new Browser(site.BaseUrl);
            LoginTests.OpenWorkspace(browser);

            string page = PositionFinderTests.ChooseEntry(browser, "3");
            Assert.Contains(">East:</span>", page);
            Assert.Contains(">North:</span>", page);
            string found = browser.Post("TBWebPositionFinder.aspx", page, new Dictionary<string, string>
            {
                { PositionFinderTests.Field(page, "Input1"), "1050" }, { PositionFinderTests.Field(page, "Input2"), "2000" },
                { PositionFinderTests.Field(page, "butFind"), "WebCtrlPositionFinderFlatFind" }
            });
            Assert.Contains(">WebCtrlPositionFinderFlatFound</span>", found);
            string nothing = browser.Post("TBWebPositionFinder.aspx", found, new Dictionary<string, string>
            {
                { PositionFinderTests.Field(page, "Input1"), "" }, { PositionFinderTests.Field(page, "butFind"), "WebCtrlPositionFinderFlatFind" }
            });
            Assert.Contains(">WebCtrlPositionFinderFlatNothingFound</span>", nothing);
        }
    }

    /// <summary>A search plug-in for the test's entry: the point of the two coordinates given, none when one is empty.</summary>
    public class CoordinatePlugIn : Renritor.FeatureSearch.IPlugIn
    {
        public Renritor.Graphic.Geometry GetGeometry(string[] parameters)
        {
            if (string.IsNullOrEmpty(parameters[0]) || string.IsNullOrEmpty(parameters[1]))
                return null;
            return new Renritor.Graphic.Point(double.Parse(parameters[0], System.Globalization.CultureInfo.InvariantCulture),
                double.Parse(parameters[1], System.Globalization.CultureInfo.InvariantCulture));
        }
    }
}
