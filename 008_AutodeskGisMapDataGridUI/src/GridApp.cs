using System;
using System.Collections.Generic;
using System.Text;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Gis.Map.UI;
using Autodesk.AutoCAD.Windows;
using System.Drawing;
using Quadator = Autodesk.AutoCAD.ApplicationServices.Application;
using Autodesk.Gis.Map;
using Autodesk.Gis.Map.Constants;
using Autodesk.Gis.Map.DataGrid.UI.Filtering;
using Autodesk.Gis.Map.Project;
using Autodesk.Gis.Map.DataGrid.UI.GridView;
using Autodesk.Gis.Map.DataGrid.UI.GridControl;
using System.Drawing.Imaging;

namespace Autodesk.Gis.Map.DataGrid.UI
{
  /// <summary>
  /// Class GridApp implements IExtensionApplication
  /// </summary>
  public partial class GridApp : IExtensionApplication
  {
    private static PaletteSet m_ps = null;
    private static GridForm m_pForm = null;
    /// <summary>
    /// Storage is keyed by the native document pointer, so each open drawing has one entry that is
    /// added on first use and removed when the drawing is destroyed.
    /// </summary>
    private static readonly Dictionary<IntPtr, DocumentStorage> m_dictDocStorage = new Dictionary<IntPtr, DocumentStorage>();
    private static unsafe MapProjectEventHandler* m_pMapProjectHandler = null;

    static int m_knMinPaletteHeight = 100;
    static int m_knMinPaletteWidth = 300;


    /// <summary>
    /// Callback function handling document activation event. The function synchronizes
    /// the data tree and grid view selection in dialog box DCL palette with that of the map
    /// document and application when another document is made the current one.
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"> Event args for the DocumentActivated event</param>
    public void OnDocumentActivated(System.Object sender, DocumentCollectionEventArgs e)
    {
      // This rebinds the form to the newly active drawing's storage and restores its current data
      // view. It creates the storage if this drawing has none yet.
      SetFormStorage(GetCreateStorage(e.Document));
      // The palette is hidden while the last drawing closes. It is shown again when the next
      // drawing becomes active.
      if (bDocDestroyedAndWasVisible)
      {
        bDocDestroyedAndWasVisible = false;
        if (m_ps != null && !m_ps.Visible)
          m_ps.Visible = true;
      }
    }

    /// <summary>
    /// This is set only when the palette was visible as the last drawing closed, and it is cleared
    /// on the next activation.
    /// </summary>
    private static bool bDocDestroyedAndWasVisible = false;
    /// <summary>
    /// Callback function handling document destruction event. The function releases
    /// the storage kept for the document and hides the palette when the last document
    /// is about to be destroyed.
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"> Event args for the DocumentToBeDestroyed event</param>
    public void OnDocumentToBeDestroyed(System.Object sender, DocumentCollectionEventArgs e)
    {
      bool bContinue = true;
      IntPtr pDoc = e.Document.UnmanagedObject;
      if (m_dictDocStorage.ContainsKey(pDoc))
      {
        DocumentStorage pStorage = m_dictDocStorage[pDoc];
        // The form is detached before the storage is disposed, so it never keeps a reference to
        // disposed storage.
        if (m_pForm != null && m_pForm.Storage == pStorage)
          SetFormStorage(null);

        m_dictDocStorage.Remove(pDoc);

        if (null != pStorage)
          pStorage.Dispose();
      }

      // At this point the closing drawing is still counted, so a count of 1 means no drawings will
      // remain.
      if (Quadator.DocumentManager.Count == 1)
        if (m_ps != null && m_ps.Visible == bContinue)
        {
          bDocDestroyedAndWasVisible = true;
          m_ps.Visible = false;
        }
    }


    /// <summary>
    /// Get string from resource file with specified identifier.
    /// </summary>
    /// <param name="id"> the resource string id. </param>
    /// <returns> The string resource content. </returns>
    public static string GetGridResString(string id)
    {
      // This returns an empty string before the form exists, so prompts issued early are blank
      // rather than failing.
      if (null == m_pForm)
        return "";
      return m_pForm.GetResString(id);
    }

    /// <summary>
    /// Get icon from resource file with specified identifier.
    /// </summary>
    /// <param name="id"> the resource string id. </param>
    /// <returns> The icon resource object. </returns>
    public static System.Drawing.Icon GetGridResIcon(string id)
    {
      if (null == m_pForm)
        return null;
      return m_pForm.GetResIcon(id);
    }


    /// <summary>
    /// Implements command "MapDataTable", it is the same as command "MapDataGrid" and retained for backward
    /// compatibility.
    /// </summary>
    [CommandMethod("MapDataTable", CommandFlags.Redraw)]
    public static void DataTableCmd()
    {
      DataGridCmd();
    }

    /// <summary>
    /// Implements command "+MapDataTable" used to update data shown up in the grid view. It is an 
    /// interactive version. If there is a selection set in current layer, data of objects in the
    /// selection set would be loaded into grid view, otherwise data of all objects in the layer will 
    /// be loaded. 
    /// Note: it is the same as command "+MapDataGrid" and retained for backward compatibility.
    /// </summary>
    [CommandMethod("+MapDataTable", CommandFlags.Redraw)]
    public static void DataTableDataCmd()
    {
      DataGridDataCmd();
    }

    /// <summary>
    /// Implements Command "MapDataGrid" used to show/hide the data grid view and tree control.
    /// Toolbar "Data Tables" in the palette enables user to do the following:
    /// The  Save buttons saves data for the currently selected records.
    /// The  Query button allows user to construct a query in the resulting dialog box; only objects
    /// that meet such query will have their data shown in the grid view.
    /// The  UnQuery button clears the query keeping it in place. Processing a query then reloads data
    /// from the active layer.
    /// The  Configure button allows user to customize grid view display for fields - width, order and 
    /// visibility.
    /// The  AutoSave button turns AutoSave mode on or off.
    /// The  Auto Scale button turns AutoScale mode on or off.
    /// The  Geometry button turns Geometry mode on or off.
    /// The  Exit button closes the grid view and gree control and hides the palette.
    /// The Pick button allows user to pick an object on the drawing and its data would be loaded into
    /// grid view.
    /// </summary>
    [CommandMethod("MapDataGrid", CommandFlags.Redraw)]
    public static void DataGridCmd()
    {
      if (m_ps == null)
        return;

      if (m_ps.Visible)
        m_ps.Visible = false;
      else
      {
        // The table is preselected from a layer only when a pickfirst layer is found. Otherwise
        // the palette opens showing its previous selection.
        String sPickLayer = GetPickfirstLayer();

        if ((null != sPickLayer))
        {
          DocumentStorage pStorage = GetCreateStorage(Quadator.DocumentManager.MdiActiveDocument);
          // Assigning is skipped when the storage is unchanged, so the current binding is not
          // reset.
          if (m_pForm.Storage != pStorage)
            m_pForm.Storage = pStorage;
          m_pForm.SelectData(null, null, null, sPickLayer);
        }

        ShowPalette();
      }
    }

    /// <summary>
    /// Implements command "+MapDataGrid" used to update data shown up in the grid view. It is an 
    /// interactive version. If there is a selection set in current layer, data of objects in the
    /// selection set would be loaded into grid view, otherwise data of all objects in the layer will 
    /// be loaded.
    /// </summary>
    [CommandMethod("+MapDataGrid", CommandFlags.Redraw)]
    public static void DataGridDataCmd()
    {
      // There is no null check on the active document, so this command assumes a drawing is open.
      Editor pEditor = Quadator.DocumentManager.MdiActiveDocument.Editor;

      string sSchemaName = null, sClassName = null, sLayerName = null, sFactoryName = null;

      // The prompts are chained so that cancelling any one of them skips the rest. The layer name
      // then stays null and nothing is loaded.
      PromptResult pr = pEditor.GetString(GetGridResString("StringMapDataGridCmdPromptFeatureSource"));
      if (pr.Status == PromptStatus.OK)
      {
        sFactoryName = pr.StringResult;
        pr = pEditor.GetString(GetGridResString("StringMapDataGridCmdPromptFeatureSchema"));
        if (pr.Status == PromptStatus.OK)
        {
          sSchemaName = pr.StringResult;
          pr = pEditor.GetString(GetGridResString("StringMapDataGridCmdPromptClass"));
          if (pr.Status == PromptStatus.OK)
          {
            sClassName = pr.StringResult;
            pr = pEditor.GetString(GetGridResString("StringMapDataGridCmdPromptLayer"));
            if (pr.Status == PromptStatus.OK)
              sLayerName = pr.StringResult;
          }
        }
      }

      if (null != sLayerName)
      {
        // When every answer is empty, the command falls back to the pickfirst layer. With no
        // pickfirst layer, the empty names are passed on unchanged.
        if (String.IsNullOrEmpty(sSchemaName) && String.IsNullOrEmpty(sClassName)
              && String.IsNullOrEmpty(sFactoryName) && String.IsNullOrEmpty(sLayerName))
        {
          String sPickLayer = GetPickfirstLayer();

          if ((null != sPickLayer))
            sLayerName = sPickLayer;
        }

        DocumentStorage pStorage = GetCreateStorage(Quadator.DocumentManager.MdiActiveDocument);
        if (m_pForm.Storage != pStorage)
          m_pForm.Storage = pStorage;
        m_pForm.SelectData(sFactoryName, sSchemaName, sClassName, sLayerName);
        ShowPalette();
      }
    }

    /// <summary>
    /// Implements command "MapSurveyPointsTable" used to show/hide the data grid view with Survey Points;
    /// </summary>
    [CommandMethod("MapSurveyPointsTable", CommandFlags.Redraw)]
    public static void DataGridSurveyPointsCmd()
    {
      if (m_ps == null)
        return;

      if (m_ps.Visible)
        m_ps.Visible = false;
      else
      {
        ShowPalette();
      }
    }

    /// <summary>
    /// Implements command "+MapSurveyPointsTable" used to update Survey Points data in the data grid view.
    /// </summary>
    [CommandMethod("+MapSurveyPointsTable", CommandFlags.Redraw)]
    public static void DataGridSurveyPointsDataCmd()
    {
      Editor pEditor = Quadator.DocumentManager.MdiActiveDocument.Editor;

      string sLayerName = null, sFactoryName = null, sProject = null, sSurvey = null;
      bool showUnclassifiedPoints = false;

      // Unlike the data-grid prompts, each of these prompts is independent. A cancelled answer
      // leaves that value null and the command still loads and shows the palette.
      PromptResult pr = pEditor.GetString("\n" + GetGridResString("StringMapDataGridSurveyPointsCmdPromptFeatureSource"));
      if (pr.Status == PromptStatus.OK)
        sFactoryName = pr.StringResult;
      pr = pEditor.GetString("\n" + GetGridResString("StringMapDataGridSurveyPointsCmdPromptProject"));
      if (pr.Status == PromptStatus.OK)
        sProject = pr.StringResult;

      pr = pEditor.GetString("\n" + GetGridResString("StringMapDataGridSurveyPointsCmdPromptSurvey"));
      if (pr.Status == PromptStatus.OK)
        sSurvey = pr.StringResult;

      pr = pEditor.GetString("\n" + GetGridResString("StringMapDataGridSurveyPointsCmdPromptPointGroup"));
      if (pr.Status == PromptStatus.OK)
        sLayerName = pr.StringResult;

      pr = pEditor.GetString("\n" + GetGridResString("StringMapDataGridSurveyPointsCmdPromptShowUnclassifiedPoints"));
      if (pr.Status == PromptStatus.OK)
      {
        // Any answer other than exactly "0" turns unclassified points on, including an empty
        // answer.
        showUnclassifiedPoints = pr.StringResult != "0";
      }

      DocumentStorage pStorage = GetCreateStorage(Quadator.DocumentManager.MdiActiveDocument);
      if (m_pForm.Storage != pStorage)
        m_pForm.Storage = pStorage;
      m_pForm.SelectSurveyPointData(sFactoryName, sProject, sSurvey, sLayerName, showUnclassifiedPoints);
      ShowPalette();
    }


    /// <summary>
    /// The data view is cleared before the storage is switched, so the form never shows one
    /// drawing's view over another drawing's storage. A null storage leaves the form with no view.
    /// If the storage has no current data name, no view is rebuilt.
    /// </summary>
    private static void SetFormStorage(DocumentStorage storage)
    {
      if (m_pForm != null && m_pForm.Storage != storage)
      {
        m_pForm.DataView = null;
        m_pForm.Storage = storage;
        if (null != storage)
        {
          QualifiedDataName qName = storage.CurrentDataName;
          if (null != qName)
            m_pForm.DataView = storage.CreateDataView(qName);
        }
      }
    }

    private static DocumentStorage GetCreateCurrentStorage()
    {
      return GetCreateStorage(Quadator.DocumentManager.MdiActiveDocument);
    }

    /// <summary>
    /// This returns null for a null document. Otherwise it returns the existing storage or creates
    /// and registers new storage, so repeated calls for one drawing share a single instance.
    /// </summary>
    private static DocumentStorage GetCreateStorage(Document doc)
    {
      DocumentStorage res = null;
      if (null != doc)
      {
        IntPtr pDoc = doc.UnmanagedObject;
        if (m_dictDocStorage.ContainsKey(pDoc))
          res = m_dictDocStorage[pDoc];
        else
        {
          res = new DocumentStorage(doc);
          m_dictDocStorage.Add(pDoc, res);
        }
      }

      return res;
    }
  }
}
