/*
 * Checks the detailed-geometry report's data extraction against a drawing built by a CadHost
 * script, reaching the extractor by reflection from its own assembly. Extract builds the drawing
 * and wraps the working database for the civil interop. It then calls ExtractData on the first
 * alignment's first profile and returns the resulting rows keyed by station. Row flattens one
 * row's fields, so a test can compare a whole row as one string.
 */
using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Reflection;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Xunit;

namespace Report.Tests
{
    // The extractor has no entry point of its own (a report launcher calls it): the drawing is made
    // through CadHost (axis.txt: alignment Axis 0,0 - 100,0 - 100,100 and its profile Design with
    // PVIs 0/10, 100/20, 200/15), then ExtractData is called as a report would call it.
    public class ExtractDataTests
    {
        private static readonly string Folder = Path.GetDirectoryName(typeof(ExtractDataTests).Assembly.Location);
        private static readonly Type Extractor = Assembly.LoadFrom(Path.Combine(Folder, "Report.DetailedGeometry.dll")).GetType("Report.DetailedGeometry_ExtractData");

        private static IDictionary Extract(double start, double end, double increment)
        {
            CadHost.Host.Run(new string[0], new StringReader(File.ReadAllText(Path.Combine(Folder, "samples", "axis.txt"))), new StringWriter());
            AeccDatabase database = new AeccDatabase();
            database.Init(HostApplicationServices.WorkingDatabase.QuadatorDatabase);
            AeccProfile profile = database.AlignmentsSiteless[0].Profiles[0];
            // ExtractData must return true, and its rows are then read from the static
            // DataDictionary, not from the return value.
            Assert.True((bool)Extractor.GetMethod("ExtractData").Invoke(null, new object[] { profile, start, end, increment }));
            return (IDictionary)Extractor.GetProperty("DataDictionary").GetValue(null);
        }

        private static string Row(object data)
        {
            // Reads the fields by reflection in this fixed order and joins them with |.
            return string.Join("|", new[] { "PointIndex", "Station", "Easting", "Northing", "Elevation", "Distance", "Direction", "Reference", "Radius" }
                .Select(f => Convert.ToString(data.GetType().GetField(f).GetValue(data))));
        }

        [Fact]
        public void RowsAtIncrementsGeometryPointsAndPVIs()
        {
            // Stations 0 to 200 in steps of 50 give five rows; at 50 the elevation is halfway from
            // 10 to 20, so 15.
            IDictionary rows = Extract(0, 200, 50);
            Assert.Equal(new[] { 0.0, 50, 100, 150, 200 }, rows.Keys.Cast<double>());
            Assert.Equal("1|0+00.000|0.000'|0.000'|10.000'|0.000'|90°00'00.00\"|Begin of Alignment, VPI|Infinity", Row(rows[0.0]));
            Assert.Equal("2|0+50.000|50.000'|0.000'|15.000'|50.000'|90°00'00.00\"|&nbsp;|Infinity", Row(rows[50.0]));
            Assert.Equal("3|1+00.000|100.000'|0.000'|20.000'|100.000'|0°00'00.00\"|Line - Line, VPI|Infinity", Row(rows[100.0]));
        }

        [Fact]
        public void DistanceCountsFromTheStartStationAndPVIsOutsideTheRangeAreLeftOut()
        {
            // At 120 the point lies 20 past the corner at 100,0, so at 100,20. The grade from 20
            // at 100 to 15 at 200 is -0.05, giving 19. Distance starts at 0 here and reaches 80 at
            // 200, and the PVI at 100 falls outside the range.
            IDictionary rows = Extract(120, 200, 40);
            Assert.Equal(new[] { 120.0, 160, 200 }, rows.Keys.Cast<double>());
            Assert.Equal("1|1+20.000|100.000'|20.000'|19.000'|0.000'|0°00'00.00\"|&nbsp;|Infinity", Row(rows[120.0]));
            // PointIndex counts 1 to 3 over the three rows of this range.
            Assert.Equal("3|2+00.000|100.000'|100.000'|15.000'|80.000'|0°00'00.00\"|End of Alignment, VPI|Infinity", Row(rows[200.0]));
        }
    }
}
