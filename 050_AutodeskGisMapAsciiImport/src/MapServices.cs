// The map add-on's services the ASCII import calls and this code base does not hold, written from
// their callers: the error stack (errors go to the command line), the current map's coordinate system,
// the coordinate-system utilities over the map server's catalog (the add-on's coordinate-system dialog
// takes the code from the command line, as the stand-in of 011's dialog does) and the file dialog.
// Internal: the survey panel (102) holds its own copies of these names.
using System;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.Gis.Map.Platform;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.HandleError
{
}

namespace Autodesk.Gis.Map.DataConnect.UI
{
    internal static class DataConnectUtils
    {
        public static void PushError(string message)
        {
            Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("\n; error: " + message + "\n");
        }

        public static void PushErrorException(Exception exception)
        {
            PushError(exception.GetBaseException().GetType().FullName + ": " + exception.GetBaseException().Message);
        }

        /// <summary>The current map's coordinate system (code, description), or null when the map
        /// has none or cannot be read.</summary>
        public static string[] GetMapCurrentCoordinateSystem()
        {
            try
            {
                AcMapMap map = AcMapMap.GetCurrentMap();
                string code = map == null ? null : CoordSysUtils.CoordinateSystemCodeToMentorCode(null, map.MapSRS);
                return code == null ? null : new[] { code, CoordSysUtils.GetDescriptionForCoordinateSystem(code) };
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}

namespace Autodesk.Gis.Map.Utilities
{
}

namespace Autodesk.Gis.Map.DataConnect.UI
{
    internal static class CoordSysUtils
    {
        private static readonly MgCoordinateSystemFactory factory = new MgCoordinateSystemFactory();

        /// <summary>The WKT of a catalog code; the catalog throws for a code it does not hold.</summary>
        public static string CheckForSupportedWktBasedCoordsys(string code)
        {
            return factory.ConvertCoordinateSystemCodeToWkt(code.Trim());
        }

        /// <summary>The catalog code of a code or, without one, of the system a WKT names; null when
        /// the catalog holds neither.</summary>
        public static string CoordinateSystemCodeToMentorCode(string code, string wkt)
        {
            try
            {
                if (!string.IsNullOrEmpty(code))
                    return factory.CreateFromCode(code.Trim()).GetCsCode();
                return string.IsNullOrEmpty(wkt) ? null : factory.ConvertWktToCoordinateSystemCode(wkt);
            }
            catch (MgException)
            {
                return null;
            }
        }

        public static string GetDescriptionForCoordinateSystem(string code)
        {
            try
            {
                return factory.CreateFromCode(code.Trim()).GetDescription();
            }
            catch (MgException)
            {
                return string.Empty;
            }
        }

        /// <summary>The add-on's coordinate-system dialog: the code typed on the command line (the
        /// proposed one when the answer is empty) with its description, or null when cancelled.</summary>
        public static string[] ShowCsCoordSystemDialog(IntPtr owner, string title, string filter, string code)
        {
            PromptStringOptions options = new PromptStringOptions("Coordinate system code: ");
            options.DefaultValue = code ?? string.Empty;
            options.UseDefaultValue = !string.IsNullOrEmpty(code);
            PromptResult result = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.GetString(options);
            if (result.Status != PromptStatus.OK || result.StringResult.Trim().Length == 0)
                return null;
            string typed = result.StringResult.Trim();
            return new[] { typed, GetDescriptionForCoordinateSystem(typed) };
        }
    }
}

namespace Autodesk.Gis.Map.Shared.Controls
{
    /// <summary>The add-on's open-file dialog with its detail view: the system's open-file dialog.</summary>
    internal class OpenFileDetailDialog : IDisposable
    {
        private readonly OpenFileDialog dialog = new OpenFileDialog();

        public string Filter { get { return dialog.Filter; } set { dialog.Filter = value; } }
        public string Title { get { return dialog.Title; } set { dialog.Title = value; } }
        public System.Drawing.Icon Icon { get; set; }
        public bool ShowReadOnly { get { return dialog.ShowReadOnly; } set { dialog.ShowReadOnly = value; } }
        public bool CheckFileExists { get { return dialog.CheckFileExists; } set { dialog.CheckFileExists = value; } }
        public bool CheckPathExists { get { return dialog.CheckPathExists; } set { dialog.CheckPathExists = value; } }
        public bool AddExtension { get { return dialog.AddExtension; } set { dialog.AddExtension = value; } }
        public bool RestoreDirectory { get { return dialog.RestoreDirectory; } set { dialog.RestoreDirectory = value; } }
        public string FileName { get { return dialog.FileName; } }

        public DialogResult ShowDialog(IWin32Window owner) { return dialog.ShowDialog(owner); }

        public void Dispose() { dialog.Dispose(); }
    }
}
