using Autodesk.AutoCAD.Utilities.PointCloud;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Gis.Map.PointCloud.UI
{
#if IDATUMWRAPPER_SECOND_COPY // built from IDatumWrapper.cs (README)
    /// <summary>
    /// all implementations of DatumWrapper is used for receiving data from Manager.PointCloud_Datum & Manager.GridSurface_Datam externally,
    /// while all of these implementations are uesd to communicate with internal(in the UI project) implementation (ItemImp)
    /// </summary>
    public interface IDatumWrapper
    {
        ItemType ItemType {get;}
        string SourceFile { get; set; }
        string GroupName { get; set; }
        IDisposable Datum { get; set; }
        string OutputFile { get; set; }
        ValueType CreationTime { get; set; }
        List<SelectionDef> Filter { get; set; }
        bool IsPointCloud { get; }
        bool HasCSColumn { get; }
        bool HasGridParamsColumn { get; }
        bool IsFilterEnabled { get; }
        bool IsCSEnabled { get; }
        ushort EPSGCode { get; set; }
        ushort EmbeddedEPSGCode { get; set; }
        Manager.GridCreateParams GridParams { get; set; }
        Utility.Range ElevationRange { get; set; }
        Utility.Range IntensityRange { get; set; }
    }

#endif

    public abstract class DatumWrapper_PointCloud : IDatumWrapper
    {
        protected Manager.PointCloud_Datum datum;
        private Utility.Range _elevationRange;
        private Utility.Range _intensityRange;

        public abstract ItemType ItemType
        {
            get;
        }
        
        public static DatumWrapper_PointCloud CreateWrapper(Manager.PointCloud_Datum datumIn)
        {
            DatumWrapper_PointCloud datumOut = null;
            // The type is picked from the datum's contents: a group name with no source files
            // means a group row, a group name with source files means a child.
            if (false == string.IsNullOrEmpty(datumIn.GroupName))
            {
                if (0 == datumIn.SourceFileCount())
                {
                    datumOut = new DatumWrapper_PointCloud_Group();
                }
                else
                {
                    datumOut = new DatumWrapper_PointCloud_InGroup();
                }
            }
            else
            {
                datumOut = new DatumWrapper_PointCloud_File();
            }
                        datumOut.Datum = datumIn;
            // The first EPSGCode read will copy the code embedded in the source file into the
            // datum.
            datumOut.HasEPSGInitialized = false;
            return datumOut;
        }

        #region IDatumWrapper implementation

        public virtual string SourceFile
        {
            get
            {
                return datum.get_SourceFile(0);
            }
            set
            {
                datum.set_SourceFile(0, value);
            }
        }

        public virtual string GroupName
        {
            get
            {
                return datum.GroupName;
            }
            set
            {
                datum.GroupName = value;
            }
        }

        public IDisposable Datum
        {
            get
            {
                return datum;
            }
            set
            {
                datum = value as Manager.PointCloud_Datum;
            }
        }

        public virtual string OutputFile
        {
            get
            {
                return datum.OutputFile;
            }
            set
            {
                datum.OutputFile = value;
            }
        }

        public ValueType CreationTime
        {
            get
            {
                return datum.CreationTime;
            }
            set
            {
                datum.CreationTime = value;
            }
        }

        public List<SelectionDef> Filter
        {
            get
            {
                return datum.Filter;
            }
            set
            {
                datum.Filter = value;
            }
        }

        public bool IsPointCloud
        {
            get
            {
                return true;
            }
        }

        public virtual bool HasCSColumn
        {
            get
            {
                return IsPointCloud;
            }
        }

        public virtual bool HasGridParamsColumn
        {
            get
            {
                return (false == IsPointCloud);
            }
        }

        public virtual bool IsFilterEnabled
        {
            get
            {
                return true;
            }
        }

        public virtual bool IsCSEnabled
        {
            get
            {
                return IsPointCloud;
            }
        }

        private ushort? _embeddedEPSGCode = null;
        /// <summary>
        /// The first read replaces any stored code with the embedded one, and later reads return
        /// the datum's value, so a code set before that first read is overwritten.
        /// </summary>
        public virtual ushort EPSGCode
        {
            get
            {
                if (false == HasEPSGInitialized)
                {
                    datum.EPSGCode = EmbeddedEPSGCode;
                    HasEPSGInitialized = true;
                }
                return datum.EPSGCode;
            }
            set
            {
                datum.EPSGCode = value;
            }
        }

        public virtual ushort EmbeddedEPSGCode
        {
            get
            {
                // Reading the source file is deferred until first use; InitDatumWrapper is
                // expected to set this value, or .Value throws.
                if (!_embeddedEPSGCode.HasValue)
                {
                    Utility.InitDatumWrapper(SourceFile, this);
                }
                return _embeddedEPSGCode.Value;
            }
            set
            {
                _embeddedEPSGCode = value;
            }
        }

        public virtual Manager.GridCreateParams GridParams
        {
            get
            {
                return null;
            }
            set
            {
            }
        }

        public virtual Utility.Range ElevationRange
        {
            get
            {
                // Loaded lazily from the source file the first time it is read.
                if (null == _elevationRange)
                {
                    Utility.InitDatumWrapper(SourceFile, this);
                }
                return _elevationRange;
            }
            set
            {
                _elevationRange = value;
            }
        }

        public virtual Utility.Range IntensityRange
        {
            get
            {
                if (null == _intensityRange)
                {
                    Utility.InitDatumWrapper(SourceFile, this);
                }
                return _intensityRange;
            }
            set
            {
                _intensityRange = value;
            }
        }

        #endregion
        
        public virtual bool HasEPSGInitialized
        {
            get;
            set;
        }
    }

    public class DatumWrapper_PointCloud_Group : DatumWrapper_PointCloud
    {
        public override string SourceFile
        {
            get
            {
                return string.Empty;
            }
            set
            {
            }
        }
        public override ItemType ItemType
        {
            get
            {
                return UI.ItemType.GROUP;
            }
        }
        /// <summary>
        /// A group has no single source file, so its embedded code is always 0.
        /// </summary>
        public override ushort EmbeddedEPSGCode
        {
            get
            {
                return 0;
            }
            set
            {
            }
        }
    }

    public abstract class DatumWrapper_GridSurface : IDatumWrapper
    {
        protected Manager.GridSurface_Datum datum;
        private Utility.Range _elevationRange;
        private Utility.Range _intensityRange;

        public abstract ItemType ItemType
        {
            get;
        }

        public static DatumWrapper_GridSurface CreateWrapper(Manager.GridSurface_Datum datumIn)
        {
            DatumWrapper_GridSurface datumOut = null;
            if (false == string.IsNullOrEmpty(datumIn.GroupName))
            {
                if (0 == datumIn.SourceFileCount())
                {
                    datumOut = new DatumWrapper_GridSurface_Group();
                }
                else
                {
                    datumOut = new DatumWrapper_GridSurface_InGroup();
                }
            }
            else
            {
                datumOut = new DatumWrapper_GridSurface_File();
            }
            datumOut.Datum = datumIn;
            datumOut.HasGridParamsInitialized = false;
            return datumOut;
        }

        public virtual string SourceFile
        {
            get
            {
                return datum.get_SourceFile(0);
            }
            set
            {
                datum.set_SourceFile(0, value);
            }
        }

        public virtual string GroupName
        {
            get
            {
                return datum.GroupName;
            }
            set
            {
                datum.GroupName = value;
            }
        }

        public IDisposable Datum
        {
            get
            {
                return datum;
            }
            set
            {
                datum = value as Manager.GridSurface_Datum;
            }
        }

        public virtual string OutputFile
        {
            get
            {
                return datum.OutputFile;
            }
            set
            {
                datum.OutputFile = value;
            }
        }

        public ValueType CreationTime
        {
            get
            {
                return datum.CreationTime;
            }
            set
            {
                datum.CreationTime = value;
            }
        }

        public List<SelectionDef> Filter
        {
            get
            {
                return datum.Filter;
            }
            set
            {
                datum.Filter = value;
            }
        }

        public bool IsPointCloud
        {
            get
            {
                return false;
            }
        }

        public virtual bool HasCSColumn
        {
            get
            {
                return IsPointCloud;
            }
        }

        public virtual bool HasGridParamsColumn
        {
            get
            {
                return (false == IsPointCloud);
            }
        }

        public virtual bool IsFilterEnabled
        {
            get
            {
                return true;
            }
        }

        public virtual bool IsCSEnabled
        {
            get
            {
                return IsPointCloud;
            }
        }

        /// <summary>
        /// Grid surfaces have no editable coordinate system; the embedded code is always returned
        /// and any assignment is ignored.
        /// </summary>
        public virtual ushort EPSGCode
        {
            get
            {
                return EmbeddedEPSGCode;
            }
            set
            {
            }
        }

        private ushort? _embeddedEPSGCode = null;
        public virtual ushort EmbeddedEPSGCode
        {
            get
            {
                if (false == _embeddedEPSGCode.HasValue)
                {
                    Utility.InitDatumWrapper(SourceFile, this);
                }
                return _embeddedEPSGCode.Value;
            }
            set
            {
                _embeddedEPSGCode = value;
            }
        }

        public virtual Manager.GridCreateParams GridParams
        {
            get
            {
                return datum.GridParams;
            }
            set
            {
                datum.GridParams = value;
            }
        }

        public virtual Utility.Range ElevationRange
        {
            get
            {
                if (null == _elevationRange)
                {
                    Utility.InitDatumWrapper(SourceFile, this);
                }
                return _elevationRange;
            }
            set
            {
                _elevationRange = value;
            }
        }

        public virtual Utility.Range IntensityRange
        {
            get
            {
                if (null == _intensityRange)
                {
                    Utility.InitDatumWrapper(SourceFile, this);
                }
                return _intensityRange;
            }
            set
            {
                _intensityRange = value;
            }
        }

        public bool HasGridParamsInitialized
        {
            get;
            set;
        }

        /// <summary>
        /// Defaults are computed once, from the row's own file or, for a group, from all its merged
        /// files. A group with no files gets defaults from an empty GridCreator.
        /// </summary>
        public void InitGridCreateParams(DataGridItem item)
        {
            if (false == HasGridParamsInitialized)
            {
                List<string> sourceFiles = new List<string>();
                if(item.IsFileOutGroup)
                {
                    sourceFiles.Add(item.Name);
                }
                else if(item.IsGroup)
                {
                    sourceFiles = (item._imp as ItemImp_Group).MergeFiles.Select(imp => imp.Name).ToList();
                }
                GridParams = GetDefaultGridCreateParams(sourceFiles);
                HasGridParamsInitialized = true;
            }
        }

        private static Manager.GridCreateParams GetDefaultGridCreateParams(List<string> srcList)
        {
            Manager.GridCreateParams gridCreateParams = new Manager.GridCreateParams();
            GridCreator gridCreator = new GridCreator();
            foreach (string str in srcList)
            {
                gridCreator.AddFile(str);
            }
            gridCreateParams.CellSize = gridCreator.CellSize;
            // Gap filling is always turned on by default; the other values come from GridCreator
            // after it has seen every file.
            gridCreateParams.FillGaps = true;
            gridCreateParams.Interpolation = gridCreator.InterpolationMethod;
            gridCreateParams.SearchRadius = gridCreator.WeightRadius;
            return gridCreateParams;
        }
    }
}
