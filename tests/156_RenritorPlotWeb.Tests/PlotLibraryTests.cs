using System;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Renritor.Data;
using Renritor.Data.Provider;
using Renritor.Data.Sys;
using Renritor.Forms;
using Renritor.Forms.WebClient;
using Renritor.Graphic;
using Renritor.Plot.Data;
using Renritor.Plot.Data.Model;
using Renritor.Plot.Web.Application;
using Renritor.TestSupport;
using static Renritor.TestSupport.FormScript;
using Renritor.Web.App;
using Xunit;

namespace Renritor.Plot.Web.Tests
{
    public class PlotLibraryTests : IDisposable
    {
        private AppDomain domain;
        private IClient client;
        private SysConnection system;

        public void Dispose()
        {
            if (client != null)
                client.WebLogOut();
            if (domain != null)
                AppDomain.Unload(domain);
            if (system != null)
                system.Dispose();
        }

        /// <summary>
        /// A session's web client as 158's Client makes it: in a domain of its own over the built site's bin
        /// (out/web/bin, the map server web tier's webconfig.ini above the site), started as the web product.
        /// </summary>
        private string SignIn()
        {
            string bin = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "out", "web", "bin")) + Path.DirectorySeparatorChar;
            domain = AppDomain.CreateDomain("plot session", null, new AppDomainSetup { ApplicationBase = bin });
            ((AppDomainStarter)domain.CreateInstanceFromAndUnwrap(bin + "Renritor.Web.App.dll", typeof(AppDomainStarter).FullName)).Init();
            client = (IClient)domain.CreateInstanceFromAndUnwrap(bin + "Renritor.Forms.dll", typeof(WebApp).FullName);
            string database = FormScript.SampleDatabase("plot-flyin");
            Assert.Equal(string.Empty, client.WebLogin("sid", new ConnectionIdentifier.SQLite(database), "guest", "guest", "", "127.0.0.1", null, "test", "", "", false, false));
            // The workspace opens as Redlining.aspx has it opened: through 158's opener, waited for.
            WorkspaceOpener opener = (WorkspaceOpener)client.WebCreateInstance(bin + "Renritor.Web.App.dll", typeof(WorkspaceOpener).FullName);
            opener.OpenWorkspace("Wastewater");
            for (int i = 0; i < 300 && !opener.IsWorkspaceReady; i++)
                System.Threading.Thread.Sleep(100);
            Assert.True(opener.IsWorkspaceReady);
            return database;
        }

        /// <summary>The plot fly-in for one request, as page 083 has the client show it: posted values in, its page out.</summary>
        private string Request(params string[] form)
        {
            client.WebClearPageData();
            client.WebSetPageSession("ExclusiveDocumentFlyInFullName", typeof(PlotFlyIn).FullName);
            for (int i = 0; i + 1 < form.Length; i += 2)
                client.WebSetPageForm(form[i], form[i + 1]);
            client.WebExecute();
            return client.WebGetPageResponse();
        }

        [Fact]
        public void TheFlyInMakesAPlotFromTheChosenTemplateOnceItsMapIsCaptured()
        {
            string database = SignIn();
            string page = Request();
            Assert.Contains(">Plot library</a>", page);
            Assert.Contains(">Network plans</a>", page);
            Assert.DoesNotContain(">A4 landscape</a>", page);
            // A group's items are loaded when it is expanded.
            page = Request("EventGuid", Event(page, "GUID,&quot;Expand&quot;[^\\n]*?>Templates</a>"), "EventValue", "Expand");
            page = Request("EventGuid", Event(page, "GUID,&quot;Click&quot;[^\\n]*?>A4 landscape</a>"), "EventValue", "Click");

            // With the template chosen, the new plot form takes it; its one map is not captured yet.
            page = Request("EventGuid", Event(page, "class='ToolStripButton'[^\\n]*?GUID[^\\n]*?>Create New Plot</a>"), "EventValue", "");
            Assert.Contains(@"value='Plot library\Templates\A4 landscape'", page);
            Assert.Contains("Not Captured", page);
            // Without a name and a captured map it stays open and says what is wrong.
            string create = Event(page, "value='Create'[^\\n]*?GUID");
            page = Request("EventGuid", create, "EventValue", "");
            Assert.Contains("The specified plot name contains invalid characters", page);
            Assert.Contains("You did not capture the map", page);

            // The map's capture: a scale that is none is refused, then the point, rotation and scale are taken.
            page = Request("EventGuid", Event(page, "class='ToolStripButton'[^\\n]*?GUID[^\\n]*?CaptureMap.gif"), "EventValue", "");
            string[] boxes = TextBoxes(page);
            string capture = Event(page, "value='Capture Map'[^\\n]*?GUID");
            int n = boxes.Length;
            page = Request("EventGuid", capture, "EventValue", "", boxes[n - 4], "1000", boxes[n - 3], "2000", boxes[n - 2], "0", boxes[n - 1], "0");
            Assert.Contains("The specified scale is invalid", page);
            // The scale chosen from the connection's scales: rows whose denominator is no number (kept as text) are left out.
            FormScript.Execute(database, "INSERT INTO PLT_SCALE_DEF VALUES (4, '1:blank', 1, ''), (5, '1:412,30', 1, '412,30')");
            page = Request("EventGuid", Event(page, "value='...'[^\\n]*?GUID"), "EventValue", "");
            string chooser = page.Substring(page.IndexOf(">Select scale <"));
            Assert.Equal(new[] { "1:250", "1:500", "1:1000" }, Regex.Matches(chooser, "<option value='([^']*)'").Cast<Match>().Select(m => m.Groups[1].Value).ToArray());
            page = Request("EventGuid", Regex.Match(chooser, "<select name='([0-9a-f-]+)'").Groups[1].Value, "EventValue", "1:500");
            page = Request("EventGuid", Event(page, "value='Select'[^\\n]*?GUID"), "EventValue", "");
            page = Request("EventGuid", capture, "EventValue", "", boxes[n - 4], "1000", boxes[n - 3], "2000", boxes[n - 2], "0");
            Assert.Contains(">Captured<", page);

            // Created, the plot stands in the library (the template's place is the root) and its preview opens.
            page = Request("EventGuid", create, "EventValue", "", TextBoxes(page)[0], "Pump station");
            Assert.Contains(">Pump station</a>", page);
            Assert.Contains("<div class='DocumentFormCaption'>Plot preview", page);
            system = new SysConnection(new ConnectionIdentifier.SQLite(database));
            IPlot made = PlotConnectionFactory.Instance.CreateConnection(new TBConnection(system)).Library.Root.Children.OfType<IPlot>().Single(p => p.Name == "Pump station");
            Assert.Equal(500, made.GetMap(0).PlotMapScale.Denominator);
        }

        private IPlotConnection Plots()
        {
            system = new SysConnection(new ConnectionIdentifier.SQLite(FormScript.SampleDatabase("plot-library")));
            return PlotConnectionFactory.Instance.CreateConnection(new TBConnection(system));
        }

        [Fact]
        public void ATemplateMakesAPlotInAPlotGroupOnceUnderEachName()
        {
            IPlotConnection plots = Plots();
            IPlotGroup root = plots.Library.Root;
            IPlotTemplateGroup templates = root.Children.OfType<IPlotTemplateGroup>().Single();
            IPlotGroup plans = root.Children.OfType<IPlotGroup>().Single();
            Assert.Equal("Network plans", plans.Name);
            IPlotTemplate template = templates.Children.OfType<IPlotTemplate>().Single();
            Assert.Same(templates, template.Parent is IPlotTemplateGroup ? templates : null);

            IPlot plot = template.Instantiate("Pump station", plans);
            Assert.Equal("Pump station", plot.Name);
            Assert.Equal(template.Feature.FID, plot.PlotTemplate.Feature.FID);
            Assert.Equal(plans.Feature.FID, ((IPlotLibraryItem)plot.Parent).Feature.FID);
            Assert.True(plans.ContainsPlotBase("pump STATION"));
            IPlotMap map = plot.GetMap(0);
            Assert.NotEqual(template.MainMap.Feature.FID, map.Feature.FID);
            Assert.False(map.IsCaptureDefined(CaptureDefinitions.Print));

            // A name the group holds or no name is refused; nothing is added.
            Assert.Throws<ArgumentException>(() => template.Instantiate("Pump station", plans));
            Assert.Throws<ArgumentException>(() => template.Instantiate(" ", plans));
            Assert.Equal(2, plans.Children.Count);

            // Capturing the map's world point, orientation and scale makes it printable.
            map.ResetCapture(new Point(1000, 2000), 0.5, new Scale(250));
            plot.Refresh();
            map = plot.GetMap(0);
            Assert.True(map.IsCaptureDefined(CaptureDefinitions.Print));
            Assert.Equal(250, map.PlotMapScale.Denominator);
        }

        [Fact]
        public void ACaptureNeedsAValidScaleAndTurnsItsOrientationIntoOneTurn()
        {
            IPlotConnection plots = Plots();
            Assert.Equal(new[] { "1:250", "1:500", "1:1000" }, plots.ScaleDefinitions.Select(s => s.Identifier).ToArray());
            Assert.True(plots.ScaleDefinitions.All(s => s.Scale.IsNumeratorValid && s.Scale.IsDenominatorValid));
            Assert.False(new Scale(0, 500).IsNumeratorValid);
            Assert.False(new Scale(double.PositiveInfinity).IsDenominatorValid);
            Assert.Equal(250, new Scale(2, 500).NormalizedDenominator);

            IPlotMap captured = ((PlotConnection)plots).GetPlot(201).MainMap;
            PlotCaptureInfo info = new PlotCaptureInfo(captured);
            Assert.True(info.IsValid);
            info.Capture.WorldOrientation = -Math.PI / 2;
            Assert.Equal(3 * Math.PI / 2, info.NormalizedCapture.WorldOrientation, 9);
            Assert.Equal(new Point(990, 1990).X, info.NormalizedCapture.WorldInsertion.X);
            // A world point at national-grid coordinates is captured from the place its row holds.
            captured.ResetCapture(new Point(3512345.37, 5401234.63), 0, new Scale(500));
            Assert.Equal(5401234.63, new PlotCaptureInfo(((PlotConnection)plots).GetPlot(201).MainMap).NormalizedCapture.WorldInsertion.Y);
            // The template's map has no scale: its capture cannot be placed until one is chosen.
            Assert.False(new PlotCaptureInfo(((PlotConnection)plots).GetPlot(200).MainMap).IsValid);
        }
    }
}
