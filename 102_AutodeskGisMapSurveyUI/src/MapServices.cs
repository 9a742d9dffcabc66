// The map add-on's services that the survey panel calls, written
// from their callers: the error stack (errors go to the command line), the current map's coordinate system,
// the coordinate-system picker (a code typed in a small dialog; a code's WKT and description from the map
// server's coordinate system catalog, which holds the library codes), the progress
// window, the ASCII import's coordinate converter base, and the Win32 calls of the panel.
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.DataConnect.UI
{
    public static class DataConnectUtils
    {
        public static void PushError(string message)
        {
            Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("\n; error: " + message + "\n");
        }

        public static void PushErrorException(Exception exception)
        {
            PushError(exception.Message);
        }

        /// <summary>The current map's coordinate system (its catalog code and WKT); null when it has none.</summary>
        public static string[] GetMapCurrentCoordinateSystem()
        {
            string wkt = Autodesk.Gis.Map.Platform.AcMapMap.GetCurrentMap().GetMapSRS();
            return string.IsNullOrEmpty(wkt) ? null : new[] { new MgCoordinateSystemFactory().ConvertWktToCoordinateSystemCode(wkt), wkt };
        }
    }

    public static class CoordSysUtils
    {
        /// <summary>Asks for a coordinate system code, the given one proposed: the code and its
        /// description, or null when cancelled.</summary>
        public static string[] ShowCsCoordSystemDialog(IntPtr owner, string title, string filter, string code)
        {
            using (var form = new Form { Text = title ?? "Coordinate System", Size = new Size(360, 120), StartPosition = FormStartPosition.CenterParent })
            {
                var box = new TextBox { Dock = DockStyle.Top, Text = code ?? "" };
                var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
                form.Controls.Add(box);
                form.Controls.Add(ok);
                form.AcceptButton = ok;
                return form.ShowDialog() == DialogResult.OK ? new[] { box.Text, GetDescriptionForCoordinateSystem(box.Text) } : null;
            }
        }

        /// <summary>The WKT of a coordinate system of the catalog; null for a code it does not hold.</summary>
        public static string CheckForSupportedWktBasedCoordsys(string code)
        {
            try { return new MgCoordinateSystemFactory().ConvertCoordinateSystemCodeToWkt(code); }
            catch (MgException) { return null; }
        }

        /// <summary>A code the catalog holds is its own library code; null for any other.</summary>
        public static string CoordinateSystemCodeToMentorCode(string code, string wkt)
        {
            return string.IsNullOrEmpty(code) || CheckForSupportedWktBasedCoordsys(code) == null ? null : code;
        }

        /// <summary>The description of a coordinate system of the catalog; empty for a code it does not hold.</summary>
        public static string GetDescriptionForCoordinateSystem(string code)
        {
            try { return new MgCoordinateSystemFactory().CreateFromCode(code).GetDescription(); }
            catch (MgException) { return string.Empty; }
        }
    }
}

namespace Autodesk.Gis.Map.UI
{
    /// <summary>A progress window with a title, a message and an optional Cancel button.</summary>
    public class ProgressIndicator : IDisposable
    {
        private Form window;
        private bool canceled;

        public bool ShowCancel { get; set; }

        public void Start(string title, string message, int steps)
        {
            canceled = false;
            window = new Form { Text = title, Size = new Size(360, 110), StartPosition = FormStartPosition.CenterScreen, ControlBox = false };
            window.Controls.Add(new Label { Text = message, Dock = DockStyle.Fill });
            if (ShowCancel)
            {
                var cancel = new Button { Text = "Cancel", Dock = DockStyle.Bottom };
                cancel.Click += (s, e) => canceled = true;
                window.Controls.Add(cancel);
            }
            window.Show();
            Application.DoEvents();
        }

        public bool IsCanceled()
        {
            Application.DoEvents();
            return canceled;
        }

        public void End()
        {
            if (window != null)
            {
                // Disposed, not closed: under Mono with a window manager, Close leaves a window shown in a dialog on the
                // screen once another modal dialog has been opened there (the import's file picker).
                window.Dispose();
                window = null;
            }
        }

        public void Dispose() { End(); }
    }
}

namespace Autodesk.Gis.Map.AsciiImport.UI
{
    using Autodesk.Gis.Map.Survey.ImportExport;

    /// <summary>
    /// Converts imported or exported points between the file's and the store's coordinate systems
    /// with a transform of the coordinate system library, and keeps the units of each side.
    /// </summary>
    public abstract class CoordUnitsConverterIo : ICoordUnitsConverter
    {
        private readonly MgCoordinateSystemTransform transform;
        private readonly bool isImport;

        protected CoordUnitsConverterIo(MgCoordinateSystemTransform transform, bool isImport)
        {
            this.transform = transform;
            this.isImport = isImport;
            MgCoordinateSystem target = transform != null ? transform.GetTarget() : null;
            if (target != null)
                DestinationCoordSys = new SvCoordinateSystem(target.GetCsCode()) { Description = target.GetDescription() };
        }

        protected abstract MgCoordinateSystemFactory CoordinateSystemFactory { get; }

        public SvUnits ImportUnits { get; set; }
        public SvUnits ExportUnits { get; set; }
        public SvCoordinateSystem SourceCoordSys { get; set; }
        public SvCoordinateSystem DestinationCoordSys { get; set; }

        public bool NeedsCoordSysConversion { get { return transform != null; } }

        public bool NeedsUnitsConversion { get { return Factor() != 1.0; } }

        public double[] ConvertCoordinate(double x, double y)
        {
            MgCoordinate c = transform.Transform(x, y);
            return new[] { c.GetX(), c.GetY() };
        }

        /// <summary>Elevations from the file's unit to meters on import, from meters to the file's on export.</summary>
        public double ConvertUnits(double value)
        {
            return isImport ? value * Factor() : value / Factor();
        }

        /// <summary>Meters per elevation unit of the file side (1 when no units are given).</summary>
        private double Factor()
        {
            SvUnits units = isImport ? ImportUnits : ExportUnits;
            if (units == null)
                return 1.0;
            switch (units.ElevationType)
            {
                case SvElevationType.kilometer: return 1000.0;
                case SvElevationType.feet: return 0.3048;
                case SvElevationType.miles: return 1609.344;
                case SvElevationType.USSurveyFoot: return 1200.0 / 3937.0;
                default: return 1.0;
            }
        }
    }

    public static class ImportCoordSysUtils
    {
        private static readonly MgCoordinateSystemFactory factory = new MgCoordinateSystemFactory();

        public static MgCoordinateSystemFactory CoordinateSystemFactory { get { return factory; } }

        public static MgCoordinateSystem CsCodeToMentorCode(string csName, string wktValue)
        {
            return string.IsNullOrEmpty(csName) ? null : factory.CreateFromCode(csName);
        }
    }
}

namespace Autodesk.Gis.Map.Shared
{
    /// <summary>The Win32 messages, structures and calls of the panel's controls.</summary>
    public static class NativeMethods
    {
        public const int WM_DESTROY = 0x0002;
        public const int WM_SIZE = 0x0005;

        [StructLayout(LayoutKind.Sequential)]
        public class NMHDR
        {
            public IntPtr hwndFrom;
            public IntPtr idFrom;
            public int code;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct NMCUSTOMDRAW
        {
            public NMHDR_S hdr;
            public int dwDrawStage;
            public IntPtr hdc;
            public RECT rc;
            public IntPtr dwItemSpec;
            public int uItemState;
            public IntPtr lItemlParam;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct NMHDR_S
        {
            public IntPtr hwndFrom;
            public IntPtr idFrom;
            public int code;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct RECT
        {
            public int left, top, right, bottom;
        }

        [StructLayout(LayoutKind.Sequential)]
        public class NMTVCUSTOMDRAW
        {
            public NMCUSTOMDRAW nmcd;
            public int clrText;
            public int clrTextBk;
            public int iLevel;
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
        public class TOOLINFO_T
        {
            public int cbSize;
            public int uFlags;
            public IntPtr hwnd;
            public IntPtr uId;
            public RECT rect;
            public IntPtr hinst;
            public string lpszText;
            public IntPtr lParam;
        }

        public static class UnsafeNativeMethods
        {
            [DllImport("user32.dll", CharSet = CharSet.Auto)]
            public static extern IntPtr SendMessage(HandleRef hWnd, int msg, int wParam, [In, Out] TOOLINFO_T lParam);

            private static readonly System.Collections.Generic.Dictionary<IntPtr, Graphics> windowGraphics =
                new System.Collections.Generic.Dictionary<IntPtr, Graphics>();

            /// <summary>A device context of the whole window (from its graphics; released by ReleaseDC).</summary>
            public static IntPtr GetWindowDC(IntPtr hWnd)
            {
                Graphics g = Graphics.FromHwnd(hWnd);
                IntPtr hdc = g.GetHdc();
                windowGraphics[hdc] = g;
                return hdc;
            }

            public static int ReleaseDC(IntPtr hWnd, IntPtr hDC)
            {
                Graphics g;
                if (!windowGraphics.TryGetValue(hDC, out g))
                    return 0;
                windowGraphics.Remove(hDC);
                g.ReleaseHdc(hDC);
                g.Dispose();
                return 1;
            }

            /// <summary>Gives the window the focus, from the window itself (it belongs to this process).</summary>
            public static bool SetFocus(IntPtr hWnd)
            {
                Control control = Control.FromHandle(hWnd);
                return control != null && control.Focus();
            }

            /// <summary>Paints what is invalid in the window now, from the window itself.</summary>
            public static bool UpdateWindow(IntPtr hWnd)
            {
                Control control = Control.FromHandle(hWnd);
                if (control == null)
                    return false;
                control.Update();
                return true;
            }

            /// <summary>The window's bounds on the screen, from the window itself (it belongs to this process).</summary>
            public static bool GetWindowRect(HandleRef hWnd, ref Rectangle rect)
            {
                Control control = Control.FromHandle(hWnd.Handle);
                if (control == null)
                    return false;
                rect = control.RectangleToScreen(control.ClientRectangle);
                return true;
            }

            /// <summary>Switches to the drawing screen: the console host has one screen.</summary>
            public static int acedGraphScr() { return 1; }
        }
    }
}
