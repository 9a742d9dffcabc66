/*
 * Collects points from files added in turn, then writes them as a grid. Create passes Write to
 * Start; Write bins each point into a cell by its X and Y, averages the Z values per cell, and
 * writes an ESRI ASCII header followed by rows from top to bottom. AddFile must come before
 * Create. Each successful AddFile re-derives CellSize and WeightRadius from all points collected
 * so far, overwriting values set earlier. Empty cells hold -9999 unless FillGaps gives them the
 * value of a nearby filled cell.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using Autodesk.Gis.Map.PointCloud.Manager;

namespace Autodesk.AutoCAD.Utilities.PointCloud
{
    /// <summary>
    /// Makes a grid surface of the points of the files added: the points of each cell are
    /// interpolated to its elevation, written as an ESRI ASCII grid (also for .tif outputs: the
    /// stand-in writes no TIFF). Its defaults come from the files added: a cell size that gives
    /// about one point a cell, and twice that as the search radius.
    /// </summary>
    public class GridCreator : PointCloudJob
    {
        /// <summary>
        /// Points accumulate across AddFile calls and are never cleared, so several files form one
        /// grid.
        /// </summary>
        private readonly List<PointRecord> points = new List<PointRecord>();

        public float CellSize { get; set; } = 1f;
        public float WeightRadius { get; set; } = 2f;
        public InterpolationMethod InterpolationMethod { get; set; } = InterpolationMethod.Average;
        public ushort EPSGCode { get; set; }
        public bool Interpolate { get; set; }
        public bool FillGaps { get; set; }
        public bool FillBounds { get; set; }
        public bool FillAllGaps { get; set; }

        public void AddFile(string file)
        {
            // A file that cannot be read or parsed adds nothing and leaves the point list and the
            // current defaults unchanged.
            try { points.AddRange(PointFile.Read(file)); }
            catch (Exception e) when (e is IOException || e is FormatException) { return; }
            // At least two points are needed before an extent, and so a derived cell size, means
            // anything.
            if (points.Count > 1)
            {
                double w, h;
                Extent(out w, out h);
                // The size gives about one point per cell. For example, a 100 by 50 extent with
                // 20000 points gives sqrt(5000/20000) = 0.5, and a search radius of 1. If all
                // points lie on a line the area is 0, and the 1e-9 floor keeps the size positive
                // but very small.
                double size = Math.Sqrt(Math.Max(w * h, 1e-9) / points.Count);
                CellSize = (float)(size > 0 ? size : 1.0);
                WeightRadius = 2 * CellSize;
            }
        }

        private void Extent(out double width, out double height)
        {
            double minX = double.MaxValue, minY = double.MaxValue, maxX = double.MinValue, maxY = double.MinValue;
            foreach (PointRecord p in points)
            {
                minX = Math.Min(minX, p.X); minY = Math.Min(minY, p.Y); maxX = Math.Max(maxX, p.X); maxY = Math.Max(maxY, p.Y);
            }
            width = maxX - minX; height = maxY - minY;
        }

        public ErrCode Create(string output, bool background)
        {
            // With no points, the failure is raised inside the action given to Start rather than
            // returned directly.
            if (points.Count == 0) return Start(() => { throw new FormatException("no points"); });
            return Start(() => Write(output));
        }

        private void Write(string output)
        {
            double minX = double.MaxValue, minY = double.MaxValue, maxX = double.MinValue, maxY = double.MinValue;
            foreach (PointRecord p in points)
            {
                minX = Math.Min(minX, p.X); minY = Math.Min(minY, p.Y); maxX = Math.Max(maxX, p.X); maxY = Math.Max(maxY, p.Y);
            }
            // A CellSize of zero or less falls back to 1.
            double cell = CellSize > 0 ? CellSize : 1.0;
            // The +1 keeps the maximum coordinate inside the grid. A width of 10 with a cell of 1
            // gives 11 columns, and a point at maxX lands in column 10.
            int cols = (int)Math.Floor((maxX - minX) / cell) + 1, rows = (int)Math.Floor((maxY - minY) / cell) + 1;
            var sum = new double[rows, cols];
            var count = new int[rows, cols];
            foreach (PointRecord p in points)
            {
                // Rows are flipped because the grid's first row is the northernmost. A point at
                // minY goes to row rows-1, and a point at maxY goes to row 0.
                int c = (int)((p.X - minX) / cell), r = rows - 1 - (int)((p.Y - minY) / cell);
                sum[r, c] += p.Z;
                count[r, c]++;
            }
            using (var w = new StreamWriter(output))
            {
                w.WriteLine("ncols " + cols);
                w.WriteLine("nrows " + rows);
                // The lower-left corner is the minimum X and Y. The invariant "R" format writes
                // '.' as the decimal point and round-trips the double.
                w.WriteLine("xllcorner " + minX.ToString("R", CultureInfo.InvariantCulture));
                w.WriteLine("yllcorner " + minY.ToString("R", CultureInfo.InvariantCulture));
                w.WriteLine("cellsize " + cell.ToString("R", CultureInfo.InvariantCulture));
                w.WriteLine("NODATA_value -9999");
                for (int r = 0; r < rows; r++)
                {
                    var line = new string[cols];
                    for (int c = 0; c < cols; c++)
                    {
                        // A filled cell holds the mean Z of its points; for example, Z values 10
                        // and 14 give 12.
                        double v = count[r, c] > 0 ? sum[r, c] / count[r, c] : (FillGaps ? Nearest(sum, count, r, c) : -9999);
                        line[c] = v.ToString("R", CultureInfo.InvariantCulture);
                    }
                    w.WriteLine(string.Join(" ", line));
                }
            }
        }

        /// <summary>A gap takes the value of the nearest filled cell within the search radius.</summary>
        private double Nearest(double[,] sum, int[,] count, int row, int col)
        {
            // The search reach is in whole cells and is at least 1: a WeightRadius of 2 with a
            // cell of 0.5 gives 4. The window is a square clipped to the grid and scored by
            // squared cell distance. On a tie, the first cell found in row-major order wins,
            // because the comparison is strict.
            int reach = Math.Max(1, (int)Math.Ceiling(WeightRadius / (CellSize > 0 ? CellSize : 1f)));
            double best = -9999, bestDistance = double.MaxValue;
            for (int r = Math.Max(0, row - reach); r <= Math.Min(sum.GetLength(0) - 1, row + reach); r++)
                for (int c = Math.Max(0, col - reach); c <= Math.Min(sum.GetLength(1) - 1, col + reach); c++)
                {
                    double d = (r - row) * (r - row) + (c - col) * (c - col);
                    if (count[r, c] > 0 && d < bestDistance)
                    {
                        bestDistance = d;
                        best = sum[r, c] / count[r, c];
                    }
                }
            // If no filled cell lies within reach, the result stays -9999 and the gap remains
            // NODATA.
            return best;
        }
    }
}
