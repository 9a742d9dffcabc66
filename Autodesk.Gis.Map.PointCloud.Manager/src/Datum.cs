using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Utilities.PointCloud;

namespace Autodesk.Gis.Map.PointCloud.Manager
{
    public enum FileType
    {
        FILE_TYPE_GEOTIFF = 0, GeoTiff = 0, Tiff = 0,
        FILE_TYPE_ESRIASC = 1, ESRIAsc = 1,
    }

    public enum CellUnits { METER = 0, FEET = 1, US_SURVEY_FEET = 2, INTERNATIONAL_FEET = 3 }

    public enum InterpolationMethod { Average = 0, Nearest = 1, InverseDistance = 2 }

    /// <summary>How a grid surface is made from its points.</summary>
    public class GridCreateParams
    {
        public FileType Type { get; set; }
        public double CellSize { get; set; }
        public double SearchRadius { get; set; }
        public CellUnits Units { get; set; }
        public InterpolationMethod Interpolation { get; set; }
        public bool FillGaps { get; set; }
    }

    /// <summary>
    /// One row of the point-cloud manager: a source file (or a group of them merged), the index
    /// file it gives, when that was made, its filter and coordinate system.
    /// </summary>
    public class PointCloud_Datum : IDisposable
    {
        private readonly List<string> sourceFiles = new List<string>();

        public string GroupName { get; set; }
        public string OutputFile { get; set; }
        public ValueType CreationTime { get; set; }
        public List<SelectionDef> Filter { get; set; }
        public ushort EPSGCode { get; set; }

        public int SourceFileCount() { return sourceFiles.Count; }
        public void AppendSourceFile(string file) { sourceFiles.Add(file); }

        /// <summary>The source file at an index; null past the end.</summary>
        public string get_SourceFile(int index) { return index < sourceFiles.Count ? sourceFiles[index] : null; }

        /// <summary>Sets the source file at an index; one past the end appends it.</summary>
        public void set_SourceFile(int index, string file)
        {
            if (index < sourceFiles.Count) sourceFiles[index] = file;
            else sourceFiles.Add(file);
        }

        public void Dispose() { }
    }

    /// <summary>One row of the surface manager: a point-cloud datum with its grid parameters.</summary>
    public class GridSurface_Datum : PointCloud_Datum
    {
        public GridCreateParams GridParams { get; set; }
    }
}
