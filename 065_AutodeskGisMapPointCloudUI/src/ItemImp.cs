/*
 * Wraps one point cloud row for the data grid by pairing a DataGridItem view row, linked back
 * through SetImp, with an IDatumWrapper that stores the row's output path, creation time, filter,
 * EPSG code and grid parameters. Most setters compare with the stored value, write the datum, then
 * push the same value to the row, so the row changes only when the data does. Subclasses supply
 * grouping and status logic. They build their processing pipeline from the static helpers, which
 * append copy, delete, import, grid and export tasks in the order they must run.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using Autodesk.Gis.Map.PointCloud.Manager;
using System.Windows.Controls;
using Autodesk.Gis.ObjectModels.LayerDefinition;

namespace Autodesk.Gis.Map.PointCloud.UI
{
  public abstract class ItemImp
  {
    public DataGridItem _dataGridItem;
    protected bool _isExpanded = true;
    public IDatumWrapper _datumImp;
    protected string _Name;
    /// <summary>
    /// Starts from the conversion of EPSG code 0 and is replaced only through the CS setter, and
    /// only when the row has a CS column.
    /// </summary>
    private string _mentorCode = Utility.EPSGCodeToMentorCode(0);
    private RowHeaderImageStatusType _rhImgStat;
    private Image _rowHeaderImage;

    public ItemImp(DataGridItem baseItem, IDatumWrapper datumImp)
    {
      // Registering this object on the row first lets the row reach back to its datum, as
      // AddTasksForGridSurfaceExcludeGroup does through item._imp.
      baseItem.SetImp(this);
      _dataGridItem = baseItem;
      _datumImp = datumImp;
    }

    /// <summary>
    /// The getter reports no children at this level while the setter only forwards to the row, so a
    /// set value is not read back here unless a subclass overrides the getter.
    /// </summary>
    public virtual bool HasChildItems
    {
      get
      {
        return false;
      }

      set
      {
        _dataGridItem.HasChildItems = value;
      }
    }

    public virtual bool IsExpanded
    {
      get
      {
        return _isExpanded;
      }

      set
      {
        if (_isExpanded != value)
        {
          _isExpanded = value;
          _dataGridItem.IsExpanded = value;
        }
      }
    }

    public virtual string NameFromData
    {
      set
      {
        if (Name != value)
        {
          Name = value;
          _dataGridItem.Name = value;
        }
      }
    }

    public virtual string Name
    {
      get
      {
        return _Name;
      }
      set
      {
        if (_Name != value)
        {
          // Renaming an item that already has a name and a datum replaces the datum with a fresh
          // one from the factory, under the new name and with the same kind and group. The output
          // path and EPSG code are read before the swap and written back afterwards; other datum
          // state is what the factory supplies. Restoring CS goes through its setter, so the
          // mentor code and the row update when the new datum's code differs.
          if (_Name != null && _datumImp != null)
          {
            string outputFile = _datumImp.OutputFile;
            ushort epsgCode = CS;
            _datumImp = DatumWrapperFactory.NewDatum(_datumImp.IsPointCloud, _datumImp.GroupName, value);
            _datumImp.OutputFile = outputFile;
            CS = epsgCode;
          }
          _Name = value;
          _dataGridItem.Name = value;
        }
      }
    }

    /// <summary>
    /// Get the file name without the filter path. 
    /// It seems it does not hurt to set this property, but actually 
    /// the Name filed will not change according to this property, this is 
    /// a read-only property of net data.
    /// </summary>
    public virtual string DisplayName
    {
      get
      {
        try
        {
          return Path.GetFileName(Name);
        }
        catch (Exception)
        { }
        return string.Empty;
      }
      set
      {
        //nothing...
      }
    }

    public virtual string OutputFile
    {
      get
      {
        if (_datumImp == null)
        {
          return null;
        }

        return _datumImp.OutputFile;
      }
      set
      {
        if (_datumImp == null)
        {
          return;
        }

        // A new output path refreshes the creation time from that file through the CreationTime
        // setter, which also updates the row's time text, before the row receives the path.
        if (_datumImp.OutputFile != value)
        {
          _datumImp.OutputFile = value;
          CreationTime = Utility.GetPCCreationTime(value);
          _dataGridItem.OutputFile = value;
        }
      }
    }

    public virtual DateTime? CreationTime
    {
      get
      {
        if (_datumImp == null || _datumImp.CreationTime == null)
        {
          return null;
        }
        return (DateTime)_datumImp.CreationTime;
      }
      set
      {
        if (_datumImp == null)
        {
          return;
        }

        // A write happens only on a real change: both null returns here, and equal non-null times
        // return below. Going from a stored time to null does write, clearing the time, as
        // GenerateStatusByOutput does for a missing output file.
        if (_datumImp.CreationTime == null && !value.HasValue)
        {
          return;
        }

        if (_datumImp.CreationTime != null)
        {
          DateTime tempTime = (DateTime)_datumImp.CreationTime;
          DateTime? sourceTime = value;

          if (sourceTime != null && tempTime == sourceTime)
          {
            return;
          }
        }
        _datumImp.CreationTime = value;
        _dataGridItem.CreationTimeString = this.CreationTimeString;
      }
    }

    public virtual string CreationTimeString
    {
      get
      {
        string time = DateTimeToDisplayConverter.GetLocalTimeStr(CreationTime);
        return time;
      }
    }

    public List<Autodesk.AutoCAD.Utilities.PointCloud.SelectionDef> Filter
    {
      get
      {
        if (_datumImp == null)
        {
          return null;
        }
        return _datumImp.Filter;
      }
      set
      {
        if (_datumImp != null)
        {
          _datumImp.Filter = value;
        }
      }
    }

    public virtual bool IsFilterEnabled
    {
      get
      {
        return (_datumImp != null) && _datumImp.IsFilterEnabled;
      }
      set
      {
        _dataGridItem.IsFilterEnabled = value;
      }
    }

    public virtual RowHeaderImageStatusType RowHeaderImageStatus
    {
      get
      {
        return _rhImgStat;
      }

      set
      {
        if (_rhImgStat != value)
        {
          _rhImgStat = value;
          _dataGridItem.RowHeaderImageStatus = value;
        }
      }
    }

    public virtual Image RowHeaderImage
    {
      get
      {
        return _rowHeaderImage;
      }
      set
      {
        if (_rowHeaderImage != value)
        {
          _rowHeaderImage = value;
          _dataGridItem.RowHeaderImage = value;
        }
      }
    }

    /// <summary>
    /// The status goes through RowHeaderImageStatus, so the row updates only on a change. A tooltip
    /// is attached to the row's header image only when text is given; null or empty text leaves any
    /// earlier tooltip in place.
    /// </summary>
    public virtual void ResetRowHeaderStatus(RowHeaderImageStatusType type, string strToolTip)
    {
      RowHeaderImageStatus = type;
      if (!string.IsNullOrEmpty(strToolTip))
      {
        ToolTip tip = new ToolTip();
        tip.Content = strToolTip;
        _dataGridItem.RowHeaderImage.ToolTip = tip;
      }
    }

    public virtual bool IsFileOutGroup
    {
      get
      {
        return (!IsGroup) && (!IsFileInGroup);
      }
    }

    public virtual bool IsCSEnabled
    {
      get
      {
        if (_datumImp == null)
        {
          return false;
        }
        
        return _datumImp.IsCSEnabled;
      }
    }

    public virtual bool HasCSColumn
    {
      get
      {
        if (_datumImp == null)
        {
          return false;
        }

        return _datumImp.HasCSColumn;
      }
    }

    public virtual bool CSInvalid_NoCS
    {
      get
      {
        // True for a group that shows a CS column but has EPSG code 0.
        return HasCSColumn && IsGroup && CS == 0;
      }
    }

    public virtual bool HasGridParamsColumn
    {
      get
      {
        if (_datumImp == null)
        {
          return false;
        }

        return _datumImp.HasGridParamsColumn;
      }
    }

    public virtual ushort CS
    {
      get
      {
        if (_datumImp != null)
        {
          return _datumImp.EPSGCode;
        }

        return 0;
      }
      set
      {
        if (_datumImp.EPSGCode != value)
        {
          _datumImp.EPSGCode = value;
          // The mentor code and the row's CS cell follow the EPSG code only when the row shows a
          // CS column; otherwise only the datum changes.
          if (HasCSColumn)
          {
            MentorCode = Utility.EPSGCodeToMentorCode(value);
            _dataGridItem.CS = value;
          }
        }
      }
    }

    public string MentorCode
    {
      get
      {
        return _mentorCode;
      }
      set
      {
        if (_mentorCode != value)
        {
          _mentorCode = value;
        }
      }
    }

    public GridCreateParams GridParams
    {
      get
      {
        if (_datumImp == null)
        {
          return null;
        }
        return _datumImp.GridParams;
      }
      set
      {
        if (_datumImp == null)
        {
          return;
        }

        if (_datumImp.GridParams != value)
        {
          _datumImp.GridParams = value;
          _dataGridItem.GridParams = value;
        }
      }
    }

    public abstract void GenerateStatus();

    protected virtual void GenerateStatusByOutput(bool bSourceExist)
    {
      //if parent group exists, don't do anything
      if (IsFileInGroup)
      {
        return;
      }

      if (!Utility.OutputfileExists(this.OutputFile))
      {
        this.CreationTime = null;
        if (bSourceExist)
        {
          // Source exists only in these situation
          // 1. source and output still exist after load
          // 2. source/output is selected, then source does not exist
          if (Utility.OutputfileDirectoryInvalid(OutputFile))
          {
            this.ResetRowHeaderStatus(RowHeaderImageStatusType.OutputFileNotExists, Properties.Resources.OutputFileDirInvalid);
          }
          else
          {
            this.ResetRowHeaderStatus(RowHeaderImageStatusType.Default, string.Empty);
          }
        }
      }
      else
      {
        this.CreationTime = Utility.GetPCCreationTime(this.OutputFile);
        if (bSourceExist)
        {
          this.ResetRowHeaderStatus(RowHeaderImageStatusType.JobCompleted, null);
        }
      }
    }

    public abstract bool IsGroup
    {
      get;
    }

    public abstract bool IsFileInGroup
    {
      get;
    }

    public virtual void RemoveMyself(DataGridItemList viewList)
    {
      viewList.Remove(_dataGridItem);
    }

    public abstract List<GenericTask> GetTaskList();

    public virtual void ResetStatus()
    {
      this.ResetRowHeaderStatus(RowHeaderImageStatusType.Default, string.Empty);
    }

    /// <summary>
    /// Appends the grid surface pipeline for an item in this order: an optional filter stage, grid
    /// creation into a temporary ISD, then export to the item's output file. Each task reads the
    /// previous task's output path, so the order of the Add calls matters.
    /// </summary>
    protected static void AddTasksForGridSurfaceExcludeGroup(List<GenericTask> tasks, DataGridItem item, string tempOutput)
    {
      //Filter task should be added first if needed
      if (item.Filter != null && 0 < item.Filter.Count)
      {
        // When the working file is the item's own source, the source is first copied to a
        // temporary ISD, so point deletion edits the copy and not the source.
        if (tempOutput.Equals(item.Name))
        {
          tempOutput = Utility.GetTempISDFileName();
          CopyTask tempCopyTask = new CopyTask(item.Name, tempOutput);
          tasks.Add(tempCopyTask);
        }

        PointDeleteTask pDelTask = new PointDeleteTask(tempOutput, item.Filter);
        tasks.Add(pDelTask);
      }

      //New Grid task
      string gridOut = Utility.GetTempISDFileName();
      DatumWrapper_GridSurface dws = item._imp._datumImp as DatumWrapper_GridSurface;
      // Grid parameters are built from the item on first use, before GridCreateTask reads
      // item.GridParams.
      if (!dws.HasGridParamsInitialized)
      {
        dws.InitGridCreateParams(item);
      }
      GridCreateTask gridTask = new GridCreateTask(tempOutput, gridOut, item.GridParams, item.IsGroup);
      tasks.Add(gridTask);

      //Export task
      ExportTask exportTask = new ExportTask(gridTask.Output, item.OutputFile);
      tasks.Add(exportTask);
    }

    /// <summary>
    /// Appends the tasks that turn one source file into dest with the target EPSG code. An empty or
    /// null dest becomes a temporary ISD name, and a source type not listed adds no task.
    /// </summary>
    protected static void AddTaskForSingleFile(List<GenericTask> tasks, string src, string dest, ushort embeddedEPSGCode, ushort epsgCodeTarget, Utility.SourceFileType sft)
    {
      if (string.IsNullOrEmpty(dest))
      {
        dest = Utility.GetTempISDFileName();
      }

      switch (sft)
      {
        case Utility.SourceFileType.ISD:
          // When source and destination match, no copy is added; the coordinate system is still
          // reassigned when it differs.
          if (!dest.Equals(src))
          {
            CopyTask copyTask = new CopyTask(src, dest);
            tasks.Add(copyTask);
          }

          // Only a differing EPSG code adds this task. An ISD copied to another path with matching
          // codes yields just the copy, and identical src and dest with matching codes add
          // nothing.
          if (embeddedEPSGCode != epsgCodeTarget)
          {
            //When we know we just need CoorSysAssigner (which is a mutable operation), and don't need real import task (which involves copying)
            CoorSysAssignerTask coorSysAssignerTask = new CoorSysAssignerTask(dest, epsgCodeTarget);
            tasks.Add(coorSysAssignerTask);
          }
          break;

        case Utility.SourceFileType.LAS:
        case Utility.SourceFileType.XYZ:
          {
            ImportTask importTask = new ImportTask(src, dest, epsgCodeTarget);
            tasks.Add(importTask);
          }
          break;

        //For our special need, which caused by the limitation of importing format code
        case Utility.SourceFileType.TXT:
          {
            // TXT is rewritten into a temporary XYZ file, imported as XYZ, then the temporary file
            // is removed, so these three tasks must stay in this order.
            string xyzTmp = Utility.GetTempXYZFileName();
            XYZFileFormatterTask formatterTask = new XYZFileFormatterTask(src, xyzTmp);
            tasks.Add(formatterTask);
            ImportTask importTask = new ImportTask(xyzTmp, dest, epsgCodeTarget);
            tasks.Add(importTask);
            FileCleanupTask cleanTask = new FileCleanupTask(xyzTmp);
            tasks.Add(cleanTask);
          }
          break;
      }
    }
  }
}
