/*
 * Shows the survey points of one survey engine as a data grid layer, scoped by the project, survey
 * and point group named in the view's data name. The constructor finds the engine whose feature
 * source matches the data name, subscribes to its events and caches the scope objects. Disposal
 * detaches those same handlers. Each grid command (create, copy, remove, delete, paste) looks up
 * the engine and scope again from the data name, works through the engine, and sends any
 * exception's message to the grid error stack. The engine's events release the session and then
 * raise either a reload or a destroy event.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using Autodesk.Gis.Map.Survey;

namespace Autodesk.Gis.Map.DataGrid.UI {
  partial class DataViewSurveyPoints : DataViewLayer, IDataViewSurvey {

    private bool m_bTransEditEntityCreated;
    /// <summary>
    /// Copied from the data name in the constructor; the ungrouped-points handler reacts only when
    /// this is true.
    /// </summary>
    private bool m_bShowUnclassifiedPoints = false; // to allow editing of survey points using task pane

    // survey api wrappers
    private SurveyEngine m_engine;
    /// <summary>
    /// These three scope objects are cached once at construction and stay null when no engine is
    /// found or the name leaves that part empty. CanPaste, CanRemove and the ungrouped-points
    /// handler read this cached scope rather than looking it up again.
    /// </summary>
    private SurveyProject m_project = null;
    private Autodesk.Gis.Map.Survey.Survey m_survey = null;
    private SurveyPointGroup m_pointGroup = null;

    /// <summary>
    /// Constructor.
    /// This creates the snapshot datagridview data as well as populates a base
    /// QualifiedDataName.
    /// </summary>
    /// <param name="name">The full data source path</param>
    public DataViewSurveyPoints(DocumentStorage rDocumentStorage, SurveyPointsDataName name)
      : base(rDocumentStorage, name) {

      // Becomes true only as the last step of the try block, so if any lookup throws, the finally
      // block disposes the base before the exception leaves the constructor.
      bool bSuccess = false;
      try {
        if (m_layerName == null)
          m_layerName = ""; /* Don't like it - but it's easier. */

        // The survey engine open on the view's store (none: no scope is looked up, and the view follows no
        // engine); the handlers are those the disposal detaches.
        m_engine = GetSurveyEngine();
        if (m_engine != null) {
          SurveyEngine.SurveyEngineToBeRemoved += SurveyEngine_OnSurveyEngineToBeRemoved;
          SurveyEngine.UngroupedPointsModifiedEvent += SurveyEngine_OnDataStoreUngroupedPointsModified;
          m_engine.EndHeavyOperationEvent += SurveyEngine_OnEndHeavyOperation;
          // Scope is resolved from the outermost level inward. The survey is found under the
          // project, and the point group is found under the survey when one is named, otherwise
          // directly under the project.
          if (!string.IsNullOrEmpty(name.Project)) {
            m_project = m_engine.Project(name.Project);
          }

          if (!string.IsNullOrEmpty(name.Survey)) {
            m_survey = m_engine.Survey(name.Survey, m_project.ObjectId);
          }

          // Example: Project "P", no Survey, PointGroup "G" gives PointGroup("G", P.ObjectId).
          if (!string.IsNullOrEmpty(name.PointGroup)) {
            if (m_survey != null) {
              m_pointGroup = m_engine.PointGroup(name.PointGroup, m_project.ObjectId, m_survey.ObjectId);
            }
            else {
              m_pointGroup = m_engine.PointGroup(name.PointGroup, m_project.ObjectId);
            }
          }
        }

        // set flag to handle editing the ungrouped points
        m_bShowUnclassifiedPoints = name.ShowUnclassifiedPoints;
        // Reads DataName, so it must run after the base constructor has stored the name.
        SetVisibleName();

        bSuccess = true;
      }
      finally {
        if (!bSuccess)
          base.Dispose(true);
      }
    }

    #region Destructors
    /// <summary>
    /// Unregisters the transient handlers
    /// </summary>
    private void ManagedDestruct() {
      // Explicit disposal and finalization share the same detach logic.
      ManagedDisposeImpl();
    }

    /// <summary>
    /// This smart pointers are just being let go of here - but it is
    /// quite acceptable.
    /// </summary>
    private void ManagedDisposeImpl() {
      // Handlers were attached only when an engine was found, so they are detached only then.
      // Clearing m_engine makes a second call skip the detach, and it makes the event handlers
      // ignore every engine, because they compare against m_engine.
      if (m_engine != null) {
        SurveyEngine.SurveyEngineToBeRemoved -= SurveyEngine_OnSurveyEngineToBeRemoved;
        SurveyEngine.UngroupedPointsModifiedEvent -= SurveyEngine_OnDataStoreUngroupedPointsModified;
        m_engine.EndHeavyOperationEvent -= SurveyEngine_OnEndHeavyOperation;
        m_engine = null;
      }
      m_layerName = "";
    }

    #endregion

    #region DataGrid functionality

    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    public override bool Equals(object obj) {
      // Null is rejected here before base equality is consulted.
      if (null == obj) {
        return false;
      }
      return base.Equals(obj) ;
    }

    public override string ToString()
    {
      return m_rQualifiedDataName.ToString();
    }

    /// <summary>
    /// Survey points have no check-out, so the count is always zero and no row is ever reported as
    /// checked out.
    /// </summary>
    public override int GetCheckedOutCount() {
      return 0;
    }

    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    public override bool IsRowCheckedOut(int index) {
      return false;
    }

    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    public override unsafe bool ReferenceFeatureSource(char* fsname) {
      // The native string is copied into a managed string and compared with the data name's
      // feature source; without a data name the answer is false.
      SurveyPointsDataName data = DataName;
      if (null != data) {
        return data.FeatureSource.Equals(new string(fsname));
      }
      return false;
    }

    #region Managed code datagrid functions

    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    public virtual unsafe bool CreatePoint(SurveyEngineCOGOOperationType opType) {
      SurveyPointsDataName pname = DataName as SurveyPointsDataName;
      if (null == pname) {
        return false;
      }
      try {
        // the survey point name needlessly assumes the "correct" location is the FIRST PointGroup row in the grid 
        // (note it will be a survey point) regardless of which one is actually active/selected 
        // the problem is the PointGroup object is only built by relying on this value	
        // so in this situation we need to parse here to create the correct point group for the task 

        SurveyEngine engine = GetSurveyEngine();
        // GetSurveyEngine returns null when no engine serves this feature source; that ends the
        // command.
        if (null == engine) {
          return false;
        }

        // Fails when the view is read-only or the engine has gone.
        if (!MakeWritable()) {
          return false;
        }

        SurveyProject project = null;
        if (!string.IsNullOrEmpty(pname.Project)) {
          project = engine.Project(pname.Project);
        }

        Autodesk.Gis.Map.Survey.Survey survey = null;
        if (!string.IsNullOrEmpty(pname.Survey)) {
          survey = engine.Survey(pname.Survey, project.ObjectId);
        }

        SurveyPointGroup pointGroup = null;
        if (!string.IsNullOrEmpty(pname.PointGroup)) {
          if (survey != null) {
            pointGroup = engine.PointGroup(pname.PointGroup, project.ObjectId, survey.ObjectId);
          }
          else {
            pointGroup = engine.PointGroup(pname.PointGroup, project.ObjectId);
          }
        }
        // Each of pointGroup, survey and project may still be null here when the name leaves that
        // part empty. AddPoint receives them as they are, after the active drawing window has been
        // given focus.
        Module1.acedGraphScr();
        IntPtr hwnd = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Window.Handle;
        Module1.SetFocus((HWND__*)hwnd.ToPointer());

        engine.AddPoint(pointGroup, project, survey, opType);
      }
      catch (Exception ex) {
        // Any failure becomes an error-stack message and a false result.
        GridUtil.PushErrorStack(ex.Message);
        return false;
      }
      return true;
    }

    /// <summary>
    /// copy selected rows to clipboard
    /// </summary>
    /// <returns></returns>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    public virtual bool CopySelectedPoints() {
      // With nothing selected the method returns false and leaves the engine clipboard untouched.
      if (SelectCount() < 1) {
        return false;
      }
      if (null == DataName) {
        return false;
      }

      SurveyEngine engine = GetSurveyEngine();
      if (null == engine) {
        return false;
      }
      // The clipboard is cleared before any row is added, so a failure partway through leaves only
      // the rows already added.
      engine.ClearClipboard();

      Exception exception = null;
      object objectId = null;
      ClipboardItem clipboardItem = null;
      try {
        foreach (int rowIndex in SelectEnumerator()) {
          // Rows whose object id is null are skipped. The value goes through its string form to a
          // long, so "42" becomes 42.
          objectId = GetPropertyValue(rowIndex, SurveyEngine.OBJECT_ID_COL_NAME);
          if (null != objectId) {
            clipboardItem = new ClipboardItem(SurveyEngineObjectType.Point, Convert.ToInt64(objectId.ToString()));
            engine.AddToClipboard(clipboardItem);
          }
        }
      }
      catch (Exception exc) {
        exception = exc;
        GridUtil.PushErrorStack(exception.Message);
        return false;
      }

      return true;
    }

    /// <summary>
    ///  remove selected rows from Point Group
    /// </summary>
    /// <returns></returns>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    public virtual bool RemoveSelectedPoints() {
      if (SelectCount() < 1) {
        return false;
      }

      SurveyPointsDataName pname = DataName as SurveyPointsDataName;
      if (null == pname) {
        return false;
      }

      SurveyEngine engine = GetSurveyEngine();
      if (engine == null) {
        return false;
      }

      SurveyProject project = null;
      Autodesk.Gis.Map.Survey.Survey survey = null;
      SurveyPointGroup pointGroup = null;
      // Same scope resolution as the constructor, but done afresh from the current data name.
      if (!string.IsNullOrEmpty(pname.Project)) {
        project = engine.Project(pname.Project);
      }
      if (!string.IsNullOrEmpty(pname.Survey)) {
        survey = engine.Survey(pname.Survey, project.ObjectId);
      }
      if (!string.IsNullOrEmpty(pname.PointGroup)) {
        if (survey != null) {
          pointGroup = engine.PointGroup(pname.PointGroup, project.ObjectId, survey.ObjectId);
        }
        else {
          pointGroup = engine.PointGroup(pname.PointGroup, project.ObjectId);
        }
      }
      else if (pname.ShowUnclassifiedPoints) {
        if (survey != null) {
          pointGroup = survey.UnclassifiedPointGroup;
        }
        else if (project != null) {
          pointGroup = project.UnclassifiedPointGroup;
        }
      }

      bool bRet = false;
      try {
        // The confirmation dialog is loaded from a resource. Any result other than 1001 returns
        // false before anything changes.
        if (1001 != Autodesk.Windows.TaskDialog.CreateFromFile(new Uri("/Autodesk.Gis.Map.Survey.Resource;component/TaskDialogs.xaml", UriKind.RelativeOrAbsolute), "Survey.RemovePoints", null).Show()) {
          return false;
        }

        // Keys collect distinct ids and the values are unused. Rows with ids 5, 5 and 7 yield {5,
        // 7}, in no defined order.
        Hashtable hashtable = new Hashtable();
        foreach (int rowIndex in SelectEnumerator()) {
          object objectId = GetPropertyValue(rowIndex, "ObjectId");
          if (null != objectId) {
            hashtable[Convert.ToInt64(objectId.ToString())] = null;
          }
        }

        if (hashtable.Count != 0) {
          long[] objectIds = new long[hashtable.Count];
          hashtable.Keys.CopyTo(objectIds, 0);
          // Points are removed from the most specific scope present: point group, then survey,
          // then project. If all three are null, nothing is removed, but the selection is still
          // cleared and the engine saved.
          if (pointGroup != null)
          {
            engine.RemovePoints(pointGroup, objectIds);
          }
          else if (survey != null) {
            engine.RemovePoints(survey, objectIds);
          }
          else if (project != null) {
            engine.RemovePoints(project, objectIds);
          }
        }

        // clear pickfirst, since we may have pickfirst selection with just 
        // one row highlighted
        Storage.SelSetManager.ClearPickfirst();
        // Pickfirst and the selection set are both cleared, because a pickfirst selection can
        // cover a single highlighted row.
        Storage.SelSetManager.SelectClear();

        // Save runs even when no ids were found, but visibility is refreshed only when some points
        // were removed.
        engine.Save();
        bRet = true;
        if (hashtable.Count != 0) {
          engine.RefreshVisibility();
        }
      }
      catch (Exception ex) {
        GridUtil.PushErrorStack(ex.Message);
        // Returns bRet, so a failure in RefreshVisibility after a successful save still reports
        // true, while earlier failures report false.
        return bRet;
      }

      return bRet;
    }

    /// <summary>
    /// delete selected points
    /// </summary>
    /// <returns></returns>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    public virtual bool DeleteSelectedPoints() {
      if (SelectCount() < 1) {
        return false;
      }

      SurveyPointsDataName pname = DataName as SurveyPointsDataName;
      if (null == pname) {
        return false;
      }

      SurveyEngine engine = GetSurveyEngine();
      if (engine == null) {
        return false;
      }

      bool bRet = false;
      try {
        // Unlike removal, deletion first requires a writable view.
        if (!MakeWritable()) {
          return false;
        }

        if (1001 != Autodesk.Windows.TaskDialog.CreateFromFile(new Uri("/Autodesk.Gis.Map.Survey.Resource;component/TaskDialogs.xaml", UriKind.RelativeOrAbsolute), "Survey.DeletePoints", null).Show()) {
          return false;
        }

        Hashtable hashtable = new Hashtable();
        foreach (int rowIndex in SelectEnumerator()) {
          object objectId = GetPropertyValue(rowIndex, "ObjectId");
          if (null != objectId) {
            hashtable[Convert.ToInt64(objectId.ToString())] = null;
          }
        }

        if (hashtable.Count != 0) {
          long[] objectIds = new long[hashtable.Count];
          hashtable.Keys.CopyTo(objectIds, 0);

          // Deletion is by id alone, whatever point group or survey the view is showing.
          engine.DeletePoints(objectIds);
        }

        bRet = true;
      }
      catch (Exception ex) {
        GridUtil.PushErrorStack(ex.Message);
        return bRet;
      }

      return bRet;
    }

    /// <summary>
    /// paste points to a Point Group from clipboard selection
    /// </summary>
    /// <returns></returns>
    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    public virtual bool PastePoints() {

      SurveyPointsDataName pname = DataName as SurveyPointsDataName;
      if (null == pname) {
        return false;
      }

      SurveyEngine engine = GetSurveyEngine();
      // Pasting needs an engine and a non-empty clipboard holding points; otherwise the method
      // returns false without resolving any scope.
      if ((engine != null) && (!engine.IsClipboardEmpty) && (engine.ClipboardType == SurveyEngineObjectType.Point)) {

        SurveyProject project = null;
        Autodesk.Gis.Map.Survey.Survey survey = null;
        SurveyPointGroup pointGroup = null;
        if (!string.IsNullOrEmpty(pname.Project)) {
          project = engine.Project(pname.Project);
        }
        if (!string.IsNullOrEmpty(pname.Survey)) {
          survey = engine.Survey(pname.Survey, project.ObjectId);
        }
        if (!string.IsNullOrEmpty(pname.PointGroup)) {
          if (survey != null) {
            pointGroup = engine.PointGroup(pname.PointGroup, project.ObjectId, survey.ObjectId);
          }
          else {
            pointGroup = engine.PointGroup(pname.PointGroup, project.ObjectId);
          }
        }
        else if (pname.ShowUnclassifiedPoints) {
          return false;
        }

        // Passing this check means project is non-null whenever survey and pointGroup are both
        // null, which the destination choice below relies on.
        if (project == null && survey == null && pointGroup == null) {
          return false;
        }

        bool bRet = false;
        try {
          // Only point items are taken, and duplicate ids collapse to one key.
          Hashtable hashtable = new Hashtable();
          ClipboardItem[] items = engine.Clipboard;
          for (int index = 0; index < items.Length; ++index) {
            ClipboardItem itemSelected = items[index];
            if (itemSelected.Type == SurveyEngineObjectType.Point) {
              hashtable[itemSelected.Id] = null;
            }
          }

          if (hashtable.Count != 0) {
            // The destination is the named group if there is one, otherwise the survey's
            // unclassified group, otherwise the project's.
            SurveyPointGroup destinationPointGroup = 
              pointGroup ?? (survey != null ? survey.UnclassifiedPointGroup : project.UnclassifiedPointGroup);
            if (destinationPointGroup != null) {
              long[] objectIds = new long[hashtable.Count];
              hashtable.Keys.CopyTo(objectIds, 0);
              engine.CopyReferencePointsTo(objectIds, destinationPointGroup, true);
            }

            // Save, refresh and highlight run only when at least one point id was on the
            // clipboard. bRet is set before the refresh, so a failure after the save still reports
            // true.
            engine.Save();
            bRet = true;
            engine.RefreshVisibility();
            engine.HighlightClipboardPointItems();
          }
        }
        catch (Exception ex) {
          // The exception is swallowed after its message is pushed; the result is whatever bRet
          // holds.
          GridUtil.PushErrorStack(ex.Message);
        }

        return bRet;
      }

      return false;
    }

    #endregion

    #region Client Side Event Handling
    /// <summary>
    /// <para>
    /// Tells whether there is anything on the clipboard to paste.  It
    /// updates the task when the clipboard updates through this property
    /// managed code function.
    /// </para>
    /// </summary>
    public virtual bool CanPaste {
      [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
      get {
        // Unlike PastePoints, this uses the scope cached at construction and refuses every
        // ungrouped view, so the two can disagree after the data name changes.
        SurveyPointsDataName pname = DataName as SurveyPointsDataName;
        if (null == pname) {
          return false;
        }

        SurveyEngine engine = GetSurveyEngine();
        if (null == engine) {
          return false;
        }

        if (!pname.ShowUnclassifiedPoints &&
            (!engine.IsClipboardEmpty) && (engine.ClipboardType == SurveyEngineObjectType.Point)) {
          // A view with no cached project, survey or group has nowhere to paste.
          if (m_project == null && m_survey == null && m_pointGroup == null)
            return false;

          return true;
        }

        return false;
      }
    }

    /// <summary>
    /// <para>
    /// Tells whether there is anything that is selected and can be removed.
    /// It updates the task when the selection changes through
    /// this property managed code function.
    /// </para>
    /// </summary>
    public virtual bool CanRemove {
      [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
      get {
        // True whenever a data name and engine exist, whether or not any row is selected. The only
        // other refusal is an ungrouped view with no cached scope.
        SurveyPointsDataName pname = DataName as SurveyPointsDataName;
        if (null == pname) {
          return false;
        }
        if (null == GetSurveyEngine()) {
          return false;
        }

        if (m_project == null && m_survey == null && m_pointGroup == null && pname.ShowUnclassifiedPoints)
          return false;

        return true;
      }
    }


    #endregion
    #endregion


    #region IDataViewSurvey implementation

    /// <summary>
    /// The view itself supplies the survey interface.
    /// </summary>
    public override IDataViewSurvey ISurvey {
      get {
        return this;
      }
    }

    public unsafe void SurveyEngine_OnDataStoreUngroupedPointsModified(SurveyEngine engine) {
      // Because the local is fixed at true, only a view built with ShowUnclassifiedPoints and no
      // project, survey or group reloads. It also needs an open session, and the event must come
      // from its own engine.
      bool bShowUnclassifiedPoints = true;

      if (m_pSession != null && engine != null) {
        if (m_engine != null && engine == m_engine &&
            m_bShowUnclassifiedPoints == bShowUnclassifiedPoints &&
            m_pointGroup == null && m_survey == null && m_project == null) {

          // release semaphore ownership on datasession
          ReleaseSession();

          // fire reload needed event 
          raise_ReloadNeeded();
        }
      }
    }

    /// <summary>
    /// The engine has deleted, removed or copied points (the Delete point item's deletion runs in the command it
    /// sends, after the click): the view reads the store again. A refresh of the display changes no point.
    /// </summary>
    public void SurveyEngine_OnEndHeavyOperation(object sender, HeavyOperationEventArgs e) {
      if (e.Action != HeavyOperationType.Refresh)
        raise_ReloadNeeded();
    }

    public unsafe void SurveyEngine_OnSurveyEngineToBeRemoved(SurveyEngine engine) {
      // The view's own engine is going away, so the session is released before Destroyed is
      // raised. The handlers are not detached here; that is left to disposal.
      if (m_pSession != null && engine != null) {
        if (m_engine!= null && engine == m_engine) {

          // release semaphore ownership on datasession
          ReleaseSession();

          // fire destroy event 
          raise_Destroyed();
        }
      }
    }
    #endregion

    [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
    public override bool MakeWritable() {
      // The read-only check comes first; a writable view also needs a live engine.
      if (IsReadOnly()) {
        return false;
      }

      return null != GetSurveyEngine();
    }

    /// <summary>
    /// Survey point views do not offer search-to-select.
    /// </summary>
    public override bool SupportsSearchToSelect {
      [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
      get { return false; }
    }

    #region Utility functions
    protected void SetVisibleName() {
      // Display strings come from the AcMapDataGridUI resources that sit in this class's namespace
      // and assembly.
      System.Resources.ResourceManager resmgr = new System.Resources.ResourceManager(this.GetType().Namespace + ".AcMapDataGridUI", this.GetType().Assembly);
      SurveyPointsDataName data = DataName;
      string projectName = data.Project;
      bool bShowUnclassifiedPoints = data.ShowUnclassifiedPoints;
      string surveyName = data.Survey;
      string pointGroupName = data.PointGroup;

      // With no project, the name is either ungrouped or all points. With a project, a named point
      // group shows its own name, otherwise unclassified or all points. Example: Project "P",
      // PointGroup "G" shows "G".
      if (string.IsNullOrEmpty(projectName)) {
        if (bShowUnclassifiedPoints) {
          VisibleName = resmgr.GetString("StringSurveyUngroupedPoints");
        }
        else {
          VisibleName = resmgr.GetString("StringSurveyAllPoints");
        }
      }
      else {
        // The survey and no-survey branches choose names by the same rules.
        if (string.IsNullOrEmpty(surveyName)) {
          if (string.IsNullOrEmpty(pointGroupName)) {
            if (bShowUnclassifiedPoints) {
              VisibleName = resmgr.GetString("StringSurveyUnclassifiedPoints");
            }
            else {
              VisibleName = resmgr.GetString("StringSurveyAllPoints");
            }
          }
          else {
            VisibleName = pointGroupName;
          }
        }
        else {
          if (string.IsNullOrEmpty(pointGroupName)) {
            if (bShowUnclassifiedPoints) {
              VisibleName = resmgr.GetString("StringSurveyUnclassifiedPoints");
            }
            else {
              VisibleName = resmgr.GetString("StringSurveyAllPoints");
            }
          }
          else {
            VisibleName = pointGroupName;
          }
        }
      }
    }

    private SurveyEngine GetSurveyEngine() {
      SurveyEngine engine = null;
      // Takes the first registered engine whose feature source id name equals the data name's
      // feature source, or null if none matches; every caller treats null as failure.
      foreach (SurveyEngine pEngine in SurveyEngine.SurveyEngines) {
        if (pEngine.FeatureSourceId.Name == DataName.FeatureSource) {
          engine = pEngine;
          break;
        }
      }
      return engine;
    }

    #endregion

    /// <summary>
    /// Both branches detach the engine handlers and then dispose the base. The finally blocks
    /// ensure the base is disposed even if the detach throws.
    /// </summary>
    protected override void Dispose([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool disposing) {
      if (disposing) {
        try {
          ManagedDestruct();
        }
        finally {
          base.Dispose(true);
        }
      } else {
        try {
          ManagedDisposeImpl();
        }
        finally {
          base.Dispose(false);
        }
      }
    }
  }
}
