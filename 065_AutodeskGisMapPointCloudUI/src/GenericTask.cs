/*
 * Wraps each point-cloud operation behind one GenericTask contract so a caller can drive any of
 * them the same way. The operations are import, merge, copy, point deletion, export, grid
 * creation, coordinate system assignment and reprojection, XYZ formatting and file removal. Each
 * worker-backed subclass creates its worker lazily in Do, starts it and returns the start code.
 * The caller then polls GetStatusMessage for a progress string and GetResultCode for the outcome,
 * which stays ERROR until the worker reports Finished. Completion is detected only inside
 * GetStatusMessage, which fires TaskFinished once the worker is finished, so the event arrives
 * only while someone keeps polling.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    /// <summary>
    /// Shared base for every task. Subclasses supply the worker calls, and this class supplies the
    /// completion event and the Output path.
    /// </summary>
    public abstract class GenericTask
    {
        #region declaret event handler
        /// <summary>
        /// The delegate carries no arguments, so a handler must keep its own reference to the task
        /// to read GetResultCode or Output.
        /// </summary>
        public delegate void TaskFinishedEventHandler();
        public event TaskFinishedEventHandler TaskFinished;
        #endregion

        #region public method
        /// <summary>
        /// Handlers run synchronously on whichever thread calls this. Every subclass here calls it
        /// from GetStatusMessage, so that is the polling thread. The null check avoids a
        /// NullReferenceException when nobody has subscribed.
        /// </summary>
        protected void RaiseTaskFinishedEvent()
        {
            if (TaskFinished != null)
            {
                TaskFinished();
            }
        }

        /// <summary>
        /// For most tasks this is the destination path. PointDeleteTask and CoorSysAssignerTask
        /// store their only file here. FileCleanupTask never sets it, so it stays null there.
        /// </summary>
        public String Output
        {
            get;
            set;
        }
        #endregion

        #region abstract method
        /// <summary>
        /// In the worker-backed subclasses, only the first call starts anything. Any later call
        /// returns ERROR without restarting, because the worker field is already set.
        /// </summary>
        public abstract Autodesk.AutoCAD.Utilities.PointCloud.ErrCode Do();
        public abstract void Cancel();
        public abstract string GetStatusMessage();
        public abstract Autodesk.AutoCAD.Utilities.PointCloud.ErrCode GetResultCode();
        #endregion
    }

    public class ImportTask: GenericTask
    {
        #region members
        /// <summary>
        /// Stays null until the first Do. Cancel, GetResultCode and GetStatusMessage all treat null
        /// as "not started".
        /// </summary>
        Autodesk.AutoCAD.Utilities.PointCloud.FileImporter m_fileImporter;
        /// <summary>
        /// Passed to Init as its decimal text. For example, 1234 is sent as "1234".
        /// </summary>
        ushort m_EPSGCode;
        #endregion

        #region constructor
        public ImportTask(string source, string output, ushort epsgCode)
        {
            Source = source;
            Output = output;
            m_EPSGCode = epsgCode;
        }
        #endregion

        #region public methods
        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode Do()
        {
            // ERROR is what a repeated call returns, since the block below runs only while the
            // importer is still null.
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;
            if (null == m_fileImporter)
            {
                m_fileImporter = new Autodesk.AutoCAD.Utilities.PointCloud.FileImporter();
                m_fileImporter.Init(Source, Output, null, m_EPSGCode.ToString());
                // The code returned here only reports how the import started. The final outcome is
                // read later through GetResultCode.
                code = m_fileImporter.Import(true);
            }

            return code;
        }

        /// <summary>
        /// Blocks the calling thread until the importer reports Finished, checking every 250 ms
        /// with no timeout. When it returns, the importer is no longer running. It does nothing if
        /// Do was never called.
        /// </summary>
        public override void Cancel()
        {
            if (null != m_fileImporter)
            {
                if (m_fileImporter.Finished() == false)
                {
                    m_fileImporter.Cancel();
                }

                while (m_fileImporter.Finished() == false)
                    System.Threading.Thread.Sleep(250);
            }
        }

        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode GetResultCode()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;
            // Result is read only after Finished is true. Before Do and while the import runs,
            // this returns ERROR.
            if ((null != m_fileImporter) && m_fileImporter.Finished())
            {
                code = m_fileImporter.Result();
            }
            return code;
        }

        /// <summary>
        /// Each call reads the current progress. Once the importer is finished, every further call
        /// raises TaskFinished again, so handlers run once per poll after completion.
        /// </summary>
        public override string GetStatusMessage()
        {
            double progress = 0.0;

            if (null != m_fileImporter)
            {
                progress = m_fileImporter.Progress();
                if (m_fileImporter.Finished())
                {
                    RaiseTaskFinishedEvent();
                }
            }
            // Progress is formatted with two decimals in the current culture and placed into the
            // ImportStatus resource text. For example, 37.5 becomes "37.50".
            return String.Format(Properties.Resources.ImportStatus, progress.ToString("0.00"));
        }
        #endregion

        #region properties
        public String Source
        {
            get;
            set;
        }
        #endregion
    }                                            
    
    public class MergeTask: GenericTask
    {
        #region members
        /// <summary>
        /// Backing field for SourceList. It may be null until the getter is first used.
        /// </summary>
        List<String> _list;
        /// <summary>
        /// Zero means no code was given, so Do skips SetEPSGCode.
        /// </summary>
        ushort m_EPSGCode;
        /// <summary>
        /// When true, the index files of every source path are deleted after the merge completes,
        /// during GetStatusMessage.
        /// </summary>
        bool m_bUseTempISD;
        Autodesk.AutoCAD.Utilities.PointCloud.FileMerger m_fileMerger;
        #endregion
       
        #region constructor
        public MergeTask(List<String> srcList, String output, ushort uEPSGCode, bool useTempISD)
        {
            SourceList = srcList;
            Output = output;
            m_EPSGCode = uEPSGCode;
            m_bUseTempISD = useTempISD;
        }
        #endregion

        #region properties
        /// <summary>
        /// The getter creates an empty list on first read, so assigning null later reads back as an
        /// empty list. The setter keeps the caller's list by reference, so edits to it before Do
        /// change which files are merged.
        /// </summary>
        public System.Collections.Generic.List<String> SourceList
        {
            get
            {
                if (null == _list)
                {
                    _list = new System.Collections.Generic.List<String>();
                }

                return _list;
            }   
            set
            {
                _list = value;
            }
        }
        #endregion

        #region public methods
        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode Do()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;

            if (null == m_fileMerger)
            {
                m_fileMerger = new Autodesk.AutoCAD.Utilities.PointCloud.FileMerger();
                // Paths that do not exist are skipped without notice. If none exist, MergeFiles is
                // still called with no files added.
                foreach (String file in SourceList)
                {
                    if (System.IO.File.Exists(file))
                        m_fileMerger.AddFile(file);
                }

                if (0 != m_EPSGCode)
                    m_fileMerger.SetEPSGCode(m_EPSGCode);

                // Returns the start code only. The final code comes from GetResultCode once
                // Finished is true.
                code = m_fileMerger.MergeFiles(Output, true);
            }

            return code;
        }

        /// <summary>
        /// Unlike ImportTask, this only requests a stop and returns without waiting for the merger
        /// to finish.
        /// </summary>
        public override void Cancel()
        {
            if ((null != m_fileMerger) && (m_fileMerger.Finished() == false))
            {
                m_fileMerger.Cancel();
            }            
        }

        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode GetResultCode()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;
            if ((null != m_fileMerger) && m_fileMerger.Finished())
            {
                code = m_fileMerger.Result();
            }
            return code;
        }

        public override string GetStatusMessage()
        {
            double progress = 0.0;

            if (null != m_fileMerger)
            {
                progress = m_fileMerger.Progress();
                if (m_fileMerger.Finished())
                {
                    // This block runs on every poll after completion, not once, so the index
                    // deletion can repeat. Any exception from it is caught and ignored, so
                    // TaskFinished is still raised below.
                    if (m_bUseTempISD)
                    {
                        try
                        {
                            //delete index files
                            foreach (String file in SourceList)
                            {
                                // One deleter is made per listed path, including paths Do skipped
                                // because they did not exist. The try wraps the whole loop, so an
                                // exception on one path stops deletion for the remaining paths.
                                Autodesk.AutoCAD.Utilities.PointCloud.IndexFileDeleter d = new Autodesk.AutoCAD.Utilities.PointCloud.IndexFileDeleter(file);
                                d.Delete();
                            }
                        }
                        catch (System.Exception)
                        {
                        }
                    }
                    RaiseTaskFinishedEvent();
                }
            }
            // Same two-decimal progress format as the import, using the MergeStatus resource text.
            return String.Format(Properties.Resources.MergeStatus, progress.ToString("0.00"));
        }
        #endregion
    }

    public class CopyTask : GenericTask
    {
        #region members
        /// <summary>
        /// Created on the first Do with the source and destination paths. It stays null before
        /// that, which the other methods treat as not started.
        /// </summary>
        Autodesk.AutoCAD.Utilities.PointCloud.FileCopier m_fileCopier;
        #endregion
       
        #region constructor
        public CopyTask(String src, String dest)
        {
            Source = src;
            Output = dest;
        }
        #endregion

        #region properties
        public String Source
        {
            get;
            set;
        }
        #endregion

        #region public methods
        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode Do()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;

            // The copy starts only once. Later calls return ERROR.
            if (null == m_fileCopier)
            {
                m_fileCopier = new Autodesk.AutoCAD.Utilities.PointCloud.FileCopier(Source, Output);
                Utility.OutputfileDirectoryInvalid(Output);
                // The start code is returned. Completion and the final result are observed through
                // polling.
                code = m_fileCopier.Copy(true);
            }
           
            return code;
        }

        /// <summary>
        /// Requests a stop only when the copier exists and is unfinished, and does not wait for it
        /// to stop.
        /// </summary>
        public override void Cancel()
        {
            if ((null != m_fileCopier) && (m_fileCopier.Finished() == false))
            {
                m_fileCopier.Cancel();
            }
        }

        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode GetResultCode()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;
            // Returns ERROR until the copier reports Finished.
            if ((null != m_fileCopier) && m_fileCopier.Finished())
            {
                code = m_fileCopier.Result();
            }

            return code;
        }

        public override string GetStatusMessage()
        {
            double progress = 0.0;

            if (null != m_fileCopier)
            {
                // Progress is read on every poll. After completion, TaskFinished fires on each
                // call.
                progress = m_fileCopier.Progress();
                if (m_fileCopier.Finished())
                {
                    RaiseTaskFinishedEvent();
                }
            }
            return String.Format(Properties.Resources.CopyStatus, progress.ToString("0.00"));
        }
        #endregion
    }

    public class PointDeleteTask : GenericTask
    {
        #region members
        /// <summary>
        /// Backing field for Filter. The getter replaces null with an empty list.
        /// </summary>
        List<Autodesk.AutoCAD.Utilities.PointCloud.SelectionDef> _filter;
        Autodesk.AutoCAD.Utilities.PointCloud.PointDeleter m_pointDeleter;
        #endregion
       
        #region constructor
        /// <summary>
        /// The single path is stored in Output and is the only file handed to the point deleter.
        /// </summary>
        public PointDeleteTask(String fname, List<Autodesk.AutoCAD.Utilities.PointCloud.SelectionDef> filter)
        {
            Output = fname;
            Filter = filter;
        }
        #endregion

        #region properties
        /// <summary>
        /// Reading never returns null, so the deleter always receives a list, possibly empty.
        /// </summary>
        public List<Autodesk.AutoCAD.Utilities.PointCloud.SelectionDef> Filter
        {
            get
            {
                if (null == _filter)
                {
                    _filter = new List<Autodesk.AutoCAD.Utilities.PointCloud.SelectionDef>();
                }

                return _filter;
            }
            set
            {
                _filter = value;
            }
        }
        #endregion

        #region public methods
        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode Do()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;
            if (null == m_pointDeleter)
            {
                // Filter is read at this moment. Changes made to the list afterwards are not read
                // by this method.
                m_pointDeleter = new Autodesk.AutoCAD.Utilities.PointCloud.PointDeleter(Output, Filter, false);
                code = m_pointDeleter.Delete(true);
            }

            return code;
        }

        /// <summary>
        /// Runs even if Do never created the deleter. Whenever a file exists at Output, its index
        /// files are removed right after the stop request, without waiting for the deleter to
        /// finish.
        /// </summary>
        public override void Cancel()
        {
            if ((null != m_pointDeleter) && (m_pointDeleter.Finished() == false))
            {
                m_pointDeleter.Cancel();
            }

            if (System.IO.File.Exists(Output))
            {
                Autodesk.AutoCAD.Utilities.PointCloud.IndexFileDeleter d = new Autodesk.AutoCAD.Utilities.PointCloud.IndexFileDeleter(Output);
                d.Delete();
            }
        }

        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode GetResultCode()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;

            // Returns ERROR until the deleter reports Finished.
            if ((null != m_pointDeleter) && m_pointDeleter.Finished())
            {
                code = m_pointDeleter.Result();
            }
          
            return code;
        }

        public override string GetStatusMessage()
        {
            double progress = 0.0;

            if (null != m_pointDeleter)
            {
                progress = m_pointDeleter.Progress();
                if (m_pointDeleter.Finished())
                {
                    RaiseTaskFinishedEvent();
                }
            }
            // Progress text uses the FilterStatus resource with two decimals.
            return String.Format(Properties.Resources.FilterStatus, progress.ToString("0.00"));
        }
        #endregion
    }

    public class ExportTask : GenericTask
    {
        #region members
        /// <summary>
        /// Created and started on the first Do. It stays null before that.
        /// </summary>
        Autodesk.AutoCAD.Utilities.PointCloud.FileExporter m_fileExporter;
        #endregion
       
        #region constructor
        public ExportTask(String src, String dest)
        {
            Source = src;
            Output = dest;
        }
        #endregion

        #region properties
        public String Source
        {
            get;
            set;
        }
        #endregion

        #region public methods
        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode Do()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;

            if (null == m_fileExporter)
            {
                m_fileExporter = new Autodesk.AutoCAD.Utilities.PointCloud.FileExporter();
                // Init receives the source, the destination and null for its third argument before
                // Export starts.
                m_fileExporter.Init(Source, Output, null);
                code = m_fileExporter.Export(true);
            }

            return code;
        }

        /// <summary>
        /// Requests a stop without waiting for the exporter to finish.
        /// </summary>
        public override void Cancel()
        {
            if ((null != m_fileExporter) && (m_fileExporter.Finished() == false))
            {
                m_fileExporter.Cancel();
            }
        }

        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode GetResultCode()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;

            // Returns ERROR until the exporter reports Finished.
            if ((null != m_fileExporter) && m_fileExporter.Finished())
            {
                code = m_fileExporter.Result();
            }

            return code;
        }

        public override string GetStatusMessage()
        {
            double progress = 0.0;

            if (null != m_fileExporter)
            {
                progress = m_fileExporter.Progress();
                if (m_fileExporter.Finished())
                {
                    RaiseTaskFinishedEvent();
                }
            }
            // Progress text uses the ExportStatus resource with two decimals.
            return String.Format(Properties.Resources.ExportStatus, progress.ToString("0.00"));
        }
        #endregion
    }

    public class GridCreateTask : GenericTask
    {
        #region members
        Autodesk.AutoCAD.Utilities.PointCloud.GridCreator m_gridCreator;
        /// <summary>
        /// Supplies the fill-gaps flag, interpolation method, units, cell size and search radius
        /// read in Do.
        /// </summary>
        Autodesk.Gis.Map.PointCloud.Manager.GridCreateParams m_gp;
        /// <summary>
        /// When true, Do does not set CellSize or WeightRadius on the creator.
        /// </summary>
        bool m_group;
        #endregion
       
        #region constructor
        public GridCreateTask(String src, String dest, Autodesk.Gis.Map.PointCloud.Manager.GridCreateParams gp, bool isGroup)
        {
            m_group = isGroup;
            m_gp = gp;
            Source = src;
            Output = dest;
        }
        #endregion

        #region properties
        public String Source
        {
            get;
            set;
        }
        #endregion

        #region public methods
        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode Do()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;

            if (null == m_gridCreator)
            {
                m_gridCreator = new Autodesk.AutoCAD.Utilities.PointCloud.GridCreator();

                // If Source is missing, no file is added and none of the settings below are
                // applied. Create is still called with Output.
                if (System.IO.File.Exists(Source))
                {
                    m_gridCreator.AddFile(Source);
                    // FillAllGaps and FillBounds are forced on regardless of the parameters, while
                    // FillGaps below follows them.
                    m_gridCreator.FillAllGaps = true;
                    m_gridCreator.FillBounds = true;
                    //interpolation is now always enabled
                    m_gridCreator.Interpolate = true;
                    m_gridCreator.FillGaps = m_gp.FillGaps;
                    m_gridCreator.InterpolationMethod = m_gp.Interpolation;
                    if (false == m_group)
                    {
                        //convert cell size and weigth radius to meters
                        double convert;
                        // Chooses the factor from m_gp.Units to meters. FEET and
                        // INTERNATIONAL_FEET share 0.3048, and US_SURVEY_FEET uses the slightly
                        // longer survey foot. METER or any unlisted unit leaves the values
                        // unchanged.
                        switch (m_gp.Units)
                        {
                            case Autodesk.Gis.Map.PointCloud.Manager.CellUnits.FEET:
                                convert = 0.3048;
                                break;
                            case Autodesk.Gis.Map.PointCloud.Manager.CellUnits.US_SURVEY_FEET:
                                convert = 0.3048006096012192;
                                break;
                            case Autodesk.Gis.Map.PointCloud.Manager.CellUnits.METER:
                                convert = 1.0;
                                break;
                            case Autodesk.Gis.Map.PointCloud.Manager.CellUnits.INTERNATIONAL_FEET:
                                convert = 0.3048;
                                break;
                            default:
                                convert = 1.0;
                                break;

                        }
                        // The product is narrowed to float. For example, a CellSize of 10 in
                        // US_SURVEY_FEET gives about 3.048006, and a SearchRadius of 25 in FEET
                        // gives 7.62.
                        m_gridCreator.CellSize = (float)(convert * m_gp.CellSize);
                        m_gridCreator.WeightRadius = (float)(convert * m_gp.SearchRadius);
                    }
                    //Get EPSG from ISD..if we don't pass it to .GRD file reprojection later will not work.
                    Autodesk.AutoCAD.Utilities.PointCloud.ISDFileInfo info = new Autodesk.AutoCAD.Utilities.PointCloud.ISDFileInfo(Source);
                    if (info.Valid)
                    {
                        m_gridCreator.EPSGCode = info.EPSG;
                    }
                }

                // The start code is returned. Completion is observed through GetStatusMessage
                // polling.
                code = m_gridCreator.Create(Output, true);
            }

            return code;
        }

        public override void Cancel()
        {
            // Requests a stop without waiting for the creator to finish.
            if ((null != m_gridCreator) && (m_gridCreator.Finished() == false))
            {
                m_gridCreator.Cancel();
            }
        }

        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode GetResultCode()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;
            // Returns ERROR until the creator reports Finished.
            if ((null != m_gridCreator) && m_gridCreator.Finished())
            {
                code = m_gridCreator.Result();
            }

            return code;
        }

        public override string GetStatusMessage()
        {
            double progress = 0.0;

            if (null != m_gridCreator)
            {
                progress = m_gridCreator.Progress();
                if (m_gridCreator.Finished())
                {
                    RaiseTaskFinishedEvent();
                }
            }
            // Progress text uses the CreateGridStatus resource with two decimals.
            return String.Format(Properties.Resources.CreateGridStatus, progress.ToString("0.00"));
        }
        #endregion
    }
    
    public class CoorSysAssignerTask: GenericTask
    {
        #region members
        /// <summary>
        /// Created once in Do. Both its start code and its Result are cast to ErrCode.
        /// </summary>
        CoorSysAssigner _CSImp;
        UInt16 _EPSGCode;
        #endregion
       
        #region constructor
        public CoorSysAssignerTask(String source, UInt16 epsgCode)
        {
            // The only path is kept in Output and passed to Assign together with the code.
            this.Output = source;
            this._EPSGCode = epsgCode;
        }
        #endregion

        #region public methods
        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode Do()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;
            if (null == _CSImp)
            {
                _CSImp = new CoorSysAssigner();
                // The return value is cast directly to ErrCode, so its numeric values must line up
                // with ErrCode's members.
                code = (Autodesk.AutoCAD.Utilities.PointCloud.ErrCode)_CSImp.Assign(Output, _EPSGCode, true);
            }

            return code;
        }

        public override void Cancel()
        {
            // Requests a stop without waiting for the assigner to finish.
            if ((null != _CSImp) && (_CSImp.Finished() == false))
            {
                _CSImp.Cancel();
            }            
        }

        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode GetResultCode()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;
            if ((null != _CSImp) && _CSImp.Finished())
            {
                // Read only after Finished. Until then, ERROR is returned.
                code = (Autodesk.AutoCAD.Utilities.PointCloud.ErrCode)_CSImp.Result();
            }
            return code;
        }

        public override string GetStatusMessage()
        {
            double progress = 0.0;

            if (null != _CSImp)
            {
                progress = _CSImp.Progress();
                if (_CSImp.Finished())
                {
                    RaiseTaskFinishedEvent();
                }
            }
            // Progress text uses the CSAssignerStatus resource with two decimals.
            return String.Format(Properties.Resources.CSAssignerStatus, progress.ToString("0.00"));
        }
        #endregion
    }

    public class CoorSysReprojectorTask: GenericTask
    {
        #region members
        /// <summary>
        /// Created once in Do. Its start code and Result are cast to ErrCode, just as in
        /// CoorSysAssignerTask.
        /// </summary>
        CoorSysReprojector _CSImp;
        UInt16 _EPSGCode;
        #endregion
       
        #region constructor
        public CoorSysReprojectorTask(String source, String dest, UInt16 epsgCode)
        {
            this.Source = source;
            this.Output = dest;
            this._EPSGCode = epsgCode;
        }
        #endregion

        #region properties
        public String Source
        {
            get;
            set;
        }
        #endregion

        #region public methods
        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode Do()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;
            if (null == _CSImp)
            {
                _CSImp = new CoorSysReprojector();
                // Reprojects from Source into Output for the given code. Later calls skip this and
                // return ERROR.
                code = (Autodesk.AutoCAD.Utilities.PointCloud.ErrCode)_CSImp.Reproject(Source,Output, _EPSGCode, true);
            }

            return code;
        }

        public override void Cancel()
        {
            // Requests a stop without waiting for the reprojector to finish.
            if ((null != _CSImp) && (_CSImp.Finished() == false))
            {
                _CSImp.Cancel();
            }            
        }

        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode GetResultCode()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;
            // Returns ERROR until the reprojector reports Finished.
            if ((null != _CSImp) && _CSImp.Finished())
            {
                code = (Autodesk.AutoCAD.Utilities.PointCloud.ErrCode)_CSImp.Result();
            }
            return code;
        }

        public override string GetStatusMessage()
        {
            double progress = 0.0;

            if (null != _CSImp)
            {
                progress = _CSImp.Progress();
                if (_CSImp.Finished())
                {
                    RaiseTaskFinishedEvent();
                }
            }
            // Progress text uses the CSReprojectorStatus resource with two decimals.
            return String.Format(Properties.Resources.CSReprojectorStatus, progress.ToString("0.00"));
        }
        #endregion
    }

    public class XYZFileFormatterTask: GenericTask
    {
        #region members
        /// <summary>
        /// Created once in Do. Its start code and Result are cast to ErrCode.
        /// </summary>
        XYZFileFormatter _XYZFFImp;
        #endregion

        #region constructor
        public XYZFileFormatterTask(String source, String dest)
        {
            Source = source;
            Output = dest;
        }
        #endregion

        #region properties
        public String Source
        {
            get;
            set;
        }
        #endregion

        #region public methods
        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode Do()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;
            if (null == _XYZFFImp)
            {
                _XYZFFImp = new XYZFileFormatter();
                // Formats Source into Output. Later calls skip this and return ERROR.
                code = (Autodesk.AutoCAD.Utilities.PointCloud.ErrCode)_XYZFFImp.Format(Source, Output, true);
            }

            return code;
        }

        /// <summary>
        /// Like ImportTask, this blocks the caller and polls every 250 ms with no timeout until the
        /// formatter reports Finished.
        /// </summary>
        public override void Cancel()
        {
            if (null != _XYZFFImp)
            {
                if (_XYZFFImp.Finished() == false)
                {
                    _XYZFFImp.Cancel();
                }

                while (_XYZFFImp.Finished() == false)
                    System.Threading.Thread.Sleep(250);
            }
        }

        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode GetResultCode()
        {
            Autodesk.AutoCAD.Utilities.PointCloud.ErrCode code = Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.ERROR;
            // Returns ERROR until the formatter reports Finished.
            if ((null != _XYZFFImp) && _XYZFFImp.Finished())
            {
                code = (Autodesk.AutoCAD.Utilities.PointCloud.ErrCode)_XYZFFImp.Result();
            }
            return code;
        }

        public override string GetStatusMessage()
        {
            double progress = 0.0;

            if (null != _XYZFFImp)
            {
                progress = _XYZFFImp.Progress();
                if (_XYZFFImp.Finished())
                {
                    RaiseTaskFinishedEvent();
                }
            }
            // Progress is shown with the ImportStatus resource text, the same text ImportTask
            // uses.
            return String.Format(Properties.Resources.ImportStatus, progress.ToString("0.00"));
        }
        #endregion
    }

    /// <summary>
    /// Has no worker. Do deletes one file directly, and the progress and result are fixed values.
    /// </summary>
    public class FileCleanupTask : GenericTask
    {
        #region constructor
        public FileCleanupTask(String source)
        {
            Source = source;
        }
        #endregion

        #region properties
        public String Source
        {
            get;
            set;
        }
        #endregion

        /// <summary>
        /// A missing file counts as success. File.Delete can still throw, for example on a locked
        /// file or denied access, and such an exception leaves Do with no code returned.
        /// </summary>
        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode Do()
        {
            if (System.IO.File.Exists(Source))
            {
                System.IO.File.Delete(Source);
            }
            return Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.SUCCESS;
        }

        /// <summary>
        /// Cancel deletes the same file Do would, so cancelling still removes it if it exists.
        /// </summary>
        public override void Cancel()
        {
            if (System.IO.File.Exists(Source))
            {
                System.IO.File.Delete(Source);
            }
        }

        /// <summary>
        /// Returns SUCCESS even before Do has run.
        /// </summary>
        public override Autodesk.AutoCAD.Utilities.PointCloud.ErrCode GetResultCode()
        {
            return Autodesk.AutoCAD.Utilities.PointCloud.ErrCode.SUCCESS;
        }

        public override string GetStatusMessage()
        {
            // Every call fires TaskFinished at once, even if Do has not run, and reports a fixed
            // "100" through the CSReprojectorStatus text.
            RaiseTaskFinishedEvent();
            return String.Format(Properties.Resources.CSReprojectorStatus, "100");
        }
    }
}
