using System;
using System.Collections;
using System.Text;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace Autodesk.AutoCAD.Customization
{
  /// <summary>
  /// Find/Replace algorithm
  ///
  /// Not reentrant -- caller must ensure that we process
  /// a single request at a time!
  /// </summary>
  public class FindReplaceInterface 
  {
    private   MenuMacro                    m_menuMacro;
    private   ArrayList                    m_commandReferences;
    private   CommandListControl           m_commandListControl;
    private   MultiSelectTreeview          m_treeview;
    private   PropertyControl              m_propertyControl;
    private   bool                         m_initiatedFromCommandList;
    private   FindReplace                  m_dlg;
    private   int                          m_replacementCount;

    private   int                          m_iterationIndex;
    private   int                          m_propertyIndex;
    private   int                          m_hitIndex;
    private   bool                         m_restart;

    private   ArrayList                    m_objectHitsList = null;
    private   int                          m_totalHitCount;
    private   int                          m_visitedCount;

    // Local stats
    private   int                          m_nodesTotal;
    private   int                          m_nodesVisited;
    private   int                          m_hitNodes;
    private   int                          m_hitCommands;

    public FindReplaceInterface(CommandListControl commandListControl, TreeView treeview,
                                PropertyControl propertyControl, UidPair uidPair, bool replace,
                                bool restrictToEnabled, bool initiatedFromCommandList) 
    {
      m_initiatedFromCommandList = initiatedFromCommandList;
      m_commandListControl = commandListControl;
      m_propertyControl    = propertyControl;

      m_nodesTotal = 0;
      m_treeview = treeview as MultiSelectTreeview;
      if(m_treeview != null) 
      {
        m_nodesTotal = m_treeview.GetNodeCount(true);
        m_treeview.HideSelection = false;
        // Every branch filled at once: the tree lays out and draws its rows again when the update ends.
        m_treeview.BeginUpdate();
        m_treeview.LoadNodes();
        m_treeview.EndUpdate();
      }
      
      string macroName = null;
      if(null == uidPair || uidPair.IsDummy) 
      {
        m_menuMacro        = null;
        m_commandReferences = null;
      } 
      else 
      {
        CustomizationSection cui = uidPair.Cui;
        m_menuMacro        = cui.getMenuMacro(uidPair.Uid);
        m_commandReferences = cui.getListRefMacro(uidPair.Uid);  
        // Hit count for Find Command is the number of references to the macro; it is reset once a
        // Find/Replace search collects hits.
        m_totalHitCount     = m_commandReferences == null ? 0 : m_commandReferences.Count;
        macroName          = m_menuMacro.macro.Name;
      }
      
      m_restart = true; // restart = true means "start from scratch"
      // Only one dialog is kept. When it already exists, the event handler and owner are not added
      // again, so events are not handled twice.
      m_dlg     = FindReplace.Instance;   // returns the instance if it already exists
      if(null == m_dlg) 
      {
        bool m_EnableExpert = false;
        if(m_treeview != null)
        {
          // If any selected node belongs to a read-only file, the dialog is created with its
          // expert option enabled.
          foreach(TreeNode treeNode in m_treeview.SelectedNodes)
          {
            CUITreeNode node = treeNode as CUITreeNode;
            // Selected nodes that are not CUITreeNodes are skipped.
            if (node != null && node.CUIFile.ReadOnly)
            {
              m_EnableExpert = true; break;
            }
          }
        }
        m_dlg = new FindReplace(replace, macroName, restrictToEnabled, m_EnableExpert);     // else create a new one   

        //
        // Make Find/Replace dialog appear on top of the current dialog
        //
        Form topMostForm = (Form)(treeview != null ? treeview.TopLevelControl : commandListControl.TopLevelControl); 
        m_dlg.Owner = topMostForm;
        m_dlg.Icon  = topMostForm.Icon;
        // Owned by the top-level form, so the dialog stays above it and is minimized and closed
        // with it.
        topMostForm.AddOwnedForm(m_dlg);

        m_dlg.EventHandler += new FindReplace.EventDelegate(findReplaceEventHandler);
      } 
      m_dlg.showInfo(m_menuMacro == null ? LocalResources.GetString("DLG_Find_Please_specify_search_string") : "");

      // The main tab stays disabled while the dialog is open, so the tree and list cannot change
      // under the stored indices.
      MainForm.mainTab.Enabled = false;
      m_dlg.Show();
      m_dlg.Focus();
    }

    private static int nodeLevel(TreeNode node) {
      int result = 0;
      while(null != (node = node.Parent)) 
      {
        ++result;
      }
      return result;
    }

    private static bool isTagToSkipInTree(Object tag) {
      return false;
    }
    private bool matchesRestrictTo(CustomizationSection cui)
    {
      FindReplace.RestrictTo restrictTo= m_dlg.RestrictToCui;
      bool matches= restrictTo == FindReplace.RestrictTo.All;
      if(!matches)
      {
        switch(restrictTo)
        {
        case FindReplace.RestrictTo.Enterprise:
          {
            Document enterpriseDoc= Document.EnterpriseCUIDoc;
            matches= enterpriseDoc != null && cui == enterpriseDoc.CUIFile;
          }
          break;
        case FindReplace.RestrictTo.Main:
          {
            Document mainDoc= Document.MainCuiDoc;
            matches= mainDoc != null && cui == mainDoc.CUIFile;
          }
          break;
        case FindReplace.RestrictTo.Partial:
          {
            Document enterpriseDoc= Document.EnterpriseCUIDoc;
            Document mainDoc= Document.MainCuiDoc;
            // Partial means any file that is neither the enterprise file nor the main file. A
            // missing enterprise or main document excludes nothing.
            matches= (enterpriseDoc == null || cui != enterpriseDoc.CUIFile) && (mainDoc == null || cui != mainDoc.CUIFile);
          }
          break;
        }
      }
      return matches;
    }
    private void printNode(TreeNode tn, bool enterNode) 
    {
      int level= nodeLevel(tn);
      string indent= "";
      for(int i= 0; i < level; ++i) 
      {
        indent+= "  ";
      }
    }
    private void collectHitsInNodeProperties(ArrayList objectHits, TreeNode tn) 
    {
      // Local stats
      ++m_nodesVisited;
 
      CustomizationElement tag = tn.Tag as CustomizationElement;
      bool isCUITreeNode= tn is CUITreeNode;
      bool isTagToSkip= isTagToSkipInTree(tag);
      bool process= isCUITreeNode && tag != null && !isTagToSkip;
      if(process)
      {
        CUITreeNode ctn= tn as CUITreeNode;
        CustomizationSection cui= ctn.CUIFile;
        if(matchesRestrictTo(cui))
        {
          PropertyBag propertyBag= new PropertyBagWithObjects(cui);
          tag.FillPropertyBag(propertyBag);
          // A null result means no property of the element contains the text; only elements with
          // hits are added to the list.
          ArrayList propertyHits= propertyBag.searchFor(m_dlg.FindText, m_dlg.IgnoreCase, true);
          if(propertyHits != null)
          {
            // Local stats
            ++m_hitNodes;
            objectHits.Add(new ObjectHits(tn, propertyHits));
          }
        }
      }
    }
    private void collectHitsInTreeNode(ArrayList objectHits, TreeNode tn) 
    {
      collectHitsInNodeProperties(objectHits, tn);
      foreach(TreeNode child in tn.Nodes) 
      {
        collectHitsInTreeNode(objectHits, child);
      }
    }
    private void collectHitsInTree(ArrayList objectHits, TreeView treeview) 
    {
      foreach(TreeNode tn in treeview.Nodes) 
      {
        collectHitsInTreeNode(objectHits, tn);
      }
    }
    private void collectHitsInCommandList(ArrayList objectHits, CommandListControl clc) 
    {
      if(null != clc && null != clc.Entries) 
      {
        foreach(CommandListEntry clce in clc.Entries) 
        {
          CustomizationSection cui= clce.Cui;
          if(cui != null && matchesRestrictTo(cui)) 
          {
            string uid= clce.Uid;
            ArrayList commandHits= null;
            MenuMacro menuMacro= cui.getMenuMacro(uid);
            if(null != menuMacro) 
            {
              PropertyBag propertyBag= new PropertyBagWithObjects(cui);
              menuMacro.FillPropertyBag(propertyBag);
              commandHits = propertyBag.searchFor(m_dlg.FindText, m_dlg.IgnoreCase, true);
              if(commandHits != null) 
              {
                // Local stats
                ++m_hitCommands;
                objectHits.Add(new ObjectHits(clce, commandHits));
              }
            }
          }
          else 
          {
            // Entries outside the chosen files, or with no file, are still matched on command name
            // alone. Both the name and the find text are lowered for Ignore Case.
            string clceCommandName = m_dlg.IgnoreCase ? clce.CommandName.ToLower() : clce.CommandName;
            string dlgFindText     = m_dlg.IgnoreCase ? m_dlg.FindText.ToLower() : m_dlg.FindText;
            bool matches = 0 <= clceCommandName.IndexOf(dlgFindText);
            if(matches) 
            {
              objectHits.Add(new ObjectHits(clce, null));
            }
          }
        }
      }
    }
    private void collectHits() 
    {
      // The list is reused across searches, so it must be emptied first or hits from an earlier
      // search would remain.
      m_objectHitsList.Clear();
      // When the search began from the command list, tree nodes are skipped and only command
      // entries are searched.
      if(!m_initiatedFromCommandList) {
        collectHitsInTree(m_objectHitsList, m_treeview);
      }
      if(null != m_commandListControl && null != m_commandListControl.Entries) 
      {
        collectHitsInCommandList(m_objectHitsList, m_commandListControl);
      }
    }

    private void countHits() 
    { 
      m_totalHitCount = 0;
      foreach(ObjectHits oh in m_objectHitsList) 
      { 
        m_totalHitCount+= oh.nHits; 
      }
    }

    // fix the labels of tree nodes referenced by the shortcut menu we just changed
    private void updateLabelsOfTreeNodes(UidPair uidPair) {
      CustomizationSection cui= uidPair.Cui;
      if(null!=cui) 
      {
        ArrayList groupTreeNodes= cui.getListRefMacro(uidPair.Uid);
        if(null!=groupTreeNodes) 
        {
          foreach(IReference reference in groupTreeNodes) 
          {
            if(null != reference) 
            {
              CUITreeNode tn= m_treeview.FindTreeNodeTag(reference) as CUITreeNode;
              if(null != tn) 
              {
                tn.UpdateLabel();
              }
            }
          }
        }
      }
    }

    private void handleFindCommandStep() {

      if(m_restart) {
        m_restart= false;
        m_iterationIndex = 0;
      } else {
        ++m_iterationIndex;
      }

      // Past the last reference, the next call starts over at index 0 because m_restart is set
      // again.
      if(m_commandReferences == null || m_commandReferences.Count <= m_iterationIndex) {
        string endOfIteration = LocalResources.GetString("DLG_Find_End_of_iteration");
        string s = string.Format(
          endOfIteration,
          m_totalHitCount
          );
        m_dlg.showInfo(s);
        m_restart= true;
      } else {
        // Walks the references of the command chosen at construction; the index is bounded by
        // their count, so it stays inside the list.
        TreeNode tn= m_treeview.FindTreeNodeTag(m_commandReferences[m_iterationIndex]);
        string s;
        if(null == tn) {
          s = LocalResources.GetString("DLG_Find_Command_reference_not_found");
        } else {
          m_treeview.SelectedNode = tn;
          string commandReferenceFound = LocalResources.GetString("DLG_Find_Command_reference_found");
          s = string.Format(
            commandReferenceFound, 
            tn.Text,
            m_iterationIndex + 1,
            m_totalHitCount
            );
        }
        m_dlg.showInfo(s);
      }

    }
    private void handleFindReplaceStep(bool replace, bool replaceAll) {
      //
      // Look for next occurrence and display info and buttons
      //
      int nTreeNodes;
      if(m_restart) { // restart is true upon searchStarted (means "start from scratch")
        m_visitedCount    = 0; 
        m_replacementCount = 0;

        // Local stats
        m_hitNodes         = 0;
        m_nodesVisited     = 0;
        m_hitCommands      = 0;

        if(m_objectHitsList == null) {
          m_objectHitsList = new ArrayList();
        }
        collectHits();
        countHits();
 
        nTreeNodes     = m_objectHitsList.Count;

        m_dlg.allowReplace(false); // disable button and hide replacement string
        m_iterationIndex       = 0;
        m_propertyIndex        = 0;
        m_hitIndex             = 0;
        m_restart              = false;
      } else {
        // Resuming: the hit at the current indices was already shown by the previous step; a
        // Replace acts on that hit and then the indices advance to the next one.
        ObjectHits objectHit= (ObjectHits) m_objectHitsList[m_iterationIndex];
        ArrayList propertyHits    = objectHit.PropertyHits;
        nTreeNodes               = m_objectHitsList.Count;
        // Stays 1 when the entry has no property hits, so a step moves to the next object for a
        // command matched only by name.
        int nHitsOfProperty= 1;
        if(null != propertyHits) {
          nHitsOfProperty= ((ArrayList) propertyHits[m_propertyIndex+m_propertyIndex+1]).Count;
          // Replace
          if(replace) { // do nothing if only searching
            if(!objectHit.PropertyBag.UidResolver.ReadOnly) { 
              // no replacement at all if object unique id is read only
              bool goingToExecuteReplaceAll= replaceAll && objectHit.isTreeNode;
              // Execute this replaceIn if replacing just once or replacing all commands... don't do it if replacing all tree nodes!
              PropertySpecWithMemberName propertySpec= (PropertySpecWithMemberName) propertyHits[m_propertyIndex+m_propertyIndex];
              ArrayList stringHits= (ArrayList) propertyHits[m_propertyIndex+m_propertyIndex+1];
              nHitsOfProperty= stringHits.Count;
              int propertyIndex= objectHit.PropertyBag.Properties.IndexOfMemberName(propertySpec.MemberName);
              if(objectHit.PropertyBag.replaceIn(m_dlg.FindText, m_dlg.ReplaceText, propertyIndex, m_hitIndex, stringHits, !goingToExecuteReplaceAll))
              {
                ++m_replacementCount;
                if(objectHit.isTreeNode)
                {
                  objectHit.TreeNode.UpdateLabel();  // make sure a label update is done in this node
                }
                else
                {
                  updateLabelsOfTreeNodes(objectHit.CommandListEntry.UidPair);
                }
                MainForm.mainTab.CustPagePropertyControl.Refresh2();   // display property control change
              }
            }
          }
        }

        //
        // Visit next property
        //
        ++m_hitIndex;   // advance to next string hit
        // Order of advance: string hit, then property, then object. With 2 hits in property 0 and
        // 1 in property 1, successive steps visit (0,0), (0,1), (1,0), then the next object.
        if(nHitsOfProperty <= m_hitIndex) {   // reached end of string hits
          m_hitIndex = 0;
          ++m_propertyIndex;   // go to next property
          if(objectHit.nPropertySpecs <= m_propertyIndex) {   // reached end of properties
            m_propertyIndex = 0; // start over from the top 
            //
            // Visit next tree node
            //
            ++m_iterationIndex;   // advance to next tree node
            if(nTreeNodes <= m_iterationIndex) {   // reached the last treenode...
              m_restart         = true; // next time restart all over again
            }
          }
        }
      } 
      // That's it ... if we reached the number of hits, we're done!
      if(nTreeNodes <= m_iterationIndex) {
        m_restart = true;
      }

      if(m_restart) { // restart to find... may apply if nTreeNodes was 0, or above block handled the last property of the last tree node,....
        // display totals...
        string s;
        // Showing the replacement count needs at least one hit; with none, the end-of-iteration
        // text is shown with a count of 0.
        if(0 < m_totalHitCount) {
          s = string.Format(LocalResources.GetString("DLG_Find_replacements_made"), m_replacementCount, m_totalHitCount);
        } else {
          s = string.Format(LocalResources.GetString("DLG_Find_End_of_iteration"), m_totalHitCount);
        }
        m_dlg.showInfo(s);
        m_dlg.allowReplace(false);  // no more replacements
      } else {
        // take us to the next tree node and check replacement buttons,

        string s;
        // Replace All loops this method until m_restart is set, so no selection or info is shown
        // per hit; only the final totals appear.
        bool newInfo = !replaceAll;
        if(newInfo) {
          ++m_visitedCount;
          bool allowingReplace = true;
          ObjectHits objectHit= (ObjectHits) m_objectHitsList[m_iterationIndex];

          string@base;
          if(objectHit.isTreeNode) {
            TreeNode tn= objectHit.TreeNode;
            ArrayList arrayList= new ArrayList();
            arrayList.Add(tn);
            m_treeview.SelectNodes(arrayList);
            @base = "" + LocalResources.GetString("DLG_Find_tree_node") + " '" + tn.Text + "'";
          } else {
            CommandListEntry clce= objectHit.CommandListEntry;
            m_commandListControl.ScrollToSingleUid2(clce.UidPair, clce.IsLegacy);
            @base="" + LocalResources.GetString("DLG_Find_command") + " '" + clce.CommandName + "'";
          }

          ArrayList arrayHits = objectHit.PropertyHits;
          PropertySpecWithMemberName ph;
          ArrayList sh;
          // A command entry matched only by its name carries no property hits, so there is nothing
          // to replace in it.
          if(arrayHits == null) {      // a command with no object in it, so cannot contain the searched string, hmmm
            string notFoundArgument = LocalResources.GetString("DLG_Find_Search_string_found_in_dummy_command");
            s = string.Format(
              notFoundArgument,
              @base,
              m_visitedCount,
              m_totalHitCount
              );
            allowingReplace= false; // cannot replace anything...
          } else {
            ph = (PropertySpecWithMemberName) arrayHits[m_propertyIndex+m_propertyIndex];
            sh = (ArrayList) arrayHits[m_propertyIndex+m_propertyIndex+1];
            PropertyBag propertyBag= objectHit.PropertyBag;
            {
              string memberName= ph.MemberName;
              // Makes the property control show the property that holds the current hit.
              propertyBag.DefaultProperty= memberName;
            }
            if(null != m_propertyControl) 
            {
              m_propertyControl.SetProperties2(propertyBag);
            }
            string property_found = LocalResources.GetString("DLG_Find_Search_string_found");
            s = string.Format(
              property_found,
              @base,
              ph.Name,
              sh[m_hitIndex],
              m_visitedCount,
              m_totalHitCount
              );
          }

          m_dlg.showInfo(s);
          m_dlg.allowReplace(allowingReplace);
          m_dlg.BringToFront();
          m_dlg.Focus();
        }
      }
    }
    private void findReplaceEventHandler(object dlg, FindReplace.Action action) 
    {
      // Restart only marks the state, so the next Find or Replace collects the hits again with the
      // current search text and options.
      if(FindReplace.Action.Restart == action)
      {
        m_restart= true;
        return;
      }
      if(FindReplace.Action.FindCommand == action)
      {
        handleFindCommandStep();
      }
      else if(FindReplace.Action.ReplaceAll == action) 
      {
        // Each step replaces at most one string hit and then advances. The loop stops when the
        // last hit of the last object is passed, because only then is m_restart set.
        do 
        {
          handleFindReplaceStep(true, true);
        } while(!m_restart);
      }
      else
      {
        bool replace= FindReplace.Action.Replace == action;
        handleFindReplaceStep(replace, false);
      }
    }
  }

  class NoLookupComboBox : ComboBox
  {
    [DllImport("user32.dll", EntryPoint = "SetWindowText")]
    private static extern bool SetWindowText(IntPtr hWnd, string lpString);

    public override string Text
    {
      get { return base.Text; }
      // Sets the window text directly instead of through the base setter, so the combo box does
      // not search its item list for a match when the text is assigned.
      set { SetWindowText(Handle, value); }
    }
  }
}
