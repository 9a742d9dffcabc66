// Stand-in for what a user of the CAD program does on screen, as host commands: draw a point or a
// polyline, pick objects before a command, hover over an entity (point monitor), search from the
// InfoCenter toolbar, set a system variable, start a plug-in's method or palette, and let the
// ribbon evaluate a contextual-tab rule.
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using System;
using System.Globalization;
using System.Linq;
using System.Reflection;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Windows.Data;
using Control = System.Windows.Forms.Control;
using DockStyle = System.Windows.Forms.DockStyle;
using Form = System.Windows.Forms.Form;
using Autodesk.Internal.InfoCenter;
using Autodesk.Windows;

namespace CadHost
{
    internal partial class HostCommands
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

        /// <summary>Draws a lightweight polyline in model space: vertices x,y (the first point's z is
        /// its elevation) until an empty line, or C to close it; shows its handle.</summary>
        [CommandMethod("CADHOST", "PLINE", CommandFlags.Modal)]
        public void Pline()
        {
            Document document = Application.DocumentManager.MdiActiveDocument;
            Polyline polyline = new Polyline();
            while (true)
            {
                PromptResult answer = document.Editor.GetString(polyline.NumberOfVertices == 0 ? "Specify start point: " : "Specify next point or [Close]: ");
                if (answer.Status != PromptStatus.OK)
                    return;
                string text = answer.StringResult.Trim();
                if (text.Length == 0 || string.Equals(text, "C", StringComparison.OrdinalIgnoreCase))
                {
                    polyline.Closed = text.Length > 0;
                    break;
                }
                double[] xyz = text.Split(',').Select(v => double.Parse(v, CultureInfo.InvariantCulture)).ToArray();
                if (polyline.NumberOfVertices == 0 && xyz.Length > 2)
                    polyline.Elevation = xyz[2];
                polyline.AddVertexAt(polyline.NumberOfVertices, new Point2d(xyz[0], xyz[1]), 0, 0, 0);
            }
            if (polyline.NumberOfVertices < 2)
                return;
            using (Transaction transaction = document.Database.TransactionManager.StartTransaction())
            {
                BlockTableRecord modelSpace = (BlockTableRecord)transaction.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(document.Database), OpenMode.ForWrite);
                polyline.SetDatabaseDefaults(document.Database);
                modelSpace.AppendEntity(polyline);
                transaction.Commit();
            }
            document.Editor.WriteMessage("Polyline {0}\n", polyline.Handle);
        }

        /// <summary>Picks objects with no command running: they become the pickfirst set.</summary>
        [CommandMethod("CADHOST", "PICKFIRST", CommandFlags.Modal)]
        public void Pickfirst()
        {
            Editor editor = Application.DocumentManager.MdiActiveDocument.Editor;
            PromptSelectionResult result = editor.GetSelection(new PromptSelectionOptions());
            editor.SetImpliedSelection(result.Status == PromptStatus.OK ? result.Value.GetObjectIds() : new ObjectId[0]);
        }

        /// <summary>Runs a public static method without parameters of a loaded plug-in
        /// (Namespace.Type.Method), as a user starts it from the program.</summary>
        [CommandMethod("CADHOST", "NETRUN", CommandFlags.Modal)]
        public void NetRun()
        {
            PromptResult answer = Application.DocumentManager.MdiActiveDocument.Editor.GetString("Method: ");
            if (answer.Status != PromptStatus.OK)
                return;
            string name = answer.StringResult.Trim();
            int dot = name.LastIndexOf('.');
            MethodInfo method = Host.FindType(name.Substring(0, dot)).GetMethod(name.Substring(dot + 1), BindingFlags.Public | BindingFlags.Static, null, Type.EmptyTypes, null);
            if (method == null)
                throw new ArgumentException("No public static method " + name);
            Invoke(method, null);
        }

        /// <summary>Shows a plug-in's user control (Namespace.Type) in a window of its own, as the
        /// program's palette set would, and leaves it open.</summary>
        [CommandMethod("CADHOST", "PALETTE", CommandFlags.Modal)]
        public void Palette()
        {
            PromptResult answer = Application.DocumentManager.MdiActiveDocument.Editor.GetString("Control: ");
            if (answer.Status != PromptStatus.OK)
                return;
            Control control = (Control)Activator.CreateInstance(Host.FindType(answer.StringResult.Trim()), true);
            Form palette = control as Form;
            if (palette == null)
            {
                palette = new Form { Text = control.Name, ClientSize = control.Size };
                control.Dock = DockStyle.Fill;
                palette.Controls.Add(control);
            }
            palette.Show();
        }

        /// <summary>Evaluates a contextual-tab rule (Namespace.Type.Method, a public static bool
        /// method) as the ribbon does: a Selection parameter gets the pickfirst set, an object the
        /// first object of it; strings, booleans and string lists are asked for.</summary>
        [CommandMethod("CADHOST", "CONTEXTRULE", CommandFlags.Modal)]
        public void ContextRule()
        {
            Editor editor = Application.DocumentManager.MdiActiveDocument.Editor;
            PromptResult answer = editor.GetString("Rule: ");
            if (answer.Status != PromptStatus.OK)
                return;
            string name = answer.StringResult.Trim();
            int dot = name.LastIndexOf('.');
            MethodInfo method = Host.FindType(name.Substring(0, dot)).GetMethods(BindingFlags.Public | BindingFlags.Static).First(m => m.Name == name.Substring(dot + 1));
            object[] arguments = method.GetParameters().Select(p =>
            {
                if (p.ParameterType == typeof(Selection))
                    return Selection.Current;
                if (p.ParameterType == typeof(object))
                    return Selection.Current.Count > 0 ? Selection.Current[0] : null;
                string text = editor.GetString(p.Name + ": ").StringResult ?? "";
                if (p.ParameterType == typeof(bool))
                    return bool.Parse(text);
                if (p.ParameterType == typeof(string[]))
                    return text.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                return text;
            }).ToArray();
            Host.Show(method.Name + ": " + Invoke(method, arguments));
        }

        private static object Invoke(MethodInfo method, object[] arguments)
        {
            try
            {
                return method.Invoke(null, arguments);
            }
            catch (TargetInvocationException e)
            {
                throw e.InnerException;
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

        /// <summary>Sets a system variable (FILEDIA 0 makes file dialogs ask on the command line).</summary>
        [CommandMethod("CADHOST", "SETVAR", CommandFlags.Modal)]
        public void SetVar()
        {
            Editor editor = Application.DocumentManager.MdiActiveDocument.Editor;
            PromptResult name = editor.GetString("Enter variable name: ");
            if (name.Status != PromptStatus.OK)
                return;
            object current = Application.GetSystemVariable(name.StringResult);
            PromptResult value = editor.GetString("Enter new value for " + name.StringResult.ToUpperInvariant() + " <" + current + ">: ");
            if (value.Status == PromptStatus.OK && value.StringResult.Length > 0)
                Application.SetSystemVariable(name.StringResult, System.Convert.ChangeType(value.StringResult, current.GetType(), System.Globalization.CultureInfo.InvariantCulture));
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
