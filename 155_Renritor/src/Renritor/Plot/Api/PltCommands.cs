/*
 * Builds test capture rectangles in model space. One transaction creates a series of
 * PltMgCaptureRectangle entities at the origin, each rotated a further 45 degrees and given the
 * next entry from a cycling list of allowed modification modes. A second transaction then reopens
 * the last rectangle and reads its geometry back through Get. The first transaction must commit
 * before the second can open the stored ObjectId.
 */
using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Renritor.Plot.Api
{
    public class PltCommands
    {
        #region PltCommands

        private void LhEditTestCommand()
        {
            Document document = Application.DocumentManager.MdiActiveDocument;
            Database database = document.Database;
            ObjectId captureRectangleId = ObjectId.Null;
            using (var transaction = document.TransactionManager.StartTransaction())
            {
                // Eight combinations, chosen by i % modes.Length so the list wraps if there are
                // more rotations than modes; the first rectangle gets All, the second Resize, and
                // so on.
                ModificationOptions[] modes =
                    {
                        ModificationOptions.All,
                        ModificationOptions.Resize,
                        ModificationOptions.Rotate,
                        ModificationOptions.TranslateInsertion,
                        ModificationOptions.None,
                        ModificationOptions.Resize|ModificationOptions.Rotate,
                        ModificationOptions.TranslateInsertion|ModificationOptions.Resize,
                        ModificationOptions.Rotate|ModificationOptions.TranslateInsertion
                    };
                int i = 0;
                // The loop has no increment clause; rotationCw grows by π/4 at the end of the
                // body, so rectangles are made at 0, π/4, π/2 … radians while the value stays
                // below 2π.
                for (double rotationCw = 0.0; rotationCw < 2.0 * Math.PI; )
                {
                    PltMgCaptureRectangle plotCaptureRectangle = new PltMgCaptureRectangle();
                    Point2d origin2d = new Point2d(0.0,0.0);
                    plotCaptureRectangle.Set(origin2d, 200, 100, rotationCw);
                    plotCaptureRectangle.AllowedModifications = modes[i % modes.Length];
                    ++i;

                    // Holds the block table id despite its name; the model space record id is then
                    // looked up in that table.
                    ObjectId modelSpaceBtrId = database.BlockTableId;
                    BlockTable blockTable = (BlockTable)transaction.GetObject(modelSpaceBtrId, OpenMode.ForRead);
                    ObjectId modelSpaceRecordId = blockTable[BlockTableRecord.ModelSpace];
                    BlockTableRecord modelSpaceRecord =
                        (BlockTableRecord)transaction.GetObject(modelSpaceRecordId, OpenMode.ForWrite);
                    ObjectId id = modelSpaceRecord.AppendEntity(plotCaptureRectangle);
                    // Registers the new entity with the transaction so that it is committed or
                    // discarded along with the transaction.
                    transaction.AddNewlyCreatedDBObject(plotCaptureRectangle, true);
                    // Overwritten on every pass, so after the loop it refers only to the last
                    // rectangle created.
                    captureRectangleId = plotCaptureRectangle.ObjectId;
                    rotationCw += (Math.PI / 180.0) * 45.0;
                    ValueType insertPoint = null;
                    ValueType resizable = null;
                    double distRight = 0.0;
                    double distLeft = 0.0;
                    double distHeight = 0.0;
                    plotCaptureRectangle.Get(ref insertPoint, ref resizable, ref distRight, ref distLeft, ref distHeight);
                }
                transaction.Commit();
            }

            // A separate pass after the commit, which checks that the stored entity can be
            // reopened from the database and queried.
            using (var transaction = document.TransactionManager.StartTransaction())
            {
                PltMgCaptureRectangle plotCaptureRectangle = (PltMgCaptureRectangle)transaction.GetObject(captureRectangleId, OpenMode.ForRead);
                ValueType insertPoint = default(Point2d);
                ValueType resizable = default(Point2d);
                double distRight = 0.0;
                double distLeft = 0.0;
                double distHeight = 0.0;
                plotCaptureRectangle.Get(ref insertPoint, ref resizable, ref distRight, ref distLeft, ref distHeight);
                transaction.Commit();
            }
        }
    }
    #endregion PltCommands
}
