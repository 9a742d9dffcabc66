// Stand-in for the civil add-on's best-fit module C3D_BestFit9.arx, managed side (native/C3D_BestFit9.c
// forwards to it; 103's C3D_BestFitReport.dll.config maps the module's name to libC3D_BestFit9.so).
// The points are picked on the command line until an empty answer, then fitted by least squares: the
// alignment a line by orthogonal regression, the profile a grade line (elevation over station). The
// caller's buffer gets: 0-1 the fitted line's start, 2-3 its end, 4 its direction (radians from east)
// or grade (rise over run), 5 the root mean square of the residuals, 6 the number of points, 7 1 when a
// line was fitted (else 0), and from 8 one residual per point in pick order (the offset from the line,
// left positive, or the elevation above it).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using CadHost.Native;

namespace CivilHost
{
    public static class NativeBridge
    {
        [DllImport("C3D_BestFit9", EntryPoint = "Host_Register")]
        private static extern void RegisterBestFit(string name, IntPtr function);

        public static void Register()
        {
            NativeEntries.Register(RegisterBestFit, typeof(NativeBridge));
        }

        [NativeEntry("bestfitalignment_dotNET")]
        private static int BestFitAlignment(IntPtr results)
        {
            return Fit(results, "\nPick a point of the alignment or <Enter> to fit: ", true);
        }

        [NativeEntry("bestfitprofile_dotNET")]
        private static int BestFitProfile(IntPtr results)
        {
            return Fit(results, "\nStation,elevation of a profile point or <Enter> to fit: ", false);
        }

        private static int Fit(IntPtr results, string prompt, bool orthogonal)
        {
            Editor editor = Application.DocumentManager.MdiActiveDocument.Editor;
            List<Point3d> points = new List<Point3d>();
            PromptPointResult picked;
            while ((picked = editor.GetPoint(prompt)).Status == PromptStatus.OK)
                points.Add(picked.Value);
            double mx = points.Select(p => p.X).DefaultIfEmpty().Average(), my = points.Select(p => p.Y).DefaultIfEmpty().Average();
            double sxx = points.Sum(p => (p.X - mx) * (p.X - mx)), syy = points.Sum(p => (p.Y - my) * (p.Y - my)), sxy = points.Sum(p => (p.X - mx) * (p.Y - my));
            double[] header = new double[8];
            header[6] = points.Count;
            if (picked.Status == PromptStatus.Cancel || points.Count < 2 || (orthogonal ? sxx + syy : sxx) == 0)
            {
                Marshal.Copy(header, 0, results, header.Length);
                editor.WriteMessage("\nAt least two distinct points are needed for a best fit.\n");
                return 0;
            }
            // The line's direction: the principal axis of the points, pointing from the first picked to
            // the last; for the profile the regression's grade.
            double angle = orthogonal ? Math.Atan2(2 * sxy, sxx - syy) / 2 : Math.Atan(sxy / sxx);
            double dx = Math.Cos(angle), dy = Math.Sin(angle);
            if (orthogonal && (points.Last().X - points[0].X) * dx + (points.Last().Y - points[0].Y) * dy < 0)
            {
                dx = -dx;
                dy = -dy;
            }
            double[] along = points.Select(p => (p.X - mx) * dx + (p.Y - my) * dy).ToArray();
            double[] residuals = points.Select(p => orthogonal ? dx * (p.Y - my) - dy * (p.X - mx) : p.Y - (my + sxy / sxx * (p.X - mx))).ToArray();
            header[0] = mx + along.Min() * dx;
            header[1] = my + along.Min() * dy;
            header[2] = mx + along.Max() * dx;
            header[3] = my + along.Max() * dy;
            header[4] = orthogonal ? Math.Atan2(dy, dx) : sxy / sxx;
            header[5] = Math.Sqrt(residuals.Sum(r => r * r) / points.Count);
            header[7] = 1;
            Marshal.Copy(header, 0, results, header.Length);
            Marshal.Copy(residuals, 0, results + 8 * sizeof(double), residuals.Length);
            return 1;
        }
    }
}
