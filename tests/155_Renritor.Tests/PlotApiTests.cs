/*
 * Each test runs its job inside a drawing session started by CadHost.Host.Run. InHost hands the
 * host a Script reader whose first ReadLine runs the job. An exception thrown by the job is caught
 * there, kept in a local and rethrown as an xUnit failure once Run returns, so a failing assertion
 * inside the host still fails the test. AddLine commits a line to model space in its own
 * transaction. The extended-data tests then open that line in later transactions, write plot
 * values with PltXDataWriter and read them back with PltXDataReader.
 */
using System;
using System.IO;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Renritor.Plot.Api;
using Xunit;

namespace Renritor.Plot.Api.Tests
{
    /// <summary>The plot API's jobs in a drawing of the CAD stand-in: the plot's extended data, the progress window.</summary>
    public partial class PlotApiTests
    {
        /// <summary>Input whose first read runs the job in the drawing the host has just made.</summary>
        private sealed class Script : TextReader
        {
            /// <summary>
            /// Cleared before it runs, so a later ReadLine, including one made while the job itself
            /// runs, cannot start the job again.
            /// </summary>
            private Action job;

            public Script(Action job) { this.job = job; }

            public override string ReadLine()
            {
                if (job != null)
                {
                    Action run = job;
                    job = null;
                    run();
                }
                // Every read ends with null, the TextReader end-of-input value.
                return null;
            }
        }

        /// <summary>Runs the job in the host's drawing; gives what the host wrote.</summary>
        private static string InHost(Action job)
        {
            // Assigned inside the lambda and checked after Run returns, so the failure is rethrown
            // in full text, stack included.
            System.Exception failure = null;
            StringWriter output = new StringWriter();
            // An empty argument array; everything the host writes goes to output, which is
            // returned so tests can search it.
            CadHost.Host.Run(new string[0], new Script(() =>
            {
                try { job(); }
                catch (System.Exception e) { failure = e; }
            }), output);
            if (failure != null)
                throw new Xunit.Sdk.XunitException(failure.ToString());
            return output.ToString();
        }

        /// <summary>
        /// Commits a line from 0,0,0 to 10,0,0 before returning its id, so a later transaction can
        /// open the line.
        /// </summary>
        private static ObjectId AddLine(Database database)
        {
            using (Transaction transaction = database.TransactionManager.StartTransaction())
            {
                BlockTable table = (BlockTable)transaction.GetObject(database.BlockTableId, OpenMode.ForRead);
                // Model space is opened for write because AppendEntity changes it.
                BlockTableRecord model = (BlockTableRecord)transaction.GetObject(table[BlockTableRecord.ModelSpace], OpenMode.ForWrite);
                Line line = new Line(new Point3d(0, 0, 0), new Point3d(10, 0, 0));
                ObjectId id = model.AppendEntity(line);
                // Registers the new line with the transaction so that it is committed with it.
                transaction.AddNewlyCreatedDBObject(line, true);
                transaction.Commit();
                return id;
            }
        }

        [Fact]
        public void PlotValuesWrittenOnAnEntityAreReadBackAndMarkItAsPlotObject()
        {
            InHost(() =>
            {
                Database database = Application.DocumentManager.MdiActiveDocument.Database;
                ObjectId lineId = AddLine(database);
                // The layer table's id is only used as an ObjectId value; it is read back below as
                // its handle's number.
                ObjectId layerId = database.LayerTableId;
                using (Transaction transaction = database.TransactionManager.StartTransaction())
                {
                    PltXDataWriter writer = new PltXDataWriter(transaction.GetObject(lineId, OpenMode.ForRead), database);
                    writer.AddValue(PltConstants.PlotLayerMapFidKey, 4711L);
                    writer.AddValue(PltConstants.EntityTargetViewportKey, layerId);
                    writer.AddValue(PltConstants.LayoutPaperKey, "A4");
                    writer.WriteXDataStack();
                    // The same writer refuses a second write of its stack with
                    // InvalidOperationException.
                    Assert.Throws<InvalidOperationException>(() => writer.WriteXDataStack());
                    transaction.Commit();
                }

                using (Transaction transaction = database.TransactionManager.StartTransaction())
                {
                    PltXDataReader reader = new PltXDataReader(transaction.GetObject(lineId, OpenMode.ForRead));
                    Assert.True(reader.IsTbPlot);
                    long value = 0;
                    Assert.True(reader.TryGetLong(PltConstants.PlotLayerMapFidKey, ref value));
                    Assert.Equal(4711L, value);
                    Assert.True(reader.TryGetLong(PltConstants.EntityTargetViewportKey, ref value));
                    // An ObjectId value comes back as a long, the value of its handle, not as the
                    // id itself.
                    Assert.Equal(layerId.Handle.Value, value);
                    string paper = null;
                    Assert.True(reader.TryGetString(PltConstants.LayoutPaperKey, ref paper));
                    Assert.Equal("A4", paper);
                    // A text value is no number, and a missing one leaves the lowest number.
                    Assert.False(reader.TryGetLong(PltConstants.LayoutPaperKey, ref value));
                    Assert.False(reader.TryGetLong(PltConstants.PlotBlockMapFidKey, ref value));
                    Assert.Equal(long.MinValue, value);
                    // An empty key throws ArgumentException instead of returning false.
                    Assert.Throws<ArgumentException>(() => reader.TryGetString("", ref paper));
                    transaction.Commit();
                }
            });
        }

        [Fact]
        public void AnObjectWithoutPlotValuesIsNoPlotObject()
        {
            InHost(() =>
            {
                Database database = Application.DocumentManager.MdiActiveDocument.Database;
                ObjectId lineId = AddLine(database);
                using (Transaction transaction = database.TransactionManager.StartTransaction())
                {
                    PltXDataReader reader = new PltXDataReader(transaction.GetObject(lineId, OpenMode.ForRead));
                    // A line that never had plot values written is not a plot object, and every
                    // lookup on it fails.
                    Assert.False(reader.IsTbPlot);
                    string value = null;
                    Assert.False(reader.TryGetString(PltConstants.PlotLayerMapFidKey, ref value));
                    transaction.Commit();
                }
            });
        }

        [Fact]
        public void TheProgressWindowShowsTheMessageAndKeepsThePercentageBetweenZeroAndHundred()
        {
            InHost(() =>
            {
                // The window is disposed when the using block ends.
                using (PltProgressBar progress = new PltProgressBar(false, true))
                {
                    progress.StatusMessage = "Rendering layer Roads";
                    Assert.Equal("Rendering layer Roads", progress.StatusMessage);
                    progress.ProgressPercentage = 40;
                    Assert.Equal(40, progress.ProgressPercentage);
                    // Values outside the range are clamped: 150 reads back as 100 and -5 as 0.
                    progress.ProgressPercentage = 150;
                    Assert.Equal(100, progress.ProgressPercentage);
                    progress.ProgressPercentage = -5;
                    Assert.Equal(0, progress.ProgressPercentage);
                    Assert.False(progress.CancelClicked);
                }
            });
        }
    }
}
