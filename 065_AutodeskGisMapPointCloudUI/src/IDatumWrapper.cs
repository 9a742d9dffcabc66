using System;
using Autodesk.Gis.Map.PointCloud.UI.Properties;
using Autodesk.AutoCAD.ApplicationServices;

namespace Autodesk.Gis.Map.PointCloud.UI {

  ///  <summary> 
  ///  IDatumWrapper provides wrapper class to represent PointCloudDatumDef type in UI
  ///  <remarks> Members
  ///     ItemType     - specific type present in datum grid
  ///     GroupName    - name of the group
  ///     SourceFile   - Source file
  ///     OutputFile   - Output file to be generated
  ///     CreationTime - File created time
  ///     Filter       - filter value in PointCloudDatumDef format
  ///     IsPointCloud - flag to represent whether file is point cloud or not
  ///     IsFilterEnabled - determines whether filter option is enabled or not
  ///     IsCSEnabled - determines whether the coordinate system is enabled or not
  ///     ElevationRange - elevation range of sample points
  ///     IntensityRange - intensity range of sample points
  ///     EmbeddedEPSGCode - PointCloudDatumDef coordinate system code, based on the EPSG codes  
  ///     Datum - PointCloudDatumDef for each entry in datum grid
  ///  </remarks>
  ///  </summary> 
    public interface IDatumWrapper {
        ItemType ItemType { get; }
        string GroupName { get; set; }
        string SourceFile { get; set; }
        string OutputFile { get; set; }
        ValueType CreationTime { get; set; }
        /// <summary>
        /// This is the same list type as PCFilterSpatial.Filter, so the spatial control's filter
        /// list can be assigned here.
        /// </summary>
        System.Collections.Generic.List<Autodesk.AutoCAD.Utilities.PointCloud.SelectionDef> Filter { get; set; }
        bool IsPointCloud { get; }
        bool HasCSColumn { get; }
        bool HasGridParamsColumn { get; }
        bool IsFilterEnabled { get; }
        bool IsCSEnabled { get; }
        Utility.Range ElevationRange { get; set; }
        Utility.Range IntensityRange { get; set; }
        /// <summary>
        /// Both codes are UInt16, so only codes from 0 to 65535 can be held.
        /// </summary>
        UInt16 EmbeddedEPSGCode { get; set; }
        UInt16 EPSGCode { get; set; }
        Autodesk.Gis.Map.PointCloud.Manager.GridCreateParams GridParams {get;set;}
        IDisposable Datum { get; set; }
    }

    /// <summary>
    /// UNKNOWN comes first, so a default ItemType value is UNKNOWN.
    /// </summary>
    public enum ItemType
    {
        UNKNOWN,
        FILE,
        GROUP,
        INGROUP
    }

    /// <summary>
    /// The values are explicit, so each status keeps its number even if members are reordered or
    /// inserted.
    /// </summary>
    public enum RowHeaderImageStatusType
    {
        Default = 0,
        JobCompleted = 1,
        SelectIndicator = 2,
        ProcessingJob = 3,
        JobQueued = 4,
        ProcessingError = 5,
        SourceFileNotExists = 6,
        OutputFileNotExists = 7,
        NoCS = 8
    }

    /// <summary>
    /// The explicit values fix each stage's number, from Start at 0 to Finish at 7.
    /// </summary>
    public enum ProcessStatusType
    {
        Start = 0,
        FileImport = 1,
        FileMerge = 2,
        PointDelete = 3,
        FileCopy = 4,
        FileExport = 5,
        GridCreate = 6,
        Finish = 7,
    }

}
