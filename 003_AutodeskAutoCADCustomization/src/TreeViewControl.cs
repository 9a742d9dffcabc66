/*
 * Hosts a multi-select tree that shows the contents of customization files, building its nodes
 * from a CustomizationSection. Each public Populate method picks a layout: main file with
 * partials, all files plus the enterprise file, a stand-alone or partial file, or a transfer view.
 * Most wrap the build in BeginUpdate/EndUpdate and record the layout and file in fields, so
 * Repopulate can rebuild the same view later. The private helpers each add one container node per
 * element kind, in a fixed order, and let that node fill its own children. The control also passes
 * selection and context-menu toggle events on to subscribers through synchronized events.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.IO;
using Autodesk.AutoCAD.ApplicationServices.Customization;
using Autodesk.AutoCAD.Internal;
using Autodesk.AutoCAD.Canon.Customization;
using System.Runtime.CompilerServices;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.AutoCAD.Customization
{
	public class TreeViewControl : System.Windows.Forms.UserControl
	{
        /// <summary>
        /// True only when the ENABLEDASHBOARD environment variable is "1" or "yes" in any letter
        /// case. An unset variable gives null, which matches neither, so the result is false. It is
        /// read again on every access and decides which helper adds the tool panels node.
        /// </summary>
        internal static bool EnableDashboard
        {
            get
            {
                string dashboardMode = Environment.GetEnvironmentVariable("ENABLEDASHBOARD");
                return String.Compare(dashboardMode, "1", true) == 0 || String.Compare(dashboardMode, "Yes", true) == 0;
            }
        }

        /// <summary>
        /// Which layout the tree last showed; Repopulate reads it to rebuild that layout from
        /// mCurrentCUIFile.
        /// </summary>
        private enum PopulateMode { AllFiles, MainFile, EnterpriseFile, Partial };

    private MultiSelectTreeview treeView;
    private System.ComponentModel.IContainer components;
    /// <summary>
    /// File the current view was built from; Repopulate does nothing while it is null.
    /// </summary>
    private CustomizationSection mCurrentCUIFile;
    /// <summary>
    /// Root node for the main file, built away from the tree and added only after all its children
    /// exist.
    /// </summary>
    private TreeNode mMainCUINode;
    private PopulateMode mPopulateMode;

		public TreeViewControl()
		{
      InitializeComponent();
    }

    /// <summary>
    /// Forwards to the inner tree, so designer settings and runtime changes act on its check boxes
    /// directly.
    /// </summary>
    [DefaultValue(false),Category("Appearance"), Description("Show Checkboxes")]
    public bool Checkboxes
    {
      get { return treeView.CheckBoxes; }
      set { treeView.CheckBoxes = value; }
    }

    public MultiSelectTreeview TreeView
    {
      get { return treeView; }
    }

    /// <summary>The check box states the tree's nodes take: shown unchecked, or checked.</summary>
    public static class CheckedStatus
    {
      public const int Visible = MultiSelectTreeview.Unchecked;
      public const int Unchecked = MultiSelectTreeview.Unchecked;
      public const int Checked = MultiSelectTreeview.Checked;
    }

    /// <summary>
    /// Applies the state to each root node through the inner tree; what happens to their children
    /// is left to that call.
    /// </summary>
    public void SetCheckboxState(int state)
    {
      foreach ( TreeNode node in treeView.Nodes )
        SetCheckboxState(node,state);
    }

    /// <summary>
    /// Sets the colour on the node, on the whole tree that holds it, and then recursively on every
    /// descendant. The node must be a CUITreeNode because its children are read through that type.
    /// </summary>
    static public void SetTextColor(TreeNode tn,Color color)
    {
      CUITreeNode cui = tn as CUITreeNode;

      cui.ForeColor = color;
      tn.TreeView.ForeColor = color;

      foreach ( TreeNode cnode in cui.Nodes )
        SetTextColor(cnode,color);
    }

    public void SetCheckboxState(TreeNode tn, int state)
    {
      treeView.SetCheckboxState(tn,state);
    }

    public void ShowDefaultContextMenu()
    {
    }

    public TreeNode FindTreeNode(TreeNode node)
    {
      return treeView.FindTreeNode(node);
    }
    
    public TreeNode FindTreeNode(string nodeText)
    {
      return treeView.FindTreeNode(nodeText);
    }

    /// <summary>
    /// Returns null when no node carries the tag or when the node found is not a CUITreeNode.
    /// </summary>
    public CUITreeNode FindTreeNodeTag(object tag)
    {
      TreeNode tn = treeView.FindTreeNodeTag(tag);
      return tn as CUITreeNode;
    }

    public CUITreeNode FindTemporaryOverrideKeysNode(CustomizationSection cui)
    {
      return (treeView.FindTemporaryOverrideKeysNode(cui));
    }

    public CustomizationSection CurrentCUIFile
    {
      get { return mCurrentCUIFile; }
    }

    /// <summary>
    /// Builds the main file view without partial file details; the private overload clears the tree
    /// first.
    /// </summary>
    public void PopulateAsMainCUIFile(CustomizationSection cui)
    {
      treeView.BeginUpdate();
      PopulateAsMainCUIFile(cui,false);
      // Recorded here because the private overload sets the current file but not the mode.
      mPopulateMode = PopulateMode.MainFile;
      mCurrentCUIFile=cui;
      treeView.EndUpdate();
    }

    public void PopulateAllCustomizationFiles(CustomizationSection cui)
    {
      ClearTree();
      Cursor.Current = Cursors.WaitCursor;
      treeView.BeginUpdate();
      PopulateAsMainCUIFile(cui,true);
      PopulateEnterpriseFile();
      // PopulateEnterpriseFile sets its own mode and current file, so these two assignments must
      // follow it to restore AllFiles and the main file; otherwise Repopulate would rebuild only
      // the enterprise view.
      mPopulateMode = PopulateMode.AllFiles;
      mCurrentCUIFile = cui;
      expandTopLevelNodes();
      Cursor.Current = Cursors.Default;
      treeView.EndUpdate();
      // Scrolls the first root, the main file node, into view.
      this.treeView.Nodes[0].EnsureVisible();
    }

    /// <summary>
    /// Does nothing when no enterprise file exists at the configured path or
    /// Document.OpenEnterpriseCUIFile returns null. It does not clear the tree, so it appends a
    /// root next to whatever is already there.
    /// </summary>
    public void PopulateEnterpriseFile()
    {
      if (!File.Exists(MainForm.EnterpriseCUIPath))
        return;

      Document entDoc = Document.OpenEnterpriseCUIFile();
      if (entDoc != null)
      {
        CUIMainCUIFileNode mainNode = new CUIMainCUIFileNode(entDoc.CUIFile);
        treeView.Nodes.Add(mainNode);
        // The enterprise file is listed in full like a stand-alone file, and its partial files are
        // shown with their contents.
        PopulateAsStandAloneCUIFile(mainNode.Nodes, false, entDoc.CUIFile);
        PopulateAllPartialCUIFiles(mainNode.Nodes, entDoc.CUIFile, true);
        mPopulateMode = PopulateMode.EnterpriseFile;
        mCurrentCUIFile = entDoc.CUIFile;
        expandTopLevelNodes();
      }
    }

    /// <summary>
    /// Clears the tree and rebuilds the view named by mPopulateMode from mCurrentCUIFile. In
    /// EnterpriseFile mode the enterprise file is fetched again through
    /// Document.OpenEnterpriseCUIFile instead.
    /// </summary>
    public void Repopulate()
    {
      treeView.BeginUpdate();
      Cursor.Current = Cursors.WaitCursor;
      if (mCurrentCUIFile != null)
      {
        ClearTree();
        if (mPopulateMode == PopulateMode.AllFiles)
          PopulateAllCustomizationFiles(mCurrentCUIFile);
        else if (mPopulateMode == PopulateMode.EnterpriseFile)
          PopulateEnterpriseFile();
        else if (mPopulateMode == PopulateMode.MainFile)
          PopulateAsMainCUIFile(mCurrentCUIFile);
        else if (mPopulateMode == PopulateMode.Partial)
          PopulateAsStandAloneCUIFile(mCurrentCUIFile);
      }
      Cursor.Current = Cursors.Default;
      treeView.EndUpdate();
    }

    /// <summary>
    /// Lists the file's elements straight at the root, with no file node above them, and with
    /// entries shown. Mode and current file are left unchanged.
    /// </summary>
    public void PopulateAsTransferCUIFile(CustomizationSection cui)
    {
      ClearTree();
      treeView.BeginUpdate();
      Cursor.Current = Cursors.WaitCursor;
      PopulateAsStandAloneCUIFile(treeView.Nodes,true,cui);
      Cursor.Current = Cursors.Default;
      treeView.EndUpdate();
    }

    /// <summary>
    /// Does not clear the tree; Repopulate clears it before calling here in Partial mode.
    /// </summary>
    public void PopulateAsStandAloneCUIFile(CustomizationSection cui)
    {
      treeView.BeginUpdate();
      Cursor.Current = Cursors.WaitCursor;
      CUIMainCUIFileNode mainNode = new CUIMainCUIFileNode(cui);
      treeView.Nodes.Add(mainNode);
      PopulateAsStandAloneCUIFile(mainNode.Nodes,true,cui);
      mCurrentCUIFile = cui;
      mPopulateMode = PopulateMode.Partial;
      Cursor.Current = Cursors.Default;
      treeView.EndUpdate();
      expandTopLevelNodes();
    }

    /// <summary>
    /// Shows one file under its own node with only the toolbar/menu kinds and the shortcut/input
    /// kinds, without workspaces or partial files. It neither clears the tree nor changes the
    /// recorded mode or file.
    /// </summary>
    public void PopulateAsPartialCUIFile(CustomizationSection cui)
    {
      treeView.BeginUpdate();
      Cursor.Current = Cursors.WaitCursor;
      CUIMainCUIFileNode mainNode = new CUIMainCUIFileNode(cui);
      treeView.Nodes.Add(mainNode);
      PopulateTMElements(mainNode.Nodes, cui);
      PopulateSKMLLElements(mainNode.Nodes,false,cui);
      Cursor.Current = Cursors.Default;
      treeView.EndUpdate();
      expandTopLevelNodes();
    }


    /// <summary>
    /// Also resets the selection to an empty list, so no removed node stays selected.
    /// </summary>
    public void ClearTree()
    {
      treeView.Nodes.Clear();
      treeView.SelectNodes(new System.Collections.ArrayList());
    }

		protected override void Dispose( bool disposing )
		{
			if ( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TreeViewControl));
            this.treeView = new Autodesk.AutoCAD.Customization.MultiSelectTreeview();
            this.SuspendLayout();
            // 
            // treeView
            // 
            this.treeView.AllowDrag = true;
            this.treeView.AllowDrop = true;
            this.treeView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this.treeView, "treeView");
            this.treeView.HideSelection = false;
            this.treeView.ItemHeight = 17;
            this.treeView.Name = "treeView";
            this.treeView.OverrideContextMenu = false;
            // 
            // TreeViewControl
            // 
            this.Controls.Add(this.treeView);
            this.Name = "TreeViewControl";
            resources.ApplyResources(this, "$this");
            this.ResumeLayout(false);

		}
		#endregion

    /// <summary>
    /// Elements appear in this order: workspaces, the toolbar and menu kinds, the shortcut and
    /// input kinds, then the partial files node. Partial file entries show their contents only when
    /// showPartialDetails is true.
    /// </summary>
    private void PopulateAsMainCUIFile(CustomizationSection cui, bool showPartialDetails)
    {
      ClearTree();
      mMainCUINode = new CUIMainCUIFileNode(cui);
      PopulateWorkspaces(mMainCUINode.Nodes, cui);
      PopulateTMElements(mMainCUINode.Nodes, cui);
      PopulateSKMLLElements(mMainCUINode.Nodes, false, cui);
      PopulateAllPartialCUIFiles(mMainCUINode.Nodes, cui, showPartialDetails);
      treeView.Nodes.Add(mMainCUINode);
      mCurrentCUIFile = cui;
      expandTopLevelNodes();
    }

    /// <summary>
    /// The workspaces node is shown when no host application services object is current, or when
    /// the flag check passes. A null file or null workspace collection adds nothing. The nested
    /// call resolves to the TreeNode overload and adds one child per workspace.
    /// </summary>
    private void PopulateWorkspaces(TreeNodeCollection treeNodes, CustomizationSection cui)
    {
      if (DatabaseServices.HostApplicationServices.Current == null || Utils.IsFlagOn(280u, true))
      {
        if (cui == null || cui.Workspaces == null)
          return;
        CUIWorkspacesNode wsNode = new CUIWorkspacesNode(cui.Workspaces, cui);
        treeNodes.Add(wsNode);
        PopulateWorkspaces(wsNode, cui);
        wsNode.Expand();
      }
    }

    /// <summary>
    /// The partial files container is added even when the file lists no partial files. Each listed
    /// path whose document loads becomes a partial file node; a path that cannot be loaded becomes
    /// an unresolved node, so it still appears.
    /// </summary>
    private void PopulateAllPartialCUIFiles(TreeNodeCollection parent, CustomizationSection cui, bool showDetails)
    {
      CUIPartialCUIFilesNode pcuifiles = new CUIPartialCUIFilesNode(cui);
      parent.Add(pcuifiles);
      PartialCuiFileCollection partialFiles = cui.PartialCuiFiles;
      if (partialFiles == null)
        return;
      foreach (string pcui in partialFiles)
      {
        Document doc = Document.GetPartialDocument(pcui);
        if (doc != null)
          PopulateAsPartialCUI(pcuifiles, pcui, doc.CUIFile, showDetails);
        else
          PopulateAsUnresolvedCUI(pcuifiles, pcui, cui);
      }
    }

    private void PopulateAsPartialCUI(CUITreeNode parent, string fname, CustomizationSection cui, bool showDetails)
    {
      CUIPartialCUIFileNode pcuinode = new CUIPartialCUIFileNode(fname, cui);
      parent.Nodes.Add(pcuinode);
      if (showDetails)
      {
        PopulateTMElements(pcuinode.Nodes, cui);
        PopulateSKMLLElements(pcuinode.Nodes, false, cui);
      }
    }

    /// <summary>
    /// Builds an empty section that describes a partial file that could not be loaded. Its menu
    /// group name comes from the file name: a path ending in "my tools.cuix" gives "MY TOOLS" and
    /// then "MY_TOOLS". The parent link ties it to the file that lists it.
    /// </summary>
    private void PopulateAsUnresolvedCUI(CUITreeNode parent, string pathname, CustomizationSection cuiFile)
    {
      string groupName = Path.GetFileNameWithoutExtension(pathname).ToUpper();
      groupName = groupName.Replace(' ', '_');

      CustomizationSection newCui = new CustomizationSection();
      newCui.CUIFileName = pathname;
      newCui.MenuGroupName = groupName;
      newCui.ParentCUI = cuiFile;
      CUIUnresolvedCUIFileNode entryNode = new CUIUnresolvedCUIFileNode(newCui);
      parent.Nodes.Add(entryNode);
    }

    /// <summary>
    /// Tool panels are added here directly unless EnableDashboard is set, in which case
    /// PopulateTMElements adds them, so a stand-alone file shows the panels node once.
    /// </summary>
    private void PopulateAsStandAloneCUIFile(TreeNodeCollection nodes, bool showEntries, CustomizationSection cui)
    {
      PopulateWorkspaces(nodes, cui);
      PopulateTMElements(nodes, cui);
      if (!EnableDashboard)
        PopulateToolPanels(nodes, cui);
      PopulateSKMLLElements(nodes, showEntries, cui);
    }

    /// <summary>
    /// Adds the interface kinds in tree order: quick access toolbars, ribbon, tool panels when
    /// EnableDashboard is on, toolbars, then menus. A null file or collection adds nothing.
    /// </summary>
    private void PopulateTMElements(TreeNodeCollection tnColl, CustomizationSection cui)
    {
      if (cui == null || tnColl == null)
        return;

      PopulateQuickAccessToolbar(tnColl, cui);
      PopulateRibbon(tnColl, cui);
      if (EnableDashboard)
      {
        PopulateToolPanels(tnColl, cui);
      }
      PopulateToolbars(tnColl, cui);
      PopulateMenus(tnColl, cui);
    }

    /// <summary>
    /// Adds the remaining kinds in tree order: quick properties, rollover tooltips, shortcut menus,
    /// keyboard shortcuts, double-click actions, mouse buttons, LISP files and legacy items.
    /// </summary>
    private void PopulateSKMLLElements(TreeNodeCollection tnColl, bool showEntries, CustomizationSection cui)
    {
      if (cui == null || tnColl == null)
        return;
      PopulateQuickProperties(tnColl, cui);
      PopulateRolloverTooltips(tnColl, cui);
      PopulateShortcutMenus(tnColl, cui);
      populateKeyboardShorcuts(tnColl, showEntries, cui);
      populateDoubleClickActions(tnColl, cui);
      populateMouseButtons(tnColl, cui);
      populateLispFiles(tnColl, cui);
      populateLegacy(tnColl, cui);
    }

    /// <summary>
    /// Each label is updated only after its node has been added, so the node is already attached to
    /// its parent at that point.
    /// </summary>
    private void PopulateWorkspaces(TreeNode parent, CustomizationSection cui)
    {
      if (cui.Workspaces == null)
        return;
      CUIWorkspaceNode wsTreeNode;
      foreach (Workspace ws in cui.Workspaces)
      {
        wsTreeNode = new CUIWorkspaceNode(ws, cui);
        parent.Nodes.Add(wsTreeNode);
        wsTreeNode.updateActiveLabel();
      }
    }


    /// <summary>
    /// Fills a workspace node with its toolbars, menus and dockable windows, in that order; each
    /// helper skips a null collection.
    /// </summary>
    internal void PopulateWorkspace(CUIWorkspaceNode wsNode, Workspace ws, CustomizationSection cui, bool showDockableWindow)
    {
      PopulateWsToolbars(wsNode, ws.WorkspaceToolbars, cui);
      PopulateWsMenus(wsNode, ws.WorkspacePopMenus, cui);
      PopulateDockableWindows(wsNode, ws.DockableWindows, cui);
    }

    /// <summary>
    /// A null parent, file or collection adds nothing.
    /// </summary>
    private void PopulateDockableWindows(TreeNode parent, WorkspaceDockableWindowCollection wsEsws, CustomizationSection cui)
    {
      if (parent == null || cui == null || wsEsws == null)
        return;
      CUIWSDockableWindowsNode dwNode = new CUIWSDockableWindowsNode(wsEsws, cui);
      parent.Nodes.Add(dwNode);
      dwNode.PopulateChildNodes();

    }

    private void PopulateWsMenus(TreeNode parent, WorkspacePopMenuCollection wsPopMenus, CustomizationSection cuiFile)
    {
      if (parent == null || wsPopMenus == null)
        return;
      CUIWSMenusNode mNode = new CUIWSMenusNode(wsPopMenus, cuiFile);
      parent.Nodes.Add(mNode);
      mNode.PopulateChildNodes();
    }

    private void PopulateWsToolbars(TreeNode parent, WorkspaceToolbarCollection wsToolbars, CustomizationSection cuiFile)
    {
      if (parent == null || wsToolbars == null)
        return;
      CUIWSToolbarsNode tbNode = new CUIWSToolbarsNode(wsToolbars, cuiFile);
      parent.Nodes.Add(tbNode);
      tbNode.PopulateChildNodes();
    }

    /// <summary>
    /// Fixed groups 1 to 4 are labelled click, shift+click, ctrl+click and ctrl+shift+click from
    /// resources; populateMouseButtonGroup skips any number the collection lacks. Custom groups
    /// follow, labelled by their first alias, and any group without an alias is left out.
    /// </summary>
    private void populateMouseButtons(TreeNodeCollection tnColl, CustomizationSection cui)
    {
      if (cui.MenuGroup.MouseButtons == null)
        return;
      ButtonGroupCollection btnGrps = cui.MenuGroup.MouseButtons;
      CUIMouseButtonsNode mBtnsNode = new CUIMouseButtonsNode(btnGrps, cui);
      tnColl.Add(mBtnsNode);

      ButtonGroup btnGroup;
      btnGroup = btnGrps.GetGroupByNumber(1);
      populateMouseButtonGroup(mBtnsNode, LocalResources.GetString("TV_Click"), btnGroup, cui);
      btnGroup = btnGrps.GetGroupByNumber(2);
      populateMouseButtonGroup(mBtnsNode, LocalResources.GetString("TV_ShiftClick"), btnGroup, cui);
      btnGroup = btnGrps.GetGroupByNumber(3);
      populateMouseButtonGroup(mBtnsNode, LocalResources.GetString("TV_CtrlClick"), btnGroup, cui);
      btnGroup = btnGrps.GetGroupByNumber(4);
      populateMouseButtonGroup(mBtnsNode, LocalResources.GetString("TV_CtrlShiftClick"), btnGroup, cui);

      ArrayList customGroups = btnGrps.GetCustomGroups();
      foreach (ButtonGroup btnGrp in customGroups)
      {
        if (btnGrp.Aliases.Count > 0)
          populateMouseButtonGroup(mBtnsNode, btnGrp.Aliases[0], btnGrp, cui);
      }
    }

    /// <summary>
    /// A null group adds nothing.
    /// </summary>
    private void populateMouseButtonGroup(CUITreeNode parent, string label, ButtonGroup btnGroup, CustomizationSection cuiFile)
    {
      if (btnGroup != null)
      {
        CUIMouseClickNode mBtnNode = new CUIMouseClickNode(btnGroup, label, cuiFile);
        parent.Nodes.Add(mBtnNode);
        mBtnNode.PopulateChildNodes();
      }
    }

    /// <summary>
    /// LISP files are listed when no host application services object is current or Utils.IsOEM
    /// reports false; a null collection adds nothing.
    /// </summary>
    private void populateLispFiles(TreeNodeCollection tnColl, CustomizationSection cui)
    {

      if (DatabaseServices.HostApplicationServices.Current == null || !Utils.IsOEM())
      {
        LspFileCollection lspFiles = cui.MenuGroup.LspFiles;
        if (lspFiles == null)
          return;
        CUILispFilesNode lspNode = new CUILispFilesNode(lspFiles, cui);
        tnColl.Add(lspNode);
        lspNode.PopulateChildNodes();
      }
    }

    /// <summary>
    /// Quick property and rollover tooltip nodes are added on every call. They share one node class
    /// and differ only by node type and resource key, and their children are not filled here.
    /// </summary>
    private void PopulateQuickProperties(TreeNodeCollection tnColl, CustomizationSection cui)
    {
      CUIQuickPropertyNode qpNode = new CUIQuickPropertyNode(cui, NodeTypes.QuickProperty, "TV_QuickProperty");
      tnColl.Add(qpNode);
    }

    private void PopulateRolloverTooltips(TreeNodeCollection tnColl, CustomizationSection cui)
    {
      CUIQuickPropertyNode tooltipNode = new CUIQuickPropertyNode(cui, NodeTypes.RolloverTooltip, "TV_RolloverToolTips");
      tnColl.Add(tooltipNode);
    }

    private void populateLegacy(TreeNodeCollection tnColl, CustomizationSection cui)
    {
      CUILegacyNode legacyNode = new CUILegacyNode(cui);
      tnColl.Add(legacyNode);
      legacyNode.PopulateChildNodes();
    }

    /// <summary>
    /// Always adds the node, built from the file's accelerators, and fills its children at once.
    /// </summary>
    private void populateKeyboardShorcuts(TreeNodeCollection tnColl, bool showEntries, CustomizationSection cui)
    {
      CUIKeyboardShortCutsNode aliasListNode = new CUIKeyboardShortCutsNode(cui.MenuGroup.Accelerators, cui);
      tnColl.Add(aliasListNode);
      aliasListNode.PopulateChildNodes();
    }

    private void PopulateShortcutMenus(TreeNodeCollection tnColl, CustomizationSection cuiFile)
    {
      if (tnColl == null)
        return;
      PopMenuCollection sPopMenus = cuiFile.MenuGroup.PopMenus;
      if (sPopMenus == null)
        return;


      CUIShortcutMenusNode smrNode = new CUIShortcutMenusNode(sPopMenus, cuiFile);
      tnColl.Add(smrNode);
      smrNode.PopulateChildNodes();
    }

    /// <summary>
    /// Looks the node up by its localized caption rather than by type or tag.
    /// </summary>
    private CUIShortcutMenusNode getAllShortcutMenusNode()
    {
      return FindTreeNode(LocalResources.GetString("TV_ShortcutMenus")) as CUIShortcutMenusNode;
    }

    /// <summary>
    /// Adds the menus node only when the file has a pop menu collection; the shortcut menus node is
    /// built from the same collection.
    /// </summary>
    private void PopulateMenus(TreeNodeCollection tnColl, CustomizationSection cuiFile)
    {
      if (tnColl == null)
        return;
      PopMenuCollection pMenus = cuiFile.MenuGroup.PopMenus;
      if (pMenus == null)
        return;


      CUIMenusNode mNode = new CUIMenusNode(pMenus, cuiFile);
      tnColl.Add(mNode);
      if (pMenus != null)
        mNode.PopulateChildNodes();

    }

    private void PopulateToolbars(TreeNodeCollection tnColl, CustomizationSection cui)
    {
      ToolbarCollection tbColl = cui.MenuGroup.Toolbars;
      if (tbColl == null || tnColl == null)
        return;


      CUIToolbarsNode tbNode = new CUIToolbarsNode(tbColl, cui);
      tnColl.Add(tbNode);
      tbNode.PopulateChildNodes();
    }

    /// <summary>
    /// Skipped when the panel set is null or holds no panels; short-circuit evaluation runs the
    /// null check before Panels is read.
    /// </summary>
    private void PopulateToolPanels(TreeNodeCollection tnColl, CustomizationSection cui)
    {
      if (cui.MenuGroup.DashboardPanelSet == null || tnColl == null || cui.MenuGroup.DashboardPanelSet.Panels.Count == 0)
        return;
      CUIPanelsNode panelsNode = new CUIPanelsNode(cui.MenuGroup.DashboardPanelSet.Panels, cui);
      tnColl.Add(panelsNode);
      panelsNode.PopulateChildNodes();
    }

    private void PopulateQuickAccessToolbar(TreeNodeCollection tnColl, CustomizationSection cui)
    {
      QuickAccessToolbarCollection qatColl = cui.MenuGroup.QuickAccessToolbars;
      if (qatColl == null || tnColl == null)
        return;
      CUIQATToolbarsNode qatNode = new CUIQATToolbarsNode(qatColl, cui);
      tnColl.Add(qatNode);
      qatNode.PopulateChildNodes();
    }

    /// <summary>
    /// The ribbon node is built from the whole file and needs only a non-null RibbonRoot.
    /// </summary>
    private void PopulateRibbon(TreeNodeCollection tnColl, CustomizationSection cui)
    {
      if (cui.MenuGroup.RibbonRoot == null || tnColl == null)
        return;
      CUIRootRibbonNode ribbonNode = new CUIRootRibbonNode(cui);
      tnColl.Add(ribbonNode);
      ribbonNode.PopulateChildNodes();
    }

    private void populateDoubleClickActions(TreeNodeCollection tnColl, CustomizationSection cui)
    {
      CUIDoubleClickActionsNode dblClkNode = new CUIDoubleClickActionsNode(cui.MenuGroup.DoubleClickActions, cui);
      tnColl.Add(dblClkNode);
      dblClkNode.PopulateChildNodes();
    }

    /// <summary>
    /// Expands roots only; deeper nodes keep their state.
    /// </summary>
    internal void expandTopLevelNodes()
    {
      foreach (TreeNode tn in treeView.Nodes)
        tn.Expand();
    }

    /// <summary>
    /// Reacts only to the toggle named by the localized "only show items in use" string. It clears
    /// the contextual tab states node's children and repopulates them; nothing happens if that node
    /// is not in the tree.
    /// </summary>
    internal void treeViewControl_ShowEmptyRibbonTabSelectorChanged(object sender, MenuItemToggledArgs e)
    {
      if (String.Compare(e.MenuItemName, LocalResources.GetString("CM_OnlyShowItemsInUse")) == 0)
      {
        CUITreeNode node = this.FindTreeNode(LocalResources.GetString("TV_RibbonContextualTabStates")) as CUITreeNode;
        if (node != null)
        {
          node.Nodes.Clear();
          node.PopulateChildNodes();
        }
      }
    }


    #region --- transparency

    /// <summary>
    /// Backing delegate for ItemSelected; null while nothing subscribes.
    /// </summary>
    private TVCItemSelectedArgsEventHandler itemSelected;


    public delegate void TVCItemSelectedArgsEventHandler(object sender, TVCItemSelectedArgs e);


    /// <summary>
    /// Add and remove are synchronized on this instance, so concurrent subscriptions cannot lose a
    /// handler.
    /// </summary>
    public event TVCItemSelectedArgsEventHandler ItemSelected
    {
      [MethodImpl(MethodImplOptions.Synchronized)]
      add { itemSelected += value; }
      [MethodImpl(MethodImplOptions.Synchronized)]
      remove { itemSelected -= value; }
    }


    /// <summary>
    /// Raises ItemSelected with this control as sender; with no subscribers it does nothing.
    /// </summary>
    public void FireSelectedItemEvent(TVCItemSelectedArgs arg)
    {
      if (itemSelected != null)
        itemSelected(this, arg);
    }

    #endregion

    #region --- context menu transparency

    private MenuItemToggledArgsEventHandler menuItemToggled;

    public delegate void MenuItemToggledArgsEventHandler(object sender, MenuItemToggledArgs e);

    /// <summary>
    /// Synchronized on this instance in the same way as ItemSelected.
    /// </summary>
    public event MenuItemToggledArgsEventHandler MenuItemToggled
    {
      [MethodImpl(MethodImplOptions.Synchronized)]
      add { menuItemToggled += value; }
      [MethodImpl(MethodImplOptions.Synchronized)]
      remove { menuItemToggled -= value; }
    }

    /// <summary>
    /// Raises MenuItemToggled with this control as sender; with no subscribers it does nothing.
    /// </summary>
    public void FireMenuItemToggledEvent(MenuItemToggledArgs arg)
    {
      if (menuItemToggled != null)
        menuItemToggled(this, arg);
    }

    #endregion
  }




	/// <summary>
	/// Carries the selected tree nodes. The list passed in is stored by reference, not copied, so
	/// later changes to it show through TreeNodes.
	/// </summary>
	public class TVCItemSelectedArgs : System.EventArgs
	{
		private System.Collections.ArrayList mCuiTreeNodes;

		public TVCItemSelectedArgs(System.Collections.ArrayList cuiTreeNodes)
		{
			this.mCuiTreeNodes=cuiTreeNodes;
		}

    public System.Collections.ArrayList TreeNodes
		{
			get
			{
				return(this.mCuiTreeNodes);
			}
		}
	}

  /// <summary>
  /// Names the context menu item that was toggled and its new checked value; both are fixed at
  /// construction.
  /// </summary>
  public class MenuItemToggledArgs : System.EventArgs
  {
    public MenuItemToggledArgs(string itemName, bool newValue)
    {
      MenuItemName = itemName;
      NewVlaue = newValue;
    }

    public string MenuItemName { get; private set; }
    public bool NewVlaue { get; private set; }
  }

}
