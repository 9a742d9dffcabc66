using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data;
using System.IO;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.Internal.Windows;

namespace Autodesk.AutoCAD.Customization
{
	public class CustomizeTreeView : System.Windows.Forms.UserControl
	{
		private SeparatorComboBox FileNavList;
		private System.Windows.Forms.ToolBar ToolBar;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.ToolBarButton OpenButton;
		private System.Windows.Forms.ToolBarButton SaveButton;
		private System.Windows.Forms.ToolBarButton ManageImageButton;
		private System.Windows.Forms.ImageList ToolbarImageList;
		private TreeViewControl treeViewControl;

		Document mMainCUIDoc;
		CUITreeNode mWSNode;
		ArrayList mPartialCUIDocs = new ArrayList();
		private ControlToolTip toolTip = new ControlToolTip();


		public CustomizeTreeView()
		{
            // This call is required by the Windows.Forms Designer.
			InitializeComponent();

            // Initialize the main toolbar and the TreeView image lists
            //
            // add the icons in order based on their TreeViewImageIndex ordinal value
            // so we can refer to them later
            AddGlobalIcon(ToolbarImageList, "LoadPartialCustomCustomizationFile_16");
            AddGlobalIcon(ToolbarImageList, "saveCustomizationFile_16");
            AddGlobalIcon(ToolbarImageList, "ImageManager_16");
            toolTip.SetToolTipForChildItems(ToolBar);
		}

        private void AddGlobalIcon(ImageList im, String rcname)
        {
            Icon ico = (Icon)GlobalResources.GetObject(rcname);
            if (ico != null)
            {
                im.Images.Add(ico);
                ico.Dispose();
            }

        }


		

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

        public TreeViewControl TreeViewControl
        {
            get
            {
                return treeViewControl;
            }
        }

        public SeparatorComboBox TheFileNavList
        {
            get
            {
                return FileNavList;
            }
        }

		public CustomizationSection MainCUIFile
		{
			get
			{
				if (mMainCUIDoc != null)
				{
					return mMainCUIDoc.CUIFile;
				}

				return null;
			}
		}

		public void EnterPopulateWorkspaceMode(CUIWorkspaceNode wsNode)
		{
			treeViewControl.Checkboxes = true;

			Workspace ws = wsNode.Tag as Workspace;

			// Check boxes are shown only for the branch holding this workspace node.
			treeViewControl.SetCheckboxState(wsNode.Parent, TreeViewControl.CheckedStatus.Visible);

			// Subscribed here and removed on exit so the selection colour hook only runs while a
			// workspace is being edited.
			treeViewControl.TreeView.AfterSelect += new TreeViewEventHandler(TreeView_AfterSelect);
			// The tree's own node for this workspace is looked up, since the one passed in may not
			// be the instance held by the tree.
			mWSNode = treeViewControl.FindTreeNode(wsNode) as CUITreeNode;

			treeViewControl.TreeView.SelectedNode = mWSNode;

			 // populate all the checkboxes
			foreach (CUIMainCUIFileNode node in treeViewControl.TreeView.Nodes)
			{
				node.EnterPopulateWorkspaceMode(ws);
			}

			// Switching files, saving and drag and drop are locked while the workspace is edited,
			// so the tree cannot change under the check states.
			FileNavList.Enabled = false;
			ToolBar.Enabled = false;
			treeViewControl.TreeView.AllowDrop = false;
			treeViewControl.TreeView.AllowDrag = false;

			treeViewControl.TreeView.OverrideContextMenu = true;
		}

		public void ExitPopulateWorkspaceMode()
		{
			CUITreeNode wsNode = mWSNode;
			mWSNode = null;
			treeViewControl.SetCheckboxState(TreeViewControl.CheckedStatus.Unchecked);
			TreeViewControl.SetTextColor(wsNode, treeViewControl.ForeColor);
			treeViewControl.TreeView.AfterSelect -= new TreeViewEventHandler(TreeView_AfterSelect);

			foreach (CUIMainCUIFileNode node in treeViewControl.TreeView.Nodes)
			{
				node.ExitPopulateWorkspaceMode();
			}

			// The top-level nodes are copied out before ClearTree and added back afterwards, so
			// the existing nodes and their children are kept while check boxes are turned off.
			ArrayList nodes = new ArrayList();
			foreach (TreeNode nd in TreeViewControl.TreeView.Nodes)
			{
				nodes.Add(nd);
			}

			TreeViewControl.ClearTree();
			treeViewControl.Checkboxes = false;

			foreach (TreeNode nd in nodes)
			{
				TreeViewControl.TreeView.Nodes.Add(nd);
			}

			FileNavList.Enabled = true;
			ToolBar.Enabled = true;
			treeViewControl.TreeView.AllowDrop = true;
			treeViewControl.TreeView.AllowDrag = true;
			treeViewControl.TreeView.OverrideContextMenu = false;

			// Selection is restored to the workspace node that was being edited, so the user
			// returns to where they started.
			treeViewControl.TreeView.SelectedNode = wsNode;
		}

        // called the first time through - before the UI is displayed
        internal void SelectInitialToolbarNode(String menuGroup, String tbUid)
        {
            // don't do anything if we are working on an initially empty file
            if (mMainCUIDoc == null || menuGroup == null || tbUid == null)
            {
                return;
            }

            // find which file is to be opened
            CustomizationSection cs = null;

            // first, see if we are opening the main file
            if (mMainCUIDoc.CUIFile.MenuGroup.Name == menuGroup)
            {
                cs = mMainCUIDoc.CUIFile;
            }
            // next, see if we are opening the enterprise file
            else if (Document.EnterpriseCUIDoc != null
                && Document.EnterpriseCUIDoc.CUIFile.MenuGroup.Name == menuGroup)
            {
                cs = Document.EnterpriseCUIDoc.CUIFile;
            }
            // next, see if we are opening a new enterprise file
            else if (Document.EnterpriseCUIFile != null)
            {
                cs = Document.EnterpriseCUIFile.getPartialCUI(menuGroup);
            }

            // finally see if we are opening a partial from the main file
            if (cs == null)
            {
                // ignore return of null
                cs = mMainCUIDoc.CUIFile.getPartialCUI(menuGroup);
            }

            // if not found, then something is wrong - an empty cui file?
            if (cs == null)
            {
                return;
            }

            TreeNode node = treeViewControl.TreeView.FindTreeNode(menuGroup);

            if (node == null)
            {
                return;
            }

            TreeNode tloNode = treeViewControl.TreeView.FindTreeNode(LocalResources.GetString("TV_Toolbars"), node.Nodes);
            if (tloNode == null)
            {
                return;
            }

            // expand the toolbar node (to add the extra level) and then back up a bit
            tloNode.Expand();

            // check for a panel to exist
            TreeNode panelsNode = treeViewControl.TreeView.FindTreeNode(LocalResources.GetString("TV_Panels"), node.Nodes);
            if (panelsNode != null)
            {
                panelsNode.Expand();
            }

            // use tbUid to find the toolbar to open
            Object obj = cs.getMenuObj(tbUid);

            // The uid can name another kind of menu object, and only toolbars and panels are
            // selected.
            if (!(obj is Toolbar) && !(obj is Panel))
            {
                return;
            }

            node = treeViewControl.TreeView.FindTreeNodeTag(obj);

            if (node == null)
            {
                return;
            }

            node.EnsureVisible();
            node.Expand();

            treeViewControl.TreeView.SelectedNode = node;
        }

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CustomizeTreeView));
			this.FileNavList = new SeparatorComboBox();
			this.ToolBar = new System.Windows.Forms.ToolBar();
			this.OpenButton = new System.Windows.Forms.ToolBarButton();
			this.SaveButton = new System.Windows.Forms.ToolBarButton();
			this.ManageImageButton = new System.Windows.Forms.ToolBarButton();
			this.ToolbarImageList = new System.Windows.Forms.ImageList(this.components);
			this.treeViewControl = new Autodesk.AutoCAD.Customization.TreeViewControl();
			this.SuspendLayout();
			// 
			// FileNavList
			// 
			resources.ApplyResources(this.FileNavList, "FileNavList");
			this.FileNavList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.FileNavList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.FileNavList.Name = "FileNavList";
			this.FileNavList.SelectionChangeCommitted += new System.EventHandler(this.FileNavList_SelectionChangeCommitted);
			// 
			// ToolBar
			// 
			resources.ApplyResources(this.ToolBar, "ToolBar");
			this.ToolBar.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.OpenButton,
            this.SaveButton,
            this.ManageImageButton});
			this.ToolBar.Divider = false;
			this.ToolBar.ImageList = this.ToolbarImageList;
			this.ToolBar.Name = "ToolBar";
			this.ToolBar.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.ToolBar_ButtonClick);
			// 
			// OpenButton
			// 
			resources.ApplyResources(this.OpenButton, "OpenButton");
			// 
			// SaveButton
			// 
			resources.ApplyResources(this.SaveButton, "SaveButton");
			// 
			// ManageImageButton
			// 
			resources.ApplyResources(this.ManageImageButton, "ManageImageButton");
			// 
			// ToolbarImageList
			// 
			this.ToolbarImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
			resources.ApplyResources(this.ToolbarImageList, "OpenSaveToolbar");
			this.ToolbarImageList.TransparentColor = System.Drawing.Color.Transparent;

			// 
			// treeViewControl
			// 
			resources.ApplyResources(this.treeViewControl, "treeViewControl");
			this.treeViewControl.Name = "treeViewControl";
			this.treeViewControl.TreeView.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.TreeView_AfterCheck);

			// 
			// CustomizeTreeView
			// 
			this.Controls.Add(this.ToolBar);
			this.Controls.Add(this.FileNavList);
			this.Controls.Add(this.treeViewControl);
			this.Name = "CustomizeTreeView";
			resources.ApplyResources(this, "$this");
			this.Load += new System.EventHandler(this.CustomizeTreeView_Load);
			this.ResumeLayout(false);

		}
		#endregion

		private void ToolBar_ButtonClick(object sender, System.Windows.Forms.ToolBarButtonClickEventArgs e)
		{
			if (e.Button == OpenButton)
			{
				OnOpen();
			}
			else if (e.Button == SaveButton)
			{
				OnSave();
			}
			else if (e.Button == ManageImageButton)
			{
				OnManageImages();
			}
		}

        private void OnSave()
        {
			MainForm.SaveDocument(mMainCUIDoc, false);

            foreach (Document doc in Document.PartialDocuments)
            {
                MainForm.SaveDocument(doc, false);
            }

			MainForm form = this.FindForm() as MainForm;
			if (form != null)
			{
				form.Activate();
			}
        }

        private void OnSaveAs()
        {
			OnSave();
        }

		internal void OnOpen()
		{
			Document doc = Document.OpenFileForPartial();
			if (doc != null)
			{
				// A file that is already loaded skips the prompt and merge and is only shown in
				// the tree again.
				if (!mPartialCUIDocs.Contains(doc))
				{
					using (IConfigurationSection configSection = Autodesk.AutoCAD.ApplicationServices.Application.UserConfigurationManager.OpenDialogSection(this))
					{
						// The warning is shown only when the partial file brings its own
						// workspaces and the user has not turned the message off.
						bool showMessage = ((doc.CUIFile != null) && (doc.CUIFile.Workspaces != null) && (doc.CUIFile.Workspaces.Count > 0));
						bool showPartialCUILoadMsg = (bool)configSection.ReadProperty("ShowPartialCUILoadMsg", true);
						DialogResult ret = DialogResult.OK;
						if (showPartialCUILoadMsg)
						{
							if (showMessage)
							{
								bool bShowValue = showPartialCUILoadMsg;
								ret = SuppressableMessageBox.Show(LocalResources.GetString("Partial_CUI_Load_Msg"), LocalResources.GetString("Partial_CUI_Load_Title"), ref showPartialCUILoadMsg);
								// The setting is written only when the user changed the check box
								// in the message box.
								if (bShowValue != showPartialCUILoadMsg)
								{
									configSection.WriteProperty("ShowPartialCUILoadMsg", showPartialCUILoadMsg);
								}
							}
						}
						if (ret == DialogResult.OK)
						{
							mPartialCUIDocs.Add(doc);
							// Menu and toolbar state is saved before the partial is merged into
							// the main file.
							Autodesk.AutoCAD.Internal.Utils.CUISaveMenuAndToolbarState();

							mMainCUIDoc.CUIFile.AddPartialMenu(doc.CUIFile);
							showPartial(doc);
							addToMRU(doc);
						}
						else
						{
							doc.Close();
							return;
						}
					}
				}

				// This runs for both new and already loaded files. For a new file it repeats the
				// tree fill that showPartial already did.
				treeViewControl.ClearTree();
				treeViewControl.PopulateAsPartialCUIFile(doc.CUIFile);
			}
		}

		/// <summary>
		/// Same flow as OnOpen, except workspaces are not merged and the tree is not redrawn. It
		/// returns null when the user cancels or the file is already loaded.
		/// </summary>
		internal Document OnReopen()
		{
			Document doc = Document.OpenFileForPartial();
			if (doc == null)
			{
				return null;
			}
			if (mPartialCUIDocs.Contains(doc))
			{
				return null;
			}

			using (IConfigurationSection configSection = Autodesk.AutoCAD.ApplicationServices.Application.UserConfigurationManager.OpenDialogSection(this))
			{
				bool showMessage = ((doc.CUIFile != null) && (doc.CUIFile.Workspaces != null) && (doc.CUIFile.Workspaces.Count > 0));
				bool showPartialCUILoadMsg = (bool)configSection.ReadProperty("ShowPartialCUILoadMsg", true);
				DialogResult ret = DialogResult.OK;
				if (showPartialCUILoadMsg)
				{
					if (showMessage)
					{
						bool bShowValue = showPartialCUILoadMsg;
						ret = SuppressableMessageBox.Show(LocalResources.GetString("Partial_CUI_Load_Msg"), LocalResources.GetString("Partial_CUI_Load_Title"), ref showPartialCUILoadMsg);
						if (bShowValue != showPartialCUILoadMsg)
						{
							configSection.WriteProperty("ShowPartialCUILoadMsg", showPartialCUILoadMsg);
						}
					}
				}
				if (ret == DialogResult.OK)
				{
					mPartialCUIDocs.Add(doc);
					Autodesk.AutoCAD.Internal.Utils.CUISaveMenuAndToolbarState();

					mMainCUIDoc.CUIFile.AddPartialMenu_NoWorkspaceMerge(doc.CUIFile);
					updateMRU();
				}
				else
				{
					doc.Close();
					return null;
				}
			}

			return doc;
		}

        internal void OnManageImages()
        {
			DataRowView dr = FileNavList.SelectedItem as DataRowView;
			if (dr == null)
			{
				return;
			}

			// Column 1 of the file list row holds the file name and column 0 holds the option
			// text; FileNavList_SelectionChangeCommitted reads both columns the same way.
			string filename = dr.Row.ItemArray[1] as string;

			Document doc = Document.GetPartialDocument(filename);
			if (doc == null)
			{
				return;
			}

			using (ImageManager imgForm = new ImageManager(doc))
			{
				imgForm.ShowDialog();
			}
        }

		internal void OnRepopulate()
		{
			showAllCustomizationFiles();
		}

		internal void OnRepopulateKeepCurrent()
		{
			DataRowView dr = FileNavList.SelectedItem as DataRowView;
			OnRepopulate();
			// The selected row is saved before the list is rebuilt and then selected again, and
			// the handler is called by hand because setting SelectedItem in code does not raise
			// SelectionChangeCommitted.
			FileNavList.SelectedItem = dr;
			FileNavList_SelectionChangeCommitted(FileNavList, null);
		}

		internal void OnOpenAllCustomizationFiles()
		{
			// the enterprise file must be opened first
			if (Document.EnterpriseCUIDoc == null && File.Exists(MainForm.EnterpriseCUIPath))
			{
				Document.OpenEnterpriseCUIFile();
				loadAllPartialCUIFiles(Document.EnterpriseCUIDoc, true);
			}

			mMainCUIDoc = Document.OpenMainCUIFile();
			if (mMainCUIDoc != null)
			{
				// now do partials and finally the main file
				loadAllPartialCUIFiles(mMainCUIDoc, false);

				showAllCustomizationFiles();
				addToMRU(mMainCUIDoc);
			}

			MainForm.initWSCURRENT();

		}

		private void loadAllPartialCUIFiles(Document mainDoc, bool makeReadOnly)
		{
			if (mainDoc == null)
			{
				return;
			}

			ArrayList partialFiles = getPartialFiles(mainDoc);

			Document doc;
			foreach (string filename in partialFiles)
			{
				// Partial files that are listed but missing on disk are skipped without notice.
				if (File.Exists(filename))
				{
					doc = Document.OpenFileForPartial(filename, makeReadOnly);
					if (doc != null)
					{
						mPartialCUIDocs.Add(doc);
						// Each partial is registered with its own parent file, enterprise or main,
						// not always with the main file.
						mainDoc.CUIFile.addPartialCUIToHashtable(doc.CUIFile);
						addToMRU(doc);
					}
				}
			}
		}

		private void showAllCustomizationFiles()
		{
			MainForm form = MainForm.mainTab;
			treeViewControl.PopulateAllCustomizationFiles(mMainCUIDoc.CUIFile);
			form.PopulateCustomizeTabCommandListForAllPartialCuis();
			MainForm.SelectMRU(FileNavList, mMainCUIDoc.CUIFile.CUIFileName);
		}

		private void showPartial(Document doc)
		{
			treeViewControl.ClearTree();
			treeViewControl.PopulateAsPartialCUIFile(doc.CUIFile);
			treeViewControl.TreeView.SelectedNode = treeViewControl.TreeView.Nodes[0];

			MainForm form = MainForm.mainTab;
			form.PopulateCustomizeTabCommandList(doc);
			MainForm.SelectMRU(FileNavList, mMainCUIDoc.CUIFile.CUIFileName);
		}

		private void showMainOnly()
		{
			treeViewControl.ClearTree();
			treeViewControl.PopulateAsMainCUIFile(mMainCUIDoc.CUIFile);
			treeViewControl.TreeView.SelectedNode = treeViewControl.TreeView.Nodes[0];

			MainForm form = MainForm.mainTab;
			form.PopulateCustomizeTabCommandList(mMainCUIDoc);
			MainForm.SelectMRUMainCUI(FileNavList, mMainCUIDoc.CUIFile.CUIFileName);
		}

		private void showEnterpriseOnly()
		{
			Document doc = Document.EnterpriseCUIDoc;
			if (doc != null)
			{
				treeViewControl.ClearTree();
				treeViewControl.PopulateEnterpriseFile();
				treeViewControl.TreeView.SelectedNode = treeViewControl.TreeView.Nodes[0];

				MainForm form = MainForm.mainTab;
				form.PopulateCustomizeTabCommandList(doc);
				MainForm.SelectMRU(FileNavList, doc.CUIFile.CUIFileName);
			}
		}

		private void showPartialAsStandalone(string filename)
		{
			Document doc = Document.GetPartialDocument(filename);
			if (doc != null)
			{
				treeViewControl.ClearTree();
				treeViewControl.PopulateAsPartialCUIFile(doc.CUIFile);
				treeViewControl.TreeView.SelectedNode = treeViewControl.TreeView.Nodes[0];

				MainForm form = MainForm.mainTab;
				form.PopulateCustomizeTabCommandList(doc);
				MainForm.SelectMRU(FileNavList, doc.CUIFile.CUIFileName);
			}
		}

		private void treeViewControl_MouseDown(object sender, MouseEventArgs e)
		{
			if (e.Clicks == 2)
			{
				TreeNode node = treeViewControl.TreeView.GetNodeAt(e.X, e.Y);
				CUIWorkspaceNode wsnode = node as CUIWorkspaceNode;
				if (wsnode != null)
				{
					MainForm frm = MainForm.mainTab;
					if (frm != null)
					{
						frm.PopulateWorkspaceMode(wsnode);
					}
				}
			}
		}

		private void CustomizeTreeView_Load(object sender, System.EventArgs e)
		{
			treeViewControl.TreeView.BeforeExpand += new TreeViewCancelEventHandler(TreeView_BeforeExpand);
		}

		private void TreeView_BeforeExpand(object sender, TreeViewCancelEventArgs e)
		{
			CUIContainerTreeNode containerNode = e.Node as CUIContainerTreeNode;
			if (containerNode != null)
			{
				containerNode.OnBeforeExpand(e);
			}
		}

		private void FileNavList_SelectionChangeCommitted(object sender, System.EventArgs e)
		{
			DataRowView dr = FileNavList.SelectedItem as DataRowView;
			if (dr == null)
			{
				return;
			}

			string opt = dr.Row.ItemArray[0] as string;
			string filename = dr.Row.ItemArray[1] as string;

			// The option rows are told apart from file rows by comparing their localized label
			// text.
			if (opt == LocalResources.GetString("DLG_Open"))
			{
				OnOpen();
				return;
			}
			if (opt == LocalResources.GetString("DLG_SaveAs"))
			{
				OnSave();
				return;
			}
			if (opt == LocalResources.GetString("DLG_AllCustomizationFiles"))
			{
				showAllCustomizationFiles();
				return;
			}
			// File names are compared without regard to case, to match the lower-cased names in
			// the file list. This assumes mMainCUIDoc is not null.
			if (String.Compare(filename, mMainCUIDoc.Filename, true) == 0)
			{
				// right now the main file has to be open to get here
				showMainOnly();
				return;
			}
			if (String.Compare(filename, MainForm.EnterpriseCUIPath, true) == 0)
			{
				// right now the enterprise file will always be open to get here
				showEnterpriseOnly();
				return;
			}

			showPartialAsStandalone(filename);
		}

		private ArrayList getPartialFromMainAndEnterpriseFiles()
		{
			// Main file partials come first, followed by enterprise partials; a null document adds
			// nothing.
			ArrayList ar = getLoadedPartialFiles(Document.MainCuiDoc);
			ar.AddRange(getLoadedPartialFiles(Document.EnterpriseCUIDoc));
			return ar;
		}

		private ArrayList getLoadedPartialFiles(Document mainDoc)
		{
			ArrayList arMRU = new ArrayList();

			if (mainDoc == null || mainDoc.CUIFile.PartialCuiFiles == null)
			{
				return arMRU;
			}

			foreach (string filename in mainDoc.CUIFile.PartialCuiFiles)
			{
				// check only open docs to see the current state
				if (Document.GetPartialDocument(filename) == null)
				{
					continue;
				}

				// Names are lower-cased so they match the case-insensitive comparisons used
				// elsewhere.
				arMRU.Add(filename.ToLower());
			}

			return arMRU;
		}

		private ArrayList getPartialFiles(Document mainDoc)
		{
			ArrayList arMRU = new ArrayList();
			
			if (mainDoc == null || mainDoc.CUIFile.PartialCuiFiles == null)
			{
				return arMRU;
			}

			foreach (string filename in mainDoc.CUIFile.PartialCuiFiles)
			{
				arMRU.Add(filename);
			}
						
			return arMRU;
		}

		private void addToMRU(Document doc)
		{
			ArrayList arMRU = getPartialFromMainAndEnterpriseFiles();
			// A document with no file name is not added, but the list is still rebuilt and a
			// selection is still attempted.
			if (doc.Filename != null)
			{
				MainForm.AddMRUFile(arMRU, doc, -1);
			}

			MainForm.InitMRUDropDownList(FileNavList, false, false, arMRU, true, false);
			MainForm.SelectMRU(FileNavList, doc.Filename);
		}
		internal void updateMRU()
		{
			ArrayList arMRU = getPartialFromMainAndEnterpriseFiles();
			MainForm.InitMRUDropDownList(FileNavList, false, false, arMRU, true, false);
		}

		// Does the workspace work - add/remove toolbars, popmenus?
		private void TreeView_AfterCheck(object sender, TreeViewEventArgs e)
		{
			// mWSNode == null means we are not in workspaceMode
			if (mWSNode == null)
			{
				return;
			}

			CUITreeNode node = e.Node as CUITreeNode;

			CustomizationSection mainCUI = mMainCUIDoc.CUIFile;
			Workspace ws = mWSNode.Tag as Workspace;
			ArrayList arrTouchedWSObjs = new ArrayList();

			//    Fix 47203
			//    we need to consider the resulting effect of checking or unchecking a node in this event, regardless. 
			//    The user might go back and forth to make no change in the result of the behavior of a workspace,
			//    when the present state of the workspace indicates that any save of the workspace object itself would result in no useful content.
			//        Example scenario where we need to fire the event, regardless of filter logic involving CheckedStatus or any other condition:
			//  (1) For a particular workspace object, by default none of the toolbar nodes are checked.
			//  (2) In such a case (1), and thus without firing the modified event below, the workspace object would be:
			//         representing a condition no different than if a new workspace were created with no toolbar objects inside it, and
			//         in that case, when the command was to save customizations and close (or save or saveas), the new document would
			//         strip out the <Workspace></Workspace> block entirely.
			//  (3) Now, even without this fire modified event here in this present situation, the cui file on disk would not be saved with a workspace block in it.
			//       
			//       But consider the workflow of the User:
			//  (4) where the scenario involves a user actually going back and forth on node checkboxes, and/or correcting their intent,
			//      before they trigger the save command
			//      Then, for the workspace to remain complete or not in the resulting save of the file on disk,
			//      depends on whether:
			//  (5) the save commands or actions occur when the object in question (workspace) was left in a non-empty or empty state.
			//  (6) Therefore, we need to fire the event here, regardless.
			mainCUI.SetWorkspacesAreModified();
			// Any exception thrown while updating workspace objects is swallowed here, so the
			// repopulate and modified-event steps below still run with whatever objects were
			// touched before the failure.
			try
			{
				if (node is CUIToolbarNode)
				{
					// the the workspace did not contain this toolbar, so create one and add it to the Workspace

					// see if the toolbar is already in the current workspace
					WorkspaceToolbar wsToolbar = mainCUI.FindWSToolbar(ws, node.Tag as Toolbar, node.CUIFile.MenuGroup.Name);
					if (wsToolbar == null && node.Checked)
					{
						// create the toolbar since it is visible
						wsToolbar = mainCUI.CreateWSToolbar(ws, node.Tag as Toolbar, node.CUIFile);
					}

                    // Display is written as 1 for shown and 0 for hidden, copied from this node's
                    // check state; when the toolbar was absent from the workspace and the node is
                    // unchecked, nothing was created above.
                    wsToolbar.Display = node.Checked ? 1 : 0;
					arrTouchedWSObjs.Add(wsToolbar);
				}
				else if (node is CUIToolbarsNode)
				{
					foreach (CUITreeNode childNode in node.Nodes)
					{
						// see if the toolbar is already in the current workspace
						WorkspaceToolbar wsToolbar = mainCUI.FindWSToolbar(ws, childNode.Tag as Toolbar, childNode.CUIFile.MenuGroup.Name);
						// Unlike the single toolbar case, a missing entry is created even when
						// unchecked, so each toolbar under the group ends up with an explicit
						// workspace entry.
						if (wsToolbar == null)
						{
							// create the toolbar even if it is not visible so 
							// it will be hidden, as it was before
							wsToolbar = mainCUI.CreateWSToolbar(ws, childNode.Tag as Toolbar, node.CUIFile);
						}

                        // Every child takes the parent group's check state, not its own, so
                        // checking the Toolbars node shows all its toolbars and unchecking it
                        // hides them all.
                        wsToolbar.Display = node.Checked ? 1 : 0;
						arrTouchedWSObjs.Add(wsToolbar);
					}
				}
				else if (node is CUIQATToolbarNode)
				{
					// the workspace did not contain this toolbar, so create one and add it to the Workspace
					// see if the toolbar is already in the current workspace
					WorkspaceQuickAccessToolbar wsQATToolbar = mainCUI.FindWSQuickAccessToolbar(ws, node.Tag as QuickAccessToolbar, node.CUIFile.MenuGroup.Name);
					if (wsQATToolbar == null && node.Checked)
					{
						// create the toolbar since it is visible
						wsQATToolbar = mainCUI.CreateWSQuickAccessToolbar(ws, node.Tag as QuickAccessToolbar, node.CUIFile);
						wsQATToolbar.FireModifiedEvent();
					}
					else if(node.Checked == false)
					{
					    //We are dealing with a WS with no QAT attached
						//user is unchecking the node - so we will disable display QAT in the WS
						//this QAT will be attached to the WS only if the corresponding WS is set current
						ws.WorkspaceQuickAccessToolbar = null;
					}

					// you have to disable the QAT checkbox even when you are not in
					// customize workspace mode
					// therefore set the state of all the QATNodes here
					SetQATCheckStatesInTree(ws, TreeViewControl.TreeView.Nodes);

					// This can add null when the node was unchecked or an existing entry was found
					// elsewhere; the list is passed on to RePopulateWorkspace as is.
					arrTouchedWSObjs.Add(wsQATToolbar);
				}
				else if (node is CUIMenuNode)
				{
					WorkspacePopMenu wsPop = mainCUI.FindWSPop(ws, node.Tag as PopMenu, node.CUIFile.MenuGroup.Name);
					if (wsPop == null)
					{
						wsPop = mainCUI.CreateWSPop(ws, node.Tag as PopMenu, node.CUIFile.MenuGroup.Name);
					}

                    wsPop.Display = node.Checked ? 1 : 0;
					arrTouchedWSObjs.Add(wsPop);
				}
				else if (node is CUIMenusNode)
				{
					foreach (CUITreeNode childNode in node.Nodes)
					{
						WorkspacePopMenu wsPop = mainCUI.FindWSPop(ws, childNode.Tag as PopMenu,
												childNode.CUIFile.MenuGroup.Name);
						if (wsPop == null)
						{
							wsPop = mainCUI.CreateWSPop(ws, childNode.Tag as PopMenu, childNode.CUIFile.MenuGroup.Name);
						}

                        // As with the toolbar group, each menu takes the group node's check state,
                        // and missing entries are created whether checked or not.
                        wsPop.Display = node.Checked ? 1 : 0;
						arrTouchedWSObjs.Add(wsPop);
					}
				}
				else if (node is CUIRibbonTabSourceNode)
				{
					CUIRibbonTabSourceNode rtNode = node as CUIRibbonTabSourceNode;

					if (node.Checked)
					{
						// add one or more tabs to the workspace
						ICollection tabSources = mainCUI.MergeOrAddTabToWorkspace(ws, rtNode.TabSource);
						// Only the single-tab branch checks Count; both branches tolerate a null
						// result from the merge.
						if (tabSources != null && tabSources.Count > 0)
						{
							foreach (object tabSource in tabSources)
							{
								arrTouchedWSObjs.Add(tabSource);
							}
						}
					}
					else
					{
						// will remove the single tab in this tab source
						mainCUI.RemoveTabFromWorkspace(ws, rtNode.TabSource);
					}
				}
				else if (node is CUIRootRibbonTabsNode)
				{
					foreach (CUITreeNode childNode in node.Nodes)
					{
						CUIRibbonTabSourceNode rtNode = childNode as CUIRibbonTabSourceNode;

						// The group's check state decides add or remove for every child tab
						// source; a child that is not a tab source node would make rtNode null and
						// end the loop through the catch below.
						if (node.Checked)
						{
							// add one or more tabs to the workspace
							ICollection tabSources = mainCUI.MergeOrAddTabToWorkspace(ws, rtNode.TabSource);
							if (tabSources != null)
							{
								foreach (object tabSource in tabSources)
								{
									arrTouchedWSObjs.Add(tabSource);
								}
							}
						}
						else
						{
							// will remove the single tab in this tab source
							mainCUI.RemoveTabFromWorkspace(ws, rtNode.TabSource);
						}
					}
				}
			}
			catch (Exception)
			{
			}

			// go to each workspace object selected in the list view
			// and re-populate from mainCUIFile
			// figure out what workspace object(s) are selected in the list view
			MainForm.mainTab.RePopulateWorkspace(mWSNode as CUIWorkspaceNode, arrTouchedWSObjs);

			// Fired after repopulating so the workspace is marked changed even if the try block
			// failed part way.
			ws.FireModifiedEvent();
		}

		// after moving in and out of workspace mode,
		// there is no way to tell if no visible toolbars are contained
		// in the workspace in which case the QAT node should be unchecked
		private void SetQATCheckStatesInTree(Workspace ws, TreeNodeCollection nodes)
		{
		    if (nodes == null)
		    {
		        return;
		    }

		    foreach (TreeNode node in nodes)
			{
				// Do not anticipate QAT as child, hence no such code path.
				if (node is CUIQATToolbarNode)
				{
					CUIQATToolbarNode qatNode = node as CUIQATToolbarNode;
					qatNode.SetCustomizeWorkspaceModeCheckState(ws);
				}
				else if (node != null)
				{
					SetQATCheckStatesInTree(ws, node.Nodes);
				}
			}
		}
        
        private void TreeView_AfterSelect(object sender, TreeViewEventArgs e)
		{
			// reset the color in case it is diffferent than the default
			if (mWSNode != null)
			{
				// While in workspace mode the edited workspace node is kept blue after any
				// selection change; ExitPopulateWorkspaceMode puts back the normal colour.
				mWSNode.ForeColor = System.Drawing.Color.Blue;
			}
		}
    }
}
