/*
 * Tests the connector's plotter and paper lookup with NoPlotTables, a connection whose members
 * return only null, false or nothing, so that only the plot devices are queried. GetPlotter
 * returns the same object for repeated calls unless refresh is asked for; a refresh gives a new
 * object that still compares equal. Papers are found by size or by canonical name.
 */
using Renritor.Data;
using Renritor.Data.UnitSupport;
using Renritor.Plot.Data;
using Xunit;

namespace Renritor.Plot.Api.Tests
{
    // The plotters of the CAD program's plot devices and their paper lists, through the plot connection's
    // connector (PltAutoCadConnector, PltPlotter, PltPaper).
    public partial class PlotApiTests
    {
        /// <summary>
        /// Every member returns null, false or nothing, and Valid is false.
        /// </summary>
        private sealed class NoPlotTables : IPlotConnection
        {
            public TBConnection Connection { get { return null; } }

            public void GetDefaultLengthUnit(ref MeasuringUnit lengthUnit, ref bool measuringUnitComplying, ref bool isPhysical) { }

            public Renritor.Forms.Document Document { get { return null; } }

            public IPlotLibrary Library { get { return null; } }

            public System.Collections.Generic.ICollection<IPlotScaleDef> ScaleDefinitions { get { return null; } }

            public bool Valid { get { return false; } }

            public IPlotDisplayModelInfo CreatePlotDisplayModelInfoInstance() { return null; }
        }

        [Fact]
        public void PlotterOfADeviceListsItsPapersOthersAreNone()
        {
            InHost(() =>
            {
                PltAutoCadConnector connector = PltAutoCadConnector.GetCurrent(new NoPlotTables());
                PltPlotter pdf = connector.GetPlotter("DWG To PDF.pc3", false);
                // A second call without refresh returns the very same plotter object.
                Assert.Same(pdf, connector.GetPlotter("DWG To PDF.pc3", false));
                // A device name that is not known gives null rather than an exception.
                Assert.Null(connector.GetPlotter("Plotter-X.pc3", false));
                Assert.True(pdf.SupportsPlotToFile);
                Assert.Equal(3, pdf.Papers.Count);
                // Found by its size, 297 x 420; the canonical name uses underscores where the
                // local name has spaces.
                PltPaper a3 = pdf.GetPaper(297, 420, 0.5);
                Assert.Equal("ISO_full_bleed_A3_(297.00_x_420.00_MM)", a3.PaperName);
                Assert.Equal("ISO full bleed A3 (297.00 x 420.00 MM)", a3.LocalPapername);
                Assert.Same(a3, pdf.GetPaper(a3.PaperName));
                // No paper matches 500 x 500, so the result is null.
                Assert.Null(pdf.GetPaper(500, 500, 1));
                PltPlotter refreshed = connector.GetPlotter("DWG To PDF.pc3", true);
                // A paper of the list shows its local name before its size is read.
                Assert.Equal("ISO full bleed A4 (210.00 x 297.00 MM)", refreshed.GetPaper("ISO_full_bleed_A4_(210.00_x_297.00_MM)").LocalPapername);
                // A refresh builds a new plotter object that still compares equal to the cached
                // one.
                Assert.NotSame(pdf, refreshed);
                Assert.Equal(pdf, refreshed);
            });
        }
    }
}
