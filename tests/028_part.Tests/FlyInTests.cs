/*
 * Tests of the fly-in pages and the AutoComplete web method, each driving the site with a Browser
 * against the shared Site fixture. Pages that need a signed-in user are reached through the
 * LoginTests.OpenWorkspace or MapPageTests.OpenMap helpers. The plot test walks the plot library
 * tree by posting event GUIDs that it reads from each answered page, so every post depends on the
 * page the previous post returned. It then fetches the plot's PNG preview and checks pixels placed
 * by sheet millimetres.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using Mono.Data.Sqlite;
using System.Text.RegularExpressions;
using Xunit;
using static Renritor.TestSupport.FormScript;

namespace Renritor.Web.Site.Tests
{
    /// <summary>The fly-in pages (047, 097, 106), each showing its fly-in alone for the open workspace, and 028's AutoComplete web method.</summary>
    public class FlyInTests : IClassFixture<Site>
    {
        /// <summary>
        /// The class fixture shared by every test here, giving the site's BaseUrl and OutFolder.
        /// </summary>
        private readonly Site site;

        public FlyInTests(Site site)
        {
            this.site = site;
        }

        [Fact]
        public void FlyInPagesShowTheirFlyInForTheOpenWorkspace()
        {
            Browser browser = new Browser(site.BaseUrl);
            // Before any sign-in, the page answers only ExecuteNotLogIn instead of markup.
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
            // The page is the failure message, so a missed match shows the markup that was
            // searched.
            Assert.True(root.Success, page);
            // Posts the node's GUID back the way its WebFormsEvent link would, with Click as the
            // event value.
            page = browser.PostBody("PlotLibraryExplorerInner.aspx", "EventGuid=" + root.Groups[1].Value + "&EventValue=Click");
            Assert.Contains("class='Selected' onclick='return WebFormsEvent(&quot;" + root.Groups[1].Value + "&quot;", page);
        }

        [Fact]
        public void PlotFlyInCapturesTheTemplatesMapMakesThePlotAndItsPngPreview()
        {
            Browser browser = new Browser(site.BaseUrl);
            MapPageTests.OpenMap(browser);
            // The template's map drawn on green, so the preview shows where the template puts it.
            using (SqliteConnection connection = new SqliteConnection("Data Source=" + Path.Combine(site.OutFolder, Site.Service + ".db")))
            using (SqliteCommand command = new SqliteCommand("UPDATE PLT_PLOT_MAP SET BACKGROUND_COLOR = '#00FF00' WHERE ID = 300", connection))
            {
                connection.Open();
                command.ExecuteNonQuery();
            }
            // Turns a flat name/value array into a form body, pairing form[2i] with form[2i+1] and
            // escaping each. For example, {"EventGuid","g","EventValue","Expand"} gives
            // "EventGuid=g&EventValue=Expand". An odd-length array loses its last element, because
            // form.Length / 2 truncates.
            Func<string[], string> post = form => browser.PostBody("PlotLibraryExplorerInner.aspx",
                string.Join("&", Enumerable.Range(0, form.Length / 2).Select(i => Uri.EscapeDataString(form[2 * i]) + "=" + Uri.EscapeDataString(form[2 * i + 1]))));
            string page = browser.Get("PlotLibraryExplorerInner.aspx");
            // The Templates node must be expanded before its A4 landscape child appears in the
            // page that the next step searches.
            page = post(new[] { "EventGuid", Event(page, "GUID,&quot;Expand&quot;[^\\n]*?>Templates</a>"), "EventValue", "Expand" });
            page = post(new[] { "EventGuid", Event(page, "GUID,&quot;Click&quot;[^\\n]*?>A4 landscape</a>"), "EventValue", "Click" });
            page = post(new[] { "EventGuid", Event(page, "class='ToolStripButton'[^\\n]*?GUID[^\\n]*?>Create New Plot</a>"), "EventValue", "" });
            Assert.Contains("Not Captured", page);
            // The Create button's GUID is read from this page and is posted only after the map has
            // been captured.
            string create = Event(page, "value='Create'[^\\n]*?GUID");
            // The capture form over the session's map: the point, rotation and scale typed.
            page = post(new[] { "EventGuid", Event(page, "class='ToolStripButton'[^\\n]*?GUID[^\\n]*?CaptureMap.gif"), "EventValue", "" });
            string[] boxes = TextBoxes(page);
            // The last four text boxes are filled by position: n-4 gets 1000, n-3 gets 2000, n-2
            // gets 0 and n-1 gets 250. This holds only while the capture form keeps them last and
            // in that order.
            int n = boxes.Length;
            page = post(new[] { "EventGuid", Event(page, "value='Capture Map'[^\\n]*?GUID"), "EventValue", "", boxes[n - 4], "1000", boxes[n - 3], "2000", boxes[n - 2], "0", boxes[n - 1], "250" });
            Assert.Contains(">Captured<", page);
            // The first text box of the answered page holds the new plot's name.
            page = post(new[] { "EventGuid", create, "EventValue", "", TextBoxes(page)[0], "Pump station" });
            Assert.Contains(">Pump station</a>", page);
            Assert.Contains("<div class='DocumentFormCaption'>Plot preview", page);
            // The preview's picture: the plot's maps rendered from the session's runtime maps.
            string contentType;
            // The preview's GUID is taken from its BinaryStream link, and GetBytes reports the
            // answer's content type through its out parameter.
            byte[] png = browser.GetBytes("PlotLibraryExplorerInner.aspx?Target=BinaryStream&EventGuid=" + Regex.Match(page, "Target=BinaryStream&EventGuid=([0-9a-f-]+)").Groups[1].Value, out contentType);
            Assert.Equal("image/png", contentType);
            using (Bitmap picture = new Bitmap(new MemoryStream(png)))
            {
                // The A4 landscape sheet (297 x 210 mm) with the map in its frame 10 mm within the edges.
                Assert.Equal(297.0 / 210, (double)picture.Width / picture.Height, 2);
                // Maps sheet millimetres, with the origin at the bottom left and y pointing up, to
                // a pixel, flipping y because image rows count downward. On a 2970 x 2100 pixel
                // image, at(12, 12) reads pixel (120, 1980).
                Func<double, double, Color> at = (x, y) => picture.GetPixel((int)(x / 297 * picture.Width), (int)((210 - y) / 210 * picture.Height));
                // The centre and points 2 mm inside the frame's corners (12,12 and 285,198 against
                // a frame from 10 to 287 and 10 to 200) are map. Points 2 mm outside the frame (x
                // 8, y 202) are white sheet.
                Assert.Equal(Color.Lime.ToArgb(), at(148, 105).ToArgb());
                Assert.Equal(Color.Lime.ToArgb(), at(12, 12).ToArgb());
                Assert.Equal(Color.Lime.ToArgb(), at(285, 198).ToArgb());
                Assert.Equal(Color.White.ToArgb(), at(8, 105).ToArgb());
                Assert.Equal(Color.White.ToArgb(), at(148, 202).ToArgb());
            }
        }

        [Fact]
        public void AutoCompleteAnswersNothingWithoutThePositionFinderStatements()
        {
            Browser browser = new Browser(site.BaseUrl);
            // Posts the method's form parameters. The answer is the serialized XML array of
            // results.
            string answer = browser.PostBody("AutoComplete.asmx/GetAutoCompleteResult", "prefix=M&fieldNumber=1");
            Assert.Contains("<ArrayOfAnyType", answer);
            // The array element is present but holds no entries.
            Assert.DoesNotContain("<anyType", answer);
        }
    }
}
