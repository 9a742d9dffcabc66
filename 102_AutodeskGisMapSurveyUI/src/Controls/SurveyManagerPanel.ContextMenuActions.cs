/*
 * Runs the commands of the survey tree's context menu: zoom, create objects and points, rename,
 * remove, copy, paste and import. Each handler reads the selected TreeNode's Tag as a
 * SurveyTreeElement and switches on its Type. BaseObject and IsPointsElement then decide which
 * ActiveSurveyEngine call applies, if any. Copy fills the engine clipboard from CopyNodeContent,
 * and paste reads that clipboard back through PasteContentToNode, which copies objects in the
 * engine and mirrors the new ones into trSurvey. Most handlers return early when no node is
 * selected or no engine is active, and report caught exceptions through DataConnectUtils instead
 * of rethrowing them.
 */
namespace Autodesk.Gis.Map.Survey.UI.Controls
{
  #region Using Directives

  using System;
  using System.Text;
  using System.Windows.Forms;
  using System.Collections;
  using System.Collections.Generic;

  using Autodesk.AutoCAD.ApplicationServices;
  using Autodesk.AutoCAD.EditorInput;
  using Autodesk.AutoCAD.DatabaseServices;
  using Autodesk.AutoCAD.Windows;

  using OSGeo.MapGuide;

  using QuadatorApp = Autodesk.AutoCAD.ApplicationServices.Application;
  using TaskDialog = Autodesk.Windows.TaskDialog;
  using AcSurveyWrapper = Autodesk.Gis.Map.Survey;
  using AcSurveyUI = Autodesk.Gis.Map.Survey.UI.Utils;
  using AcCoordSys = Autodesk.Gis.Map.Survey.UI.Utils.SvCoordSysUtils;
  using AcDC = Autodesk.Gis.Map.DataConnect;
  using Autodesk.Gis.Map.DataConnect;
  using Autodesk.Gis.Map.DataConnect.UI;
  using Autodesk.Gis.Map.Survey.Resources;
  using Autodesk.Gis.Map.Survey.ImportExport;
  using static Autodesk.Gis.Map.Shared.NativeMethods;
  using Autodesk.Gis.Map.ToolUtils;
  using Autodesk.Gis.Map.UI;

  #endregion

  public partial class SurveyManagerPanel : UserControl
  {
    #region tree view context menu routines
    /// <summary>
    /// Zooms to the selected node's object in two phases. It first builds a transform from the data
    /// store coordinate system to the map's current coordinate system and stores it on the engine
    /// as the "coordsyszoom" extended property. It then picks a ZoomTo overload from the node type.
    /// </summary>
    private void tsmrZoomTo_Click(object sender, EventArgs e)
    {
      TreeNode selectedNode = trSurvey.SelectedNode;

      // Both a selected node and an active engine are needed; otherwise the click does nothing.
      if (selectedNode == null || ActiveSurveyEngine == null) return;

      MgCoordinateSystem coordSys = null;
      try
      {
        // Without a data store coordinate system there is nothing to transform from, so no zoom
        // happens at all.
        coordSys = this.DataStoreCoordSys;
        if (coordSys == null)
          return;

        // Only the first element of the returned pair is used here, as the map's coordinate system
        // code; a missing or empty code also aborts the zoom silently.
        string[] chdCsCodeWktPair = DataConnectUtils.GetMapCurrentCoordinateSystem();
        if (chdCsCodeWktPair == null || chdCsCodeWktPair.Length == 0 || string.IsNullOrEmpty(chdCsCodeWktPair[0]))
          return;
        string wktCs = CoordSysUtils.CheckForSupportedWktBasedCoordsys(chdCsCodeWktPair[0]);

        // The code and its checked WKT form resolve to the dictionary coordinate system that the
        // transform targets.
        MgCoordinateSystem dictCs = AcCoordSys.CsCodeToMentorCode(chdCsCodeWktPair[0], wktCs);
        MgCoordinateSystemTransform mgTransform = AcCoordSys.CoordinateSystemFactory.GetTransform(coordSys, dictCs);
        AcSurveyUI.CoordUnitsConverter clCoordConverter = new AcSurveyUI.CoordUnitsConverter(mgTransform);
        // The converter is stored before any zoom call below. If building it throws, the catch
        // resets the property to null and leaves the handler, so no zoom runs with a partial
        // setup.
        this.ActiveSurveyEngine.SetExtendedProperty("coordsyszoom", clCoordConverter);
      }
      catch (Exception ex)
      {
        DataConnectUtils.PushErrorException(ex);
        ActiveSurveyEngine.SetExtendedProperty("coordsyszoom", null);
        return;
      }

      // The running command is cancelled only after the transform is in place, so an early return
      // or failure above leaves the current command untouched.
      QuadatorSurveyCommands.CancelCurrentQuadatorCommand();

      AcSurveyUI.SurveyTreeElement ste = selectedNode.Tag as AcSurveyUI.SurveyTreeElement;

      switch (ste.Type)
      {
        // A database node only zooms when it has no BaseObject. Its points element zooms through
        // the null point group overload, selected by the cast, and the plain database node zooms
        // to the layer.
        case SurveyObjectType.Database:
          if (ste.BaseObject == null)
          {
            if (ste.IsPointsElement)
              ActiveSurveyEngine.ZoomTo((AcSurveyWrapper.SurveyPointGroup)null);
            else
              ActiveSurveyEngine.ZoomToLayer();
          }
          break;

        // Projects and surveys zoom only from their own node; their points element child does
        // nothing here.
        case SurveyObjectType.Project:
          {
            AcSurveyWrapper.SurveyProject prj = ste.BaseObject as AcSurveyWrapper.SurveyProject;
            if (prj != null && !ste.IsPointsElement)
              ActiveSurveyEngine.ZoomTo(prj, false);
          }
          break;

        case SurveyObjectType.Survey:
          {
            AcSurveyWrapper.Survey surv = ste.BaseObject as AcSurveyWrapper.Survey;
            if (surv != null && !ste.IsPointsElement)
              ActiveSurveyEngine.ZoomTo(surv, false);
          }
          break;

        // Point groups zoom whether or not the node is a points element.
        case SurveyObjectType.PointGroup:
          {
            AcSurveyWrapper.SurveyPointGroup pg = ste.BaseObject as AcSurveyWrapper.SurveyPointGroup;
            if (pg != null)
              ActiveSurveyEngine.ZoomTo(pg);
          }
          break;
      } //switch
    }

    /// <summary>
    /// Creates a child object under the selected node. A project is created under the database
    /// node, and a point group under a project or survey. In both cases the new node is then
    /// selected and put into label edit so it can be renamed at once.
    /// </summary>
    private void tsmrNewObject_Click(object sender, EventArgs e)
    {
      try
      {
        TreeNode selectedNode = trSurvey.SelectedNode;

        if (selectedNode == null || ActiveSurveyEngine == null) return;

        AcSurveyUI.SurveyTreeElement ste = selectedNode.Tag as AcSurveyUI.SurveyTreeElement;
        switch (ste.Type)
        {
          case SurveyObjectType.Database:
            // Only the plain database node creates projects; its points element and database nodes
            // that carry a BaseObject are ignored.
            if (ste.BaseObject == null && !ste.IsPointsElement)
            { //Create new Survey Project
              AcSurveyWrapper.SurveyProject project = ActiveSurveyEngine.CreateNewProjectDefinition();
              // If adding to the tree yields no node, the project is still created but nothing is
              // selected or edited.
              TreeNode projectNode = AddProjectToTree(selectedNode, project);
              if (projectNode != null)
              {
                trSurvey.SelectedNode = projectNode;
                projectNode.BeginEdit();
              }
            }
            break;

          case SurveyObjectType.Project:
            {
              AcSurveyWrapper.SurveyProject prj = ste.BaseObject as AcSurveyWrapper.SurveyProject;
              if (prj != null && !ste.IsPointsElement)
              { //Create new Point Group

                // The order matters: the group gets a unique name and is assigned to the project,
                // then added to the engine and saved. Only after that is it shown in the tree.
                AcSurveyWrapper.SurveyPointGroup pg = ActiveSurveyEngine.NewPointGroup();
                pg.Name = ActiveSurveyEngine.GenerateUniqueName(SurveyObjectType.PointGroup);
                prj.AssignNewPointGroup(pg);
                ActiveSurveyEngine.Add(pg);
                pg.Save();

                TreeNode pgNode = AddPointGroupToTree(selectedNode, pg);
                if (pgNode != null)
                {
                  trSurvey.SelectedNode = pgNode;
                  pgNode.BeginEdit();
                }
              }
            }
            break;

          case SurveyObjectType.Survey:
            {
              AcSurveyWrapper.Survey svy = ste.BaseObject as AcSurveyWrapper.Survey;
              if (svy != null && !ste.IsPointsElement)
              { //Create new Point Group

                // Same sequence as for a project, with the survey as owner.
                AcSurveyWrapper.SurveyPointGroup pg = ActiveSurveyEngine.NewPointGroup();
                pg.Name = ActiveSurveyEngine.GenerateUniqueName(SurveyObjectType.PointGroup);
                svy.AssignNewPointGroup(pg);
                ActiveSurveyEngine.Add(pg);
                pg.Save();

                TreeNode pgNode = AddPointGroupToTree(selectedNode, pg);
                if (pgNode != null)
                {
                  trSurvey.SelectedNode = pgNode;
                  pgNode.BeginEdit();
                }
              }
            }
            break;
        } //switch
      }
      catch (Exception ex)
      {
        // Two messages are pushed: the raw exception and a localized summary for the user.
        DataConnectUtils.PushErrorException(ex);
        DataConnectUtils.PushError(LocalizedStrings.GetString("ExcTxtErrorCreatingNewObj"));
      }
    }

    /// <summary>
    /// Shared by the "new point" and "COGO point" menu items, which differ only in opType. The
    /// selected node picks the AddPoint overload, and with it the container the new point goes to.
    /// </summary>
    internal void ExecuteCreatePointAction(AcSurveyWrapper.SurveyEngineCOGOOperationType opType)
    {
      try
      {
        TreeNode selectedNode = trSurvey.SelectedNode;

        if (selectedNode == null || ActiveSurveyEngine == null) return;

        // When direct updates are not allowed the action ends silently, before the screen or focus
        // changes.
        if (!IsDirectUpdateAllowed)
          return;

        // Calls acedGraphScr and moves window focus to the active document's window before the
        // engine call. Both happen for every node type, even ones the switch below ignores.
        UnsafeNativeMethods.acedGraphScr();

        global::Autodesk.AutoCAD.Windows.Window doc = QuadatorApp.DocumentManager.MdiActiveDocument.Window;
        UnsafeNativeMethods.SetFocus(doc.Handle);

        AcSurveyUI.SurveyTreeElement ste = selectedNode.Tag as AcSurveyUI.SurveyTreeElement;

        switch (ste.Type)
        {
          case SurveyObjectType.Database:
            // At database level only the points element adds a point; the plain database node does
            // nothing.
            if (ste.BaseObject == null && ste.IsPointsElement)
            { //Database

              ActiveSurveyEngine.AddPoint(opType);
            }
            break;

          // Project, survey and point group nodes call AddPoint whether or not they are points
          // elements.
          case SurveyObjectType.Project:
            AcSurveyWrapper.SurveyProject prj = ste.BaseObject as AcSurveyWrapper.SurveyProject;
            if (prj != null)
            { //Project
              ActiveSurveyEngine.AddPoint(prj, opType);
            }
            break;

          case SurveyObjectType.Survey:
            AcSurveyWrapper.Survey surv = ste.BaseObject as AcSurveyWrapper.Survey;
            if (surv != null)
            { //Survey
              ActiveSurveyEngine.AddPoint(surv, opType);
            }
            break;

          case SurveyObjectType.PointGroup:
            AcSurveyWrapper.SurveyPointGroup pg = ste.BaseObject as AcSurveyWrapper.SurveyPointGroup;
            if (pg != null)
            { //Point Group
              ActiveSurveyEngine.AddPoint(pg, opType);
            }
            break;
        } //switch
      }
      catch (Exception ex)
      {
        DataConnectUtils.PushErrorException(ex);
      }
    }

    private void tsmrCreateNewPoint_Click(object sender, EventArgs e)
    {
      this.ExecuteCreatePointAction(AcSurveyWrapper.SurveyEngineCOGOOperationType.NewPoint);
    }

    private void tsmrCreateCOGOPoint_Click(object sender, EventArgs e)
    {
      this.ExecuteCreatePointAction(AcSurveyWrapper.SurveyEngineCOGOOperationType.COGOPoint);
    }

    /// <summary>
    /// LandXML import is offered only from the plain root database node; it forwards the same
    /// sender and arguments to the data store import handler.
    /// </summary>
    private void tsmrImportLandXML_Click(object sender, EventArgs e)
    {
      try
      {
        TreeNode selectedNode = trSurvey.SelectedNode;

        if (selectedNode == null || ActiveSurveyEngine == null) return;

        AcSurveyUI.SurveyTreeElement ste = selectedNode.Tag as AcSurveyUI.SurveyTreeElement;
        if (ste.Type == SurveyObjectType.Database && ste.BaseObject == null && !ste.IsPointsElement)
        {
          tsmImportLandXMLSvDs_Click(sender, e); //Import LandXML data                
        }
      }
      catch (Exception ex)
      {
        DataConnectUtils.PushErrorException(ex);
      }
    }

    /// <summary>
    /// Starts in-place label editing for projects, surveys and point groups. Points elements and
    /// database nodes are left alone.
    /// </summary>
    private void tsmrRenameObject_Click(object sender, EventArgs e)
    {
      try
      {
        TreeNode selectedNode = trSurvey.SelectedNode;

        if (selectedNode == null || ActiveSurveyEngine == null) return;

        AcSurveyUI.SurveyTreeElement ste = selectedNode.Tag as AcSurveyUI.SurveyTreeElement;
        // Points element nodes stand for a point list rather than a named object, so they are
        // never renamed.
        if (ste != null && ste.IsPointsElement)
          return;

        switch (ste.Type)
        {
          case SurveyObjectType.Project:
          case SurveyObjectType.Survey:
          case SurveyObjectType.PointGroup:
            selectedNode.BeginEdit();
            break;
        } //switch
      }
      catch (Exception ex)
      {
        DataConnectUtils.PushErrorException(ex);
      }
    }


    /// <summary>
    /// Loads the task dialog named by key from the TaskDialogs.xaml resource, filling its
    /// placeholders from varMap. Returns true only when the dialog returns the id 1001; any other
    /// result, closing the dialog included, counts as a refusal.
    /// </summary>
    private bool ConfirmSurveyUIAction(String key, Dictionary<String, String> varMap)
    {
      const int yesButtonId = 1001;

      TaskDialog td = TaskDialog.CreateFromFile(new Uri("/Autodesk.Gis.Map.Survey.Resource;component/TaskDialogs.xaml", UriKind.RelativeOrAbsolute), key, varMap);
      td.WindowIcon = Icons.MapIcon;
      td.CustomMainIcon = AcMapSurvey.Properties.Resources.question_mark;
      return td.Show(this) == yesButtonId;
    }

    /// <summary>
    /// Removes the selected object after confirmation. On a points element node it instead removes
    /// every point in that group. The engine is saved and visibility refreshed afterwards.
    /// </summary>
    private void tsmrRemoveObject_Click(object sender, EventArgs e)
    {
      try
      {
        TreeNode selectedNode = trSurvey.SelectedNode;

        if (selectedNode == null || ActiveSurveyEngine == null) return;

        AcSurveyUI.SurveyTreeElement ste = selectedNode.Tag as AcSurveyUI.SurveyTreeElement;

        switch (ste.Type)
        {
          // Projects and surveys are removed only from their own node; their points element
          // children fall through with no action.
          case SurveyObjectType.Project:
            {
              AcSurveyWrapper.SurveyProject project = ste.BaseObject as AcSurveyWrapper.SurveyProject;
              if (project != null && !ste.IsPointsElement)
              {
                Dictionary<String, String> rpO = new Dictionary<String, String>();
                rpO.Add("NameSurveyObject", project.Name);
                rpO.Add("SurveyObject", LocalizedStrings.GetString("StrProjectRmMsg"));
                if (ConfirmSurveyUIAction("Survey.RemoveSurveyObject", rpO))
                {
                  ActiveSurveyEngine.Delete(project);
                  this.RefreshUIElement(); //refresh tree view control
                }
                // Save runs even when the user declines, as long as the node held a project.
                ActiveSurveyEngine.Save();
              }
            }
            break;

          case SurveyObjectType.Survey:
            {
              AcSurveyWrapper.Survey survey = ste.BaseObject as AcSurveyWrapper.Survey;
              if (survey != null && !ste.IsPointsElement)
              {
                Dictionary<String, String> rsvD = new Dictionary<String, String>();
                rsvD.Add("NameSurveyObject", survey.Name);
                rsvD.Add("SurveyObject", LocalizedStrings.GetString("StrSurveyRmMsg"));
                if (ConfirmSurveyUIAction("Survey.RemoveSurveyObject", rsvD))
                {
                  ActiveSurveyEngine.Delete(survey);
                  this.RefreshUIElement(); //refresh tree view control
                }
                ActiveSurveyEngine.Save();
              }
            }
            break;

          case SurveyObjectType.PointGroup:
            {
              AcSurveyWrapper.SurveyPointGroup pgs = ste.BaseObject as AcSurveyWrapper.SurveyPointGroup;

              if (pgs != null)
              {
                Dictionary<String, String> rpgO = new Dictionary<String, String>();
                SurveyProject parentPrj = null;
                String groupName = "";
                // A regular group, or a points element whose group has a name value, shows the
                // group's own name. An unnamed points element group borrows its parent project's
                // or survey's name instead, and falls back to an empty string.
                if (!ste.IsPointsElement || !pgs.IsNull(AcSurveyWrapper.SurveyEngine.OBJECT_NAME_COL_NAME))
                  groupName = pgs.Name;
                else
                {
                  AcSurveyUI.SurveyTreeElement ste2 = selectedNode.Parent.Tag as AcSurveyUI.SurveyTreeElement;
                  if (ste2 != null && ste2.Type == SurveyObjectType.Project)
                  {
                    parentPrj = ste2.BaseObject as AcSurveyWrapper.SurveyProject;
                    groupName = parentPrj != null ? parentPrj.Name : "";
                  }
                  else if (ste2 != null && ste2.Type == SurveyObjectType.Survey)
                  {
                    AcSurveyWrapper.Survey survey = ste2.BaseObject as AcSurveyWrapper.Survey;
                    groupName = survey != null ? survey.Name : "";
                  }
                }
                rpgO.Add("NameSurveyObject", groupName);
                // For a points element the group itself stays; only its points are removed, and
                // the tree is not refreshed here.
                if (ste.IsPointsElement)
                {
                  if (ConfirmSurveyUIAction("Survey.RemoveAllPoints", rpgO))
                  {
                    ActiveSurveyEngine.RemoveAllPoints(pgs);
                  }

                  // parentPrj is set only when the name came from a parent project. So the
                  // ungrouped-points event fires only on that path, and whether or not the user
                  // confirmed.
                  if (parentPrj != null)
                  {
                    ActiveSurveyEngine.SendUngroupedPointsModifiedEvent(); //Notification event to update Project's Survey Points
                  }
                }
                else
                {
                  rpgO.Add("SurveyObject", LocalizedStrings.GetString("StrPointGroupRmMsg"));
                  if (ConfirmSurveyUIAction("Survey.RemoveSurveyObject", rpgO))
                  {
                    ActiveSurveyEngine.Delete(pgs);
                    this.RefreshUIElement(); //refresh tree view control
                  }
                }
                ActiveSurveyEngine.Save();
              }
            }
            break;
        } //switch
      }
      catch (Exception ex)
      {
        DataConnectUtils.PushErrorException(ex);
      }
      finally
      {
        // Runs on every exit path, including the early return and caught exceptions, whenever an
        // engine is active.
        if (this.ActiveSurveyEngine != null)
          this.ActiveSurveyEngine.RefreshVisibility();
      }
    }

    /// <summary>
    /// Turns a tree element into clipboard items. A project, survey or point group node yields one
    /// item for itself. A points element yields one ReferencePoint item per point: from the
    /// engine's unclassified points at database level, from the owner's unclassified group for
    /// projects and surveys, and from the group's own points for point groups.
    /// </summary>
    private ClipboardItem[] CopyNodeContent(AcSurveyUI.SurveyTreeElement treeElem)
    {
      ArrayList alist = new ArrayList();

      switch (treeElem.Type)
      {
        case SurveyObjectType.Database:
          // The plain database node yields nothing, so copying it produces an empty array.
          if (treeElem.BaseObject == null && treeElem.IsPointsElement)
          {
            foreach (AcSurveyWrapper.SurveyPoint sp in ActiveSurveyEngine.UnclassifiedPoints)
            {
              alist.Add(new ClipboardItem(SurveyEngineObjectType.ReferencePoint, sp.ObjectId));
            }
          }
          break;

        case SurveyObjectType.Project:
          AcSurveyWrapper.SurveyProject prj = treeElem.BaseObject as AcSurveyWrapper.SurveyProject;
          if (prj != null)
          {
            if (!treeElem.IsPointsElement)
            {
              alist.Add(new ClipboardItem(SurveyEngineObjectType.Project, prj.ObjectId));
            }
            else
            {
              // A project or survey without an unclassified group contributes no items.
              AcSurveyWrapper.SurveyPointGroup pg = prj.UnclassifiedPointGroup;
              if (pg != null)
              {
                foreach (AcSurveyWrapper.SurveyPoint sp in pg.Points)
                {
                  alist.Add(new ClipboardItem(SurveyEngineObjectType.ReferencePoint, sp.ObjectId));
                }
              }
            }
          }
          break;

        case SurveyObjectType.Survey:
          AcSurveyWrapper.Survey svy = treeElem.BaseObject as AcSurveyWrapper.Survey;
          if (svy != null)
          {
            if (!treeElem.IsPointsElement)
            {
              alist.Add(new ClipboardItem(SurveyEngineObjectType.Survey, svy.ObjectId));
            }
            else
            {
              AcSurveyWrapper.SurveyPointGroup pg = svy.UnclassifiedPointGroup;
              if (pg != null)
              {
                foreach (AcSurveyWrapper.SurveyPoint sp in pg.Points)
                {
                  alist.Add(new ClipboardItem(SurveyEngineObjectType.ReferencePoint, sp.ObjectId));
                }
              }
            }
          }
          break;

        case SurveyObjectType.PointGroup:
          AcSurveyWrapper.SurveyPointGroup pgs = treeElem.BaseObject as AcSurveyWrapper.SurveyPointGroup;
          if (pgs != null)
          {
            if (!treeElem.IsPointsElement)
            {
              alist.Add(new ClipboardItem(SurveyEngineObjectType.PointGroup, pgs.ObjectId));
            }
            else
            {
              foreach (AcSurveyWrapper.SurveyPoint sp in pgs.Points)
              {
                alist.Add(new ClipboardItem(SurveyEngineObjectType.ReferencePoint, sp.ObjectId));
              }
            }
          }
          break;
      } //switch

      // An empty list gives an empty array, not null.
      return alist.ToArray(typeof(ClipboardItem)) as ClipboardItem[];
    }

    /// <summary>
    /// Replaces the engine clipboard with the selected node's content.
    /// </summary>
    private void tsmrCopy_Click(object sender, EventArgs e)
    {
      TreeNode selectedNode = trSurvey.SelectedNode;

      if (selectedNode == null || ActiveSurveyEngine == null) return;

      //Clear clipboard
      ActiveSurveyEngine.ClearClipboard();

      // The clipboard is cleared before content is gathered. Copying a node that yields no items
      // therefore leaves the clipboard empty instead of keeping the earlier content.
      AcSurveyUI.SurveyTreeElement ste = selectedNode.Tag as AcSurveyUI.SurveyTreeElement;
      ClipboardItem[] citm = this.CopyNodeContent(ste);

      foreach (ClipboardItem ci in citm)
      {
        ActiveSurveyEngine.AddToClipboard(ci);
      }
    }

    /// <summary>
    /// Copies clipboard items into the object behind nodeDest and adds tree nodes for the copies.
    /// The clipboard type cType decides which destinations accept the paste. Returns the last
    /// created node to focus, or nodeDest when no node was created. It returns null only when the
    /// destination has no tree element or there are no items.
    /// </summary>
    private TreeNode PasteContentToNode(ClipboardItem[] items, SurveyEngineObjectType cType, CheckTreeNode nodeDest, bool topInsert)
    {
      TreeNode nodeFocus = null;

      AcSurveyUI.SurveyTreeElement dElem = nodeDest.Tag as AcSurveyUI.SurveyTreeElement;
      if (dElem == null || items == null || items.Length == 0)
      {
        return nodeFocus;
      }

      bool IsCopyDone = false;
      // Collects point ids as hashtable keys, so duplicates collapse. For example, items with ids
      // 7, 9 and 7 give a two-element pids array holding 7 and 9. Key order is not defined.
      Hashtable pthash = new Hashtable();
      ProgressIndicator indicator = new ProgressIndicator();
      // The progress indicator is ended in the finally block on every path after this point.
      indicator.Start(LocalizedStrings.GetString("CopyObjectsTitle"), LocalizedStrings.GetString("CopyObjectsMessage"), 0);
      try
      {
        switch (dElem.Type)
        {
          case SurveyObjectType.Database:
            // Only projects can be pasted onto the plain root database node; every other clipboard
            // type is ignored there.
            if (dElem.BaseObject == null && cType == SurveyEngineObjectType.Project
                && !dElem.IsPointsElement)
            {
              foreach (ClipboardItem ci in items)
              {
                switch (ci.Type)
                {
                  case SurveyEngineObjectType.Project:
                    {
                      AcSurveyWrapper.SurveyProject copyPrj =
                            ActiveSurveyEngine.CopyProject(ActiveSurveyEngine.Project(ci.Id));

                      if (copyPrj != null)
                      {
                        // The copied project's point groups, surveys and each survey's point
                        // groups are added under the new project node. nodeFocus ends on the last
                        // project pasted.
                        TreeNode pNode = AddProjectToTree(nodeDest, copyPrj);
                        nodeFocus = pNode;

                        AcSurveyWrapper.SurveyPointGroupCollection pgs = copyPrj.PointGroups;
                        if (pgs != null && pgs.Count != 0)
                        {
                          AddPointGroupsToTree(pNode, pgs);
                        }

                        AcSurveyWrapper.SurveyCollection surs = copyPrj.Surveys;
                        foreach (AcSurveyWrapper.Survey survey in surs)
                        {
                          TreeNode sNode = AddSurveyToTree(pNode, survey);
                          AcSurveyWrapper.SurveyPointGroupCollection spgs = survey.PointGroups;
                          if (spgs != null && spgs.Count != 0)
                          {
                            AddPointGroupsToTree(sNode, spgs);
                          }
                        }
                      }
                    }
                    break;
                }//switch
              } //for
            }
            break;

          case SurveyObjectType.Project:
            AcSurveyWrapper.SurveyProject prjD = dElem.BaseObject as AcSurveyWrapper.SurveyProject;
            if (prjD != null && !dElem.IsPointsElement)
            {
              // A project accepts surveys, point groups and loose points; a project clipboard
              // pasted here is ignored.
              if (cType == SurveyEngineObjectType.Survey
                || cType == SurveyEngineObjectType.PointGroup
              || cType == SurveyEngineObjectType.ReferencePoint)
              {
                foreach (ClipboardItem ci in items)
                {
                  switch (ci.Type)
                  {
                    case SurveyEngineObjectType.Survey:
                      AcSurveyWrapper.Survey copySvrey = ActiveSurveyEngine.CopySurveyTo(ActiveSurveyEngine.Survey(ci.Id), prjD);
                      if (copySvrey != null)
                      {
                        TreeNode rootNode = AddSurveyToTree(nodeDest, copySvrey);
                        nodeFocus = rootNode;

                        AcSurveyWrapper.SurveyPointGroupCollection copyPgs = copySvrey.PointGroups;
                        if (copyPgs != null && copyPgs.Count != 0)
                        {
                          AddPointGroupsToTree(rootNode, copyPgs);
                        }
                      }
                      break;

                    case SurveyEngineObjectType.PointGroup:
                      {
                        AcSurveyWrapper.SurveyPointGroup copyPg =
                          ActiveSurveyEngine.CopyPointGroupTo(ActiveSurveyEngine.PointGroup(ci.Id), prjD);

                        if (copyPg != null)
                        {
                          TreeNode rootNode = AddPointGroupToTree(nodeDest, copyPg);
                          nodeFocus = rootNode;

                          // With topInsert the new group is moved to index 1, just after the first
                          // child. For example, with three children after the add, removing leaves
                          // two and the group is inserted at index 1. With one or no children
                          // left, it is simply appended.
                          if (topInsert)
                          {
                            nodeDest.Nodes.Remove(rootNode);
                            if (nodeDest.Nodes.Count > 1)
                              nodeDest.Nodes.Insert(1, rootNode);
                            else
                              nodeDest.Nodes.Add(rootNode);
                          }
                        }
                      }
                      break;

                    case SurveyEngineObjectType.ReferencePoint:
                      {
                        // Points are only collected here and copied in one call after the loop.
                        pthash[ci.Id] = null;
                      }
                      break;
                  }//switch
                } //for

                // Copy unclassified points 
                if (pthash.Count != 0)
                {
                  // Loose points go into the destination's unclassified group; if it has none, the
                  // collected points are not copied.
                  AcSurveyWrapper.SurveyPointGroup copyPg = prjD.UnclassifiedPointGroup;
                  if (copyPg != null)
                  {
                    long[] pids = new long[pthash.Count];
                    pthash.Keys.CopyTo(pids, 0);
                    ActiveSurveyEngine.CopyReferencePointsTo(pids, copyPg, false);

                    ActiveSurveyEngine.SendUngroupedPointsModifiedEvent();
                  }
                }
              }
            }
            break;

          case SurveyObjectType.Survey:
            Survey srvy = dElem.BaseObject as Survey;
            if (srvy != null && !dElem.IsPointsElement)
            {
              // A survey accepts point groups and loose points, but not other surveys or projects.
              if (cType == SurveyEngineObjectType.PointGroup
              || cType == SurveyEngineObjectType.ReferencePoint)
              {
                foreach (ClipboardItem ci in items)
                {
                  switch (ci.Type)
                  {
                    case SurveyEngineObjectType.PointGroup:
                      {
                        AcSurveyWrapper.SurveyPointGroup copyPg =
                          ActiveSurveyEngine.CopyPointGroupTo(ActiveSurveyEngine.PointGroup(ci.Id), srvy);

                        if (copyPg != null)
                        {
                          TreeNode rootNode = AddPointGroupToTree(nodeDest, copyPg);
                          nodeFocus = rootNode;

                          if (topInsert)
                          {
                            nodeDest.Nodes.Remove(rootNode);
                            if (nodeDest.Nodes.Count > 1)
                              nodeDest.Nodes.Insert(1, rootNode);
                            else
                              nodeDest.Nodes.Add(rootNode);
                          }

                        }
                      }
                      break;

                    case SurveyEngineObjectType.ReferencePoint:
                      {
                        pthash[ci.Id] = null;
                      }
                      break;
                  }//switch
                } //for

                // Copy unclassified points 
                if (pthash.Count != 0)
                {
                  AcSurveyWrapper.SurveyPointGroup copyPg = srvy.UnclassifiedPointGroup;
                  if (copyPg != null)
                  {
                    long[] pids = new long[pthash.Count];
                    pthash.Keys.CopyTo(pids, 0);
                    ActiveSurveyEngine.CopyReferencePointsTo(pids, copyPg, false);

                    ActiveSurveyEngine.SendUngroupedPointsModifiedEvent();
                  }
                }
              }
            }
            break;

          case SurveyObjectType.PointGroup:
            AcSurveyWrapper.SurveyPointGroup pgD = dElem.BaseObject as AcSurveyWrapper.SurveyPointGroup;
            // A point group accepts only a point clipboard, and copies the points straight into
            // itself whether or not the node is a points element.
            if (pgD != null && cType == SurveyEngineObjectType.ReferencePoint)
            {
              foreach (ClipboardItem ci in items)
              {
                if (ci.Type == SurveyEngineObjectType.ReferencePoint)
                {
                  pthash[ci.Id] = null;
                }
              }

              // Copy points into the point group
              if (pthash.Count != 0)
              {
                long[] pids = new long[pthash.Count];
                pthash.Keys.CopyTo(pids, 0);
                ActiveSurveyEngine.CopyReferencePointsTo(pids, pgD, false);

                ActiveSurveyEngine.SendUngroupedPointsModifiedEvent();
              }
            }
            break;
        } //switch

        // Reached only when the switch finishes without throwing.
        IsCopyDone = true;

      }
      finally
      {
        // Visibility refresh and indicator shutdown run even if copying throws; the exception then
        // goes on to the caller.
        this.ActiveSurveyEngine.RefreshVisibility();
        indicator.End();
        indicator = null;
      }

      // Clipboard points are highlighted only when at least one point id was collected and the
      // copy finished.
      if (pthash.Count > 0)
      {
        if (IsCopyDone)
          ActiveSurveyEngine.HighlightClipboardPointItems();
      }

      if (nodeFocus == null) nodeFocus = nodeDest;

      return nodeFocus;
    }

    /// <summary>
    /// Pastes the engine clipboard onto the selected node at its normal position (topInsert false).
    /// It then saves the engine, reorders the tree and selects the node returned by the paste.
    /// </summary>
    private void tsmrPaste_Click(object sender, EventArgs e)
    {
      try
      {
        CheckTreeNode nodeDest = trSurvey.SelectedNode as CheckTreeNode;

        // A selected node that is not a CheckTreeNode, or an empty clipboard, makes the paste a
        // no-op.
        if (nodeDest == null || ActiveSurveyEngine == null || ActiveSurveyEngine.IsClipboardEmpty) return;

        // If the returned node is not a CheckTreeNode the cast gives null and the selection is
        // left as it is.
        nodeDest = PasteContentToNode(ActiveSurveyEngine.Clipboard, ActiveSurveyEngine.ClipboardType, nodeDest, false) as CheckTreeNode;
        ActiveSurveyEngine.Save();
        this.RefreshOrderInTree();

        if (nodeDest != null)
          trSurvey.SelectedNode = nodeDest; //Focus
        
        // Focus returns to the tree so the newly selected node is active.
        this.ActiveControl = trSurvey;
        this.Focus();
      }
      catch (Exception ex)
      {
        // A failure can come after some nodes were already added, so the tree is rebuilt before
        // the errors are reported.
        RefreshUIElement();
        DataConnectUtils.PushErrorException(ex);
        DataConnectUtils.PushError(LocalizedStrings.GetString("ExcTxtErrorPasteObjects"));
      }
    }

    /// <summary>
    /// Starts ASCII import from the data store menu. With no active engine it first offers to
    /// connect to a data store or create one, and it continues only if an engine exists afterwards.
    /// </summary>
    private void tsmImportAsciiSvDs_Click(object sender, EventArgs e)
    {
      if (ActiveSurveyEngine == null)
      {
        const int connectButtonId = 1001;
        const int newDataStoreButtonId = 1002;

        TaskDialog td = TaskDialog.CreateFromFile(new Uri("/Autodesk.Gis.Map.Survey.Resource;component/TaskDialogs.xaml", UriKind.RelativeOrAbsolute), "Survey.NewDataStore", null);
        td.WindowIcon = Icons.MapIcon;
        td.CustomMainIcon = AcMapSurvey.Properties.Resources.question_mark;

        // Id 1001 connects and 1002 creates a new data store; any other result leaves the engine
        // unset, and the check below ends the action.
        switch (td.Show(this))
        {
          case connectButtonId:
            this.tsmConnectToSvDs_Click(sender, e);
            break;

          case newDataStoreButtonId:
            this.tsmNewSvDs_Click(sender, e);
            break;
        }
      }

      // Checked again because neither dialog choice is certain to leave an active engine.
      if (ActiveSurveyEngine == null)
        return;

      // The first root node is selected so the import handler acts on the top of the tree; an
      // empty tree leaves no selection.
      if (trSurvey.Nodes.Count != 0)
        trSurvey.SelectedNode = trSurvey.Nodes[0];
      else
        trSurvey.SelectedNode = null; //Database

      tsmrImportAscii_Click(sender, e); //Import ASCII        
    }
    #endregion
  }
}
