// Stand-in for what a user of the CAD program does on screen, as host commands: draw a point,
// hover over an entity (point monitor) and search from the InfoCenter toolbar.
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Internal.InfoCenter;
using Autodesk.Windows;

namespace CadHost
{
    internal class HostCommands
    {
        /// <summary>Adds a point to model space and shows its handle.</summary>
        [CommandMethod("CADHOST", "POINT", CommandFlags.Modal)]
        public void Point()
        {
            Document document = Application.DocumentManager.MdiActiveDocument;
            PromptPointResult result = document.Editor.GetPoint("Specify a point: ");
            if (result.Status != PromptStatus.OK)
                return;
            using (Transaction transaction = document.Database.TransactionManager.StartTransaction())
            {
                BlockTable blockTable = (BlockTable)transaction.GetObject(document.Database.BlockTableId, OpenMode.ForRead);
                BlockTableRecord modelSpace = (BlockTableRecord)transaction.GetObject(blockTable[BlockTableRecord.ModelSpace], OpenMode.ForWrite);
                DBPoint point = new DBPoint(result.Value);
                modelSpace.AppendEntity(point);
                transaction.AddNewlyCreatedDBObject(point, true);
                transaction.Commit();
                document.Editor.WriteMessage("Point {0}\n", point.Handle);
            }
        }

        /// <summary>Moves the cursor over an entity: the point monitor runs and its tooltip shows.</summary>
        [CommandMethod("CADHOST", "HOVER", CommandFlags.Modal)]
        public void Hover()
        {
            Editor editor = Application.DocumentManager.MdiActiveDocument.Editor;
            PromptNestedEntityResult result = editor.GetNestedEntity("Move the cursor over an object: ");
            if (result.Status != PromptStatus.OK)
                return;
            PointMonitorEventArgs e = new PointMonitorEventArgs(new InputPointContext(new[] { new FullSubentityPath(new[] { result.ObjectId }, new SubentityId()) }));
            editor.OnPointMonitor(e);
            if (e.ToolTipText.Length > 0)
                Host.Show("Tooltip: " + e.ToolTipText);
        }

        /// <summary>Types a query into the InfoCenter search box and presses Enter.</summary>
        [CommandMethod("CADHOST", "INFOCENTERSEARCH", CommandFlags.Modal)]
        public void InfoCenterSearch()
        {
            PromptResult result = Application.DocumentManager.MdiActiveDocument.Editor.GetString("Search: ");
            if (result.Status == PromptStatus.OK)
                ComponentManager.InfoCenterToolBar.OnInfoToolbarControlClicked(new InfoToolbarItemEventArgs(InfoToolbarControls.SearchControl, result.StringResult));
        }
    }
}
