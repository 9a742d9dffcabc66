/*
 * Runs the host with a scripted TextReader as its command input. The first ReadLine opens a
 * GwsInterface on the active drawing, records the fids of every regeneration event, gets a
 * modification service for a SQLite connection and then runs the test's setup, so all asserts run
 * inside the host. Entities reads model space in a transaction, Shape fills a line from x,y pairs,
 * and NewFeature makes features whose class has a TBConnection given null. The tests check that
 * edits reuse entities while the shape's parts still match and redraw them otherwise, that
 * rotation follows the connection's azimuth unit, and that selecting a ring highlights the
 * polygon's other rings.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Renritor.Data;
using Renritor.Data.Provider;
using Renritor.Data.UnitSupport;
using Renritor.Graphic;
using Renritor.Map.Gws;
using Xunit;

namespace Renritor.Map.Tests
{
    /// <summary>The map service in a drawing of the CAD stand-in: feature edits written into entities, feature info, highlighting.</summary>
    public class GwsTests
    {
        /// <summary>Input whose first read prepares the drawing the host has just made, then gives the lines.</summary>
        private sealed class Script : TextReader
        {
            /// <summary>
            /// A function rather than a string, so the input can contain values that setup
            /// computes, such as entity handles.
            /// </summary>
            private readonly Func<string> text;
            private Action setup;
            private StringReader lines;

            public Script(Func<string> text, Action setup) { this.text = text; this.setup = setup; }

            public override string ReadLine()
            {
                // Setup runs only on the first read; clearing it afterwards makes later reads just
                // return lines.
                if (setup != null)
                {
                    setup();
                    setup = null;
                    // text() is evaluated only after setup, so handles that setup writes into
                    // captured variables end up in the input.
                    lines = new StringReader(text());
                }
                // Returns null once the text runs out, which ends the host's input.
                return lines.ReadLine();
            }
        }

        private GwsInterface gws;
        private GwsModificationService service;
        /// <summary>
        /// Collects the fids of every GwsRegeneratingFeatures event over the whole run, including
        /// earlier updates.
        /// </summary>
        private readonly List<long> regenerated = new List<long>();

        private string Run(string input, Action setup)
        {
            return Run(() => input, setup);
        }

        private string Run(Func<string> input, Action setup)
        {
            StringWriter output = new StringWriter();
            // The host writes its messages to output; the highlight test searches this text.
            CadHost.Host.Run(new string[0], new Script(input, () =>
            {
                gws = new GwsInterface(Application.DocumentManager.MdiActiveDocument.Database, false);
                gws.GwsRegeneratingFeatures += (sender, e) => regenerated.AddRange(e.Fids);
                service = gws.GetModificationService(gws.GetDataStoreConnection(new ConnectionIdentifier.SQLite("renritor.db")));
                setup();
            }), output);
            return output.ToString();
        }

        private List<Entity> Entities()
        {
            // Every call opens a new transaction, so each result reflects the edits made up to
            // that point.
            Database database = gws.Database;
            using (Transaction transaction = database.TransactionManager.StartTransaction())
            {
                BlockTable table = (BlockTable)transaction.GetObject(database.BlockTableId, OpenMode.ForRead);
                BlockTableRecord model = (BlockTableRecord)transaction.GetObject(table[BlockTableRecord.ModelSpace], OpenMode.ForRead);
                // ToList is needed because the entities come from the transaction: they must be
                // read before the transaction is disposed. The list keeps model space order, and
                // the tests rely on index 0 being the outer ring.
                return model.Cast<ObjectId>().Select(id => (Entity)transaction.GetObject(id, OpenMode.ForRead)).ToList();
            }
        }

        private static T Shape<T>(T line, params double[] xy) where T : LineString
        {
            // Takes the values as x,y pairs; an odd count would make xy[i + 1] go out of range.
            for (int i = 0; i < xy.Length; i += 2)
                line.Add(new LinePoint(xy[i], xy[i + 1]));
            return line;
        }

        private static Feature NewFeature(string name, FeatureClassType type, long fid)
        {
            return new Feature(new FeatureClass(new TBConnection(null), name, type), fid);
        }

        [Fact]
        public void LineEditsGoIntoThePolylineAndChangedPartsAreDrawnAnew()
        {
            Run("", () =>
            {
                Feature pipe = NewFeature("WW_PIPE", FeatureClassType.Line, 7);
                // A pipe of two points, which is drawn as a single polyline.
                service.UpdateFeature(pipe, Shape(new LineString(), 0, 0, 10, 0));
                Polyline drawn = (Polyline)Entities().Single();
                GwsFeatureInfo info = gws.GetFeatureInfo(drawn.ObjectId);
                Assert.Equal(7, info.RenritorInfo.Fid);
                Assert.Equal("WW_PIPE", info.RenritorInfo.FeatureClassName);
                // Asking twice for the same SQLite identifier must give the very same connection
                // object.
                Assert.Same(gws.GetDataStoreConnection(new ConnectionIdentifier.SQLite("renritor.db")), info.RenritorInfo.DataStoreConnection);
                Assert.Equal(2, ((LineString)info.AutoCadInfo.Geometry).Count);

                service.UpdateFeature(pipe, Shape(new LineString(), 0, 0, 5, 5, 10, 0));
                Polyline moved = (Polyline)Entities().Single();
                // One line replaced by one line keeps the same polyline, even though it now has
                // three vertices.
                Assert.Equal(drawn.Handle, moved.Handle);
                Assert.Equal(3, moved.NumberOfVertices);

                MultiLineString parts = new MultiLineString();
                parts.Add(Shape(new LineString(), 0, 0, 1, 1));
                parts.Add(Shape(new LineString(), 2, 2, 3, 3));
                // A two-part shape doesn't fit one polyline, so the old entity is removed and two
                // new ones are drawn. At this point the event list holds fid 7 twice, counting
                // every update so far.
                service.UpdateFeature(pipe, parts);
                Assert.Equal(2, Entities().Count);
                Assert.DoesNotContain(Entities(), e => e.Handle.Equals(drawn.Handle));
                Assert.Equal(new long[] { 7, 7 }, regenerated);

                // Deleting by class and fid removes every entity drawn for that feature.
                service.DeleteFeature(pipe.FeatureClass, 7);
                Assert.Empty(Entities());
            });
        }

        [Fact]
        public void APolygonKeepsItsRingsWhileItsHolesMatchAndIsDrawnAnewWhenThey()
        {
            Run("", () =>
            {
                Feature basin = NewFeature("WW_BASIN", FeatureClassType.Polygon, 3);
                Polygon withHole = Shape(new Polygon(), 0, 0, 10, 0, 10, 10, 0, 10, 0, 0);
                withHole.Holes.Add(Shape(new Polygon(), 4, 4, 6, 4, 6, 6, 4, 4));
                service.UpdateFeature(basin, withHole);
                List<Entity> rings = Entities();
                // One polyline for each ring: the outer ring and the hole.
                Assert.Equal(2, rings.Count);

                Polygon moved = Shape(new Polygon(), 1, 0, 11, 0, 11, 10, 1, 10, 1, 0);
                moved.Holes.Add(Shape(new Polygon(), 5, 4, 7, 4, 7, 6, 5, 4));
                // The outer ring and one hole still match the drawn rings, so the handles stay the
                // same while the vertices move; the outer ring's vertex 1 is now at x 11.
                service.UpdateFeature(basin, moved);
                Assert.Equal(rings.Select(e => e.Handle), Entities().Select(e => e.Handle));
                Assert.Equal(11, ((Polyline)Entities()[0]).GetPoint2dAt(1).X);

                // Without a hole the ring count no longer matches, so both old entities go and a
                // single new one is drawn.
                service.UpdateFeature(basin, Shape(new Polygon(), 0, 0, 10, 0, 10, 10, 0, 0));
                Assert.DoesNotContain(Entities(), e => rings.Any(r => r.Handle.Equals(e.Handle)));
                Assert.Single(Entities());
            });
        }

        [Fact]
        public void PointsAndLabelsTakeTheirOrientationInTheConnectionsUnitAndTheLabelText()
        {
            Run("", () =>
            {
                Feature manhole = NewFeature("WW_MANHOLE", FeatureClassType.Point, 1);
                // The 100 is read in the unit the connection has when the update runs.
                manhole.Attributes.Add(new Renritor.Data.Attribute("ORIENTATION", 100.0));
                service.UpdateFeature(manhole, new Renritor.Graphic.Point(1000, 2000));
                BlockReference symbol = (BlockReference)Entities().Single();
                Assert.Equal(1000, symbol.Position.X);
                Assert.Equal(0, symbol.Rotation, 9);

                manhole.FeatureClass.Connection.SetUnit(MeasuringUnitType.Azimuth, MeasuringUnit.Degree);
                service.UpdateFeature(manhole, new Renritor.Graphic.Point(1010, 2000));
                // In degrees the expected rotation is π/2 minus the azimuth in radians: 1.5708 −
                // 1.7453 ≈ −0.1745.
                Assert.Equal(Math.PI / 2 - Math.PI * 100 / 180, ((BlockReference)Entities().Single()).Rotation, 9);

                Feature label = NewFeature("WW_LABEL", FeatureClassType.Label, 2);
                label.Attributes.Add(new Renritor.Data.Attribute("LABEL_TEXT", "MH-001"));
                label.Attributes.Add(new Renritor.Data.Attribute("ORIENTATION", 0.0));
                service.UpdateFeature(label, new Renritor.Graphic.Point(1000, 2005));
                MText text = Entities().OfType<MText>().Single();
                Assert.Equal("MH-001", text.Contents);
                // An orientation of 0 gives a rotation of π/2 under the same formula.
                Assert.Equal(Math.PI / 2, text.Rotation, 9);
                GwsAutoCadFeatureInfo info = gws.GetFeatureInfo(text.ObjectId).AutoCadInfo;
                Assert.Equal("MH-001", info.GetAttribute("LABEL_TEXT").DataValue);
                // An attribute the label never set comes back as null, not empty.
                Assert.Null(info.GetAttribute("HORIZONTAL_ALIGNMENT"));

                // Line geometry for a point feature throws, and the symbol keeps its last position
                // at x 1010.
                Assert.Throws<ArgumentException>(() => service.UpdateFeature(manhole, Shape(new LineString(), 0, 0, 1, 1)));
                Assert.Equal(1010, Entities().OfType<BlockReference>().Single().Position.X);
            });
        }

        [Fact]
        public void SelectingARingHighlightsTheFeaturesOtherRingsUntilTheSelectionChanges()
        {
            string outer = null, hole = null;
            // The input is PICKFIRST, the outer ring's handle, PICKFIRST and an empty line. It is
            // built lazily, so outer already holds the handle that setup stored.
            string output = Run(() => "PICKFIRST\n" + outer + "\nPICKFIRST\n\n", () =>
            {
                Polygon withHole = Shape(new Polygon(), 0, 0, 10, 0, 10, 10, 0, 0);
                withHole.Holes.Add(Shape(new Polygon(), 4, 2, 6, 2, 6, 4, 4, 2));
                service.UpdateFeature(NewFeature("WW_BASIN", FeatureClassType.Polygon, 3), withHole);
                outer = Entities()[0].Handle.ToString();
                hole = Entities()[1].Handle.ToString();
            });
            // Picking the outer ring highlights the hole but not the outer ring itself, and the
            // later change unhighlights the hole.
            Assert.Contains("Highlighted " + hole, output);
            Assert.DoesNotContain("Highlighted " + outer, output);
            Assert.Contains("Unhighlighted " + hole, output);
        }
    }
}
