/*
 * Tests PltDwgBlockImporter, which imports a DWG file into the active drawing as a block
 * definition. It belongs to the partial PlotApiTests class and runs in its InHost. A temporary DWG
 * holding a single line is saved first. The importer is expected to throw
 * InvalidOperationException outside a transaction and to give a taken name a free suffix such as
 * MAP_1 when renaming is allowed. It is also expected to refuse a taken name without renaming, or
 * a name with '|', and to return ObjectId.Null when the callback declines. A missing file throws
 * ExternalDwgNotReadableException.
 */
using System;
using System.IO;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Xunit;

namespace Renritor.Plot.Api.Tests
{
    // Importing a DWG file as a block definition into the open drawing (PltDwgBlockImporter).
    public partial class PlotApiTests
    {
        private static string SaveDrawingWithLine()
        {
            // A new GUID in the name gives every call a file of its own in the temp folder.
            string file = Path.Combine(Path.GetTempPath(), "plt155-" + Guid.NewGuid().ToString("N") + ".dwg");
            // The two true arguments build a default drawing that is not tied to an open document.
            using (Database source = new Database(true, true))
            {
                using (Transaction transaction = source.TransactionManager.StartTransaction())
                {
                    BlockTable table = (BlockTable)transaction.GetObject(source.BlockTableId, OpenMode.ForRead);
                    BlockTableRecord model = (BlockTableRecord)transaction.GetObject(table[BlockTableRecord.ModelSpace], OpenMode.ForWrite);
                    Line line = new Line(new Point3d(0, 0, 0), new Point3d(5, 5, 0));
                    model.AppendEntity(line);
                    transaction.AddNewlyCreatedDBObject(line, true);
                    transaction.Commit();
                }
                // Saved after the commit, so the line is in the file.
                source.SaveAs(file, DwgVersion.Current);
            }
            return file;
        }

        [Fact]
        public void DwgIsInsertedAsBlockUnderAFreeNameOrRefused()
        {
            string file = SaveDrawingWithLine();
            try
            {
                InHost(() =>
                {
                    Database database = Application.DocumentManager.MdiActiveDocument.Database;
                    PltDwgBlockImporter importer = new PltDwgBlockImporter(file);
                    // No transaction is open yet, and the importer throws.
                    Assert.Throws<InvalidOperationException>(() => importer.InsertDwgAsBlock("MAP", true, database, null));
                    using (Transaction transaction = database.TransactionManager.StartTransaction())
                    {
                        ObjectId first = importer.InsertDwgAsBlock("MAP", true, database, null);
                        ObjectId second = importer.InsertDwgAsBlock("MAP", true, database, null);
                        BlockTableRecord block = (BlockTableRecord)transaction.GetObject(second, OpenMode.ForRead);
                        // MAP already exists after the first insert, so the second one takes
                        // MAP_1.
                        Assert.Equal("MAP_1", block.Name);
                        foreach (ObjectId id in block)
                            Assert.IsType<Line>(transaction.GetObject(id, OpenMode.ForRead));
                        Assert.NotEqual(first, second);
                        // False forbids renaming, and MAP is already taken.
                        Assert.Throws<ArgumentException>(() => importer.InsertDwgAsBlock("MAP", false, database, null));
                        Assert.Throws<ArgumentException>(() => importer.InsertDwgAsBlock("MAP|X", true, database, null));
                        // The callback returning false makes the importer skip the import and
                        // return ObjectId.Null.
                        Assert.Equal(ObjectId.Null, importer.InsertDwgAsBlock("OTHER", false, database, source => false));
                        Assert.Throws<ExternalDwgNotReadableException>(() => new PltDwgBlockImporter(file + ".missing").InsertDwgAsBlock("GONE", false, database, null));
                        transaction.Commit();
                    }
                });
            }
            finally
            {
                // Runs even when an assert fails, so the temporary DWG is always removed.
                File.Delete(file);
            }
        }
    }
}
