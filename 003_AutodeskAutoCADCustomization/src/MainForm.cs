using System;
using System.Collections;
using System.Collections.ObjectModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using AcApp = Autodesk.AutoCAD.ApplicationServices.Application;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// The Customize User Interface dialog. Its Customize tab holds the tree of the loaded
    /// customization files (main file, partial files, enterprise file), the list of their commands,
    /// the property grid of the selected element with its button image and previews, and the
    /// shortcut keys; its Transfer tab holds two trees that items are dragged between, each on a
    /// file of its own. The commands cui, quickcui, cuiimport and cuiexport open it.
    /// </summary>
    public partial class MainForm : Form
    {
        public enum TabPageIndex
        {
            CustomizeTab = 0,
            TransferTab = 1,
        }

        public static readonly TabPageIndex CustomisationTab = TabPageIndex.CustomizeTab;

        /// <summary>The dialog while it is open.</summary>
        public static MainForm mainTab;

        private static Workspace wsCurrent;

        /// <summary>Whether the ribbon's contextual tab selectors without tabs are listed.</summary>
        public static bool ShowEmptyRibbonTabSelector { get; set; }

        /// <summary>The tree nodes (or command list entries) copied for pasting.</summary>
        public ArrayList mCopiedItems = new ArrayList();

        private readonly TabControl tabs = new TabControl { Dock = DockStyle.Fill };
        private readonly CustomizeTreeView customizeTreeView = new CustomizeTreeView { Dock = DockStyle.Fill };
        private readonly CommandListControl commandList = new CommandListControl { Dock = DockStyle.Fill };
        private readonly PropertyControl propertyControl = new PropertyControl { Dock = DockStyle.Fill };
        private readonly ShortcutsGroup shortcutsGroup = new ShortcutsGroup { Dock = DockStyle.Bottom, Height = 220, Visible = false };
        private readonly ButtonControl buttonControl = new ButtonControl { Dock = DockStyle.Top, Visible = false };
        private readonly DshbdPanelPreview panelPreview = new DshbdPanelPreview { Dock = DockStyle.Top, Visible = false };
        private readonly ToolbarPreview toolbarPreview = new ToolbarPreview { Dock = DockStyle.Top, Visible = false };
        private readonly TransferTreeView leftTransfer = new TransferTreeView { Dock = DockStyle.Fill };
        private readonly TransferTreeView rightTransfer = new TransferTreeView { Dock = DockStyle.Fill, TransferLeftToRight = false };
        private readonly Button okButton = new Button { Text = "OK", DialogResult = DialogResult.OK };
        private readonly Button applyButton = new Button { Text = "Apply" };
        private readonly Button cancelButton = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
        private CUIWorkspaceNode workspaceModeNode;

        public MainForm() : this(TabPageIndex.CustomizeTab) { }

        public MainForm(TabPageIndex startTab)
        {
            Text = LocalResources.GetString("DLG_CustomizeUserInterface");
            Name = "MainForm";
            ClientSize = new Size(900, 640);
            StartPosition = FormStartPosition.CenterScreen;
            KeyPreview = true;

            SplitContainer leftSplit = new SplitContainer { Dock = DockStyle.Fill, Orientation = System.Windows.Forms.Orientation.Horizontal };
            leftSplit.Panel1.Controls.Add(customizeTreeView);
            leftSplit.Panel2.Controls.Add(commandList);
            System.Windows.Forms.Panel right = new System.Windows.Forms.Panel { Dock = DockStyle.Fill };
            right.Controls.Add(propertyControl);
            right.Controls.Add(shortcutsGroup);
            right.Controls.Add(toolbarPreview);
            right.Controls.Add(panelPreview);
            right.Controls.Add(buttonControl);
            SplitContainer customizeSplit = new SplitContainer { Dock = DockStyle.Fill };
            customizeSplit.Panel1.Controls.Add(leftSplit);
            customizeSplit.Panel2.Controls.Add(right);
            TabPage customizePage = new TabPage(LocalResources.GetString("DLG_CustomizeTab")) { Name = "CustomizeTab" };
            customizePage.Controls.Add(customizeSplit);

            SplitContainer transferSplit = new SplitContainer { Dock = DockStyle.Fill };
            transferSplit.Panel1.Controls.Add(leftTransfer);
            transferSplit.Panel2.Controls.Add(rightTransfer);
            TabPage transferPage = new TabPage(LocalResources.GetString("DLG_TransferTab")) { Name = "TransferTab" };
            transferPage.Controls.Add(transferSplit);

            tabs.TabPages.Add(customizePage);
            tabs.TabPages.Add(transferPage);
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 34 };
            buttons.Controls.AddRange(new Control[] { cancelButton, applyButton, okButton });
            Controls.Add(tabs);
            Controls.Add(buttons);
            AcceptButton = okButton;
            CancelButton = cancelButton;

            customizeTreeView.TreeViewControl.ItemSelected += TreeItemSelected;
            commandList.EventHandler += CommandListEvent;
            buttonControl.OnEvent += ButtonControlEvent;
            // OK saves as the dialog closes (before its files are closed); Apply saves and stays.
            FormClosing += (s, e) => { if (DialogResult == DialogResult.OK) SaveAll(); };
            applyButton.Click += (s, e) => SaveAll();
            tabs.SelectedIndexChanged += (s, e) => OnTabChanged();

            mainTab = this;
            tabs.SelectedIndex = (int)startTab;
            customizeTreeView.OnOpenAllCustomizationFiles();
            if (startTab == TabPageIndex.TransferTab)
                OnTabChanged();
        }

        /// <summary>The command list is filled once the dialog is laid out, so its columns share the list's width; the
        /// shortcuts of the open files are listed then too, so the keys dialog knows the keys they hold.</summary>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            PopulateCustomizeTabCommandList(Document.MainCuiDoc);
            ShowShortcuts();
        }

        protected override bool ProcessDialogKey(Keys keyData)
        {
            return !OpenList.TakesKey(this, keyData) && base.ProcessDialogKey(keyData);
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            base.OnFormClosed(e);
            if (mainTab == this)
                mainTab = null;
            Document.CloseAll();
        }

        #region Tabs and controls
        public TabPageIndex SelectedTab
        {
            get { return (TabPageIndex)tabs.SelectedIndex; }
            set { tabs.SelectedIndex = (int)value; }
        }

        public CustomizeTreeView TheCustomizeTreeView { get { return customizeTreeView; } }

        public TreeViewControl TreeViewControl { get { return customizeTreeView.TreeViewControl; } }

        public PropertyControl CustPagePropertyControl { get { return propertyControl; } }

        public CommandListControl CommandListControl { get { return commandList; } }

        public ShortcutsGroup ShortcutsGroup { get { return shortcutsGroup; } }

        public ButtonControl ButtonControl { get { return buttonControl; } }

        public DshbdPanelPreview DshbdPanelPreview { get { return panelPreview; } }

        public TransferTreeView getLeftTransferTreeView { get { return leftTransfer; } }

        public TransferTreeView getRightTransferTreeView { get { return rightTransfer; } }

        public CustomizationSection TransferLeftMainCUIFile { get { return leftTransfer.MainCUIFile; } }

        public CustomizationSection TransferRightMainCUIFile { get { return rightTransfer.MainCUIFile; } }

        /// <summary>The right-hand panels fold away only on the Customize tab.</summary>
        public bool checkRightPanel(Control panel)
        {
            return SelectedTab == TabPageIndex.CustomizeTab;
        }

        /// <summary>The Transfer tab opens the main file on the left and a new file on the right the first time.</summary>
        private void OnTabChanged()
        {
            if (SelectedTab != TabPageIndex.TransferTab)
                return;
            // The recent files of earlier sessions are read before the halves open theirs.
            if (TransferTreeView.MRUFiles.Count == 0)
                TransferTreeView.LoadMRUFromRegistry();
            if (leftTransfer.Document == null)
                leftTransfer.OnOpenMainCUI();
            if (rightTransfer.Document == null)
                rightTransfer.OnNewFile();
        }

        /// <summary>Shows the properties of the element selected in the tree.</summary>
        private void TreeItemSelected(object sender, TVCItemSelectedArgs e)
        {
            if (e.TreeNodes == null || e.TreeNodes.Count == 0)
            {
                propertyControl.Clear();
                return;
            }
            CUITreeNode node = e.TreeNodes[0] as CUITreeNode;
            if (node == null)
                return;
            buttonControl.Visible = false;
            shortcutsGroup.Visible = node.NodeType == NodeTypes.KeyboardShortCuts;
            if (shortcutsGroup.Visible)
                ShowShortcuts();
            CustomizationElement element = node.Tag as CustomizationElement;
            if (element != null)
                propertyControl.SetProperties(element, node);
            else if (node.Tag is CustomizationSection)
                propertyControl.SetCustomizationSectionProperties((CustomizationSection)node.Tag, node);
            else
                propertyControl.Clear();
            Toolbar toolbar = node.Tag as Toolbar;
            if (toolbar != null)
                updateToolbarPreview(toolbar);
        }

        /// <summary>The shortcut keys and temporary overrides of the open files in the shortcuts pane.</summary>
        private void ShowShortcuts()
        {
            ShortcutsList entries = new ShortcutsList();
            foreach (CustomizationSection cs in GetCustomizationSections())
            {
                foreach (MenuAccelerator accelerator in cs.MenuGroup.Accelerators)
                    entries.Add(new ShortcutsEntry(cs, accelerator, accelerator.ElementID, accelerator.Name, accelerator.AcceleratorShortcutKey, new ShortcutsFilter(ShortcutsGroup.Type.Accelerator, ShortcutsGroup.Status.Active)));
                foreach (TemporaryOverride ovr in cs.MenuGroup.TemporaryOverrides)
                    entries.Add(new ShortcutsEntry(cs, ovr, ovr.ElementID, ovr.Name, ovr.OverrideShortcutKey, new ShortcutsFilter(ShortcutsGroup.Type.TemporaryOverride, ShortcutsGroup.Status.Active)));
            }
            shortcutsGroup.SetEntries(entries, ShortcutsGroup.Type.All);
            KeyToCommandMap.reinit(entries);
        }

        /// <summary>
        /// The command list's actions: a chosen command shows its properties and button image; New
        /// adds a command to the main file, Delete takes the chosen ones out of their files, Rename
        /// gives the command the name typed in the list, Reset takes the command back to the shipped
        /// file's macro; Find and Replace open the search among the commands.
        /// </summary>
        private void CommandListEvent(object from, CommandListEventArgs args)
        {
            UidPair uid = args.Selected == null || args.Selected.Count == 0 ? null : args.SelectedSingle;
            MenuMacro macro = uid == null || uid.Cui == null ? null : uid.Cui.getMenuMacro(uid.Uid);
            switch (args.Action)
            {
                case EventAction.Selected:
                case EventAction.DoubleClick:
                case EventAction.Edit:
                    shortcutsGroup.Visible = false;
                    if (macro == null)
                        break;
                    propertyControl.SetProperties(macro, null);
                    buttonControl.Visible = true;
                    buttonControl.SetCurrent(uid.Cui, macro, macro.macro.SmallImage, macro.macro.LargeImage);
                    break;
                case EventAction.New:
                    if (Document.MainCuiFile != null)
                        CommandListInterface.AddNew(commandList, Document.MainCuiFile);
                    break;
                case EventAction.Delete:
                    if (args.Selected == null || !ConfirmDelete(args.Selected.Count > 1))
                        break;
                    foreach (UidPair pair in args.Selected)
                    {
                        MenuMacro deleted = pair.Cui.getMenuMacro(pair.Uid);
                        if (deleted != null)
                        {
                            deleted.Parent.MenuMacros.Remove(deleted);
                            deleted.Parent.SetIsModified();
                        }
                    }
                    commandList.Remove(args.Selected);
                    propertyControl.Clear();
                    buttonControl.Visible = false;
                    break;
                case EventAction.Rename:
                    CommandListEntry renamed = commandList.Entries.Cast<CommandListEntry>().FirstOrDefault(entry => entry.UidPair == uid);
                    if (macro != null && renamed != null)
                        macro.macro.Name = renamed.CommandName;
                    break;
                case EventAction.Reset:
                    if (macro == null)
                        break;
                    macro.ResetToDefault();
                    commandList.updateEntry(macro.macro);
                    propertyControl.SetProperties(macro, null);
                    break;
                case EventAction.Find:
                case EventAction.Replace:
                    new FindReplaceInterface(commandList, TreeViewControl.TreeView, propertyControl, uid, args.Action == EventAction.Replace, false, true);
                    break;
            }
        }

        /// <summary>An image chosen in the button image pane becomes the command's small and/or large image.</summary>
        private void ButtonControlEvent(object sender, ButtonControlEventArgs e)
        {
            MenuMacro macro = e.Macro as MenuMacro;
            if (e.Action != ButtonControlAction.IconSelected || macro == null)
                return;
            if (e.SmallSelected)
                macro.macro.SmallImage = e.ResourceId;
            if (e.LargeSelected)
                macro.macro.LargeImage = e.ResourceId;
            propertyControl.SetProperties(macro, null);
        }

        public void DisplayGeneralProperties() { propertyControl.Clear(); }

        public void UpdateObjectTypesView() { customizeTreeView.OnRepopulateKeepCurrent(); }

        public void updateObjectTypeCollectionTreeForOverrides(ObjectTypeCollection objectTypes) { customizeTreeView.OnRepopulateKeepCurrent(); }

        /// <summary>Forgets the generated property lists of the quick-property (or rollover) object types of every loaded file.</summary>
        public void resetAllLoadedCUIsObjectTypeList(bool rolloverTooltips)
        {
            foreach (CustomizationSection cs in GetCustomizationSections())
                cs.MenuGroup.SetModifiedItems(rolloverTooltips ? MenuGroup.ItemsCollection.RolloverTooltipObjectTypes : MenuGroup.ItemsCollection.QuickPropertiesObjectTypes);
            customizeTreeView.OnRepopulateKeepCurrent();
        }

        public void SetObjectTypeAsCurrentSelection(object objectType)
        {
            CUITreeNode node = TreeViewControl.FindTreeNodeTag(objectType);
            if (node != null)
                TreeViewControl.TreeView.SelectedNode = node;
        }

        public void InitializeButtonControlImages()
        {
            buttonControl.SetImageList(BitmapCache.ImageList, BitmapCache.ResourceIds);
        }

        public void RePopulateWorkspace(CUIWorkspaceNode node, ArrayList touchedObjects)
        {
            if (node == null)
                return;
            Workspace ws = node.Tag as Workspace;
            if (ws != null)
                TreeViewControl.PopulateWorkspace(node, ws, ws.CustomizationSection, true);
        }

        /// <summary>Find (or replace) a text in the tree's elements and the commands.</summary>
        public void doFindReplace2(TreeView treeView, bool replace)
        {
            new FindReplaceInterface(commandList, treeView, propertyControl, null, replace, false, false);
        }

        public void SelectToolbarItemInTree(Toolbar toolbar, ToolbarItemBase item)
        {
            CUITreeNode node = TreeViewControl.FindTreeNodeTag(item) ?? TreeViewControl.FindTreeNodeTag(toolbar);
            if (node != null)
                TreeViewControl.TreeView.SelectedNode = node;
        }

        public void SelectPanelItemInTree(Panel panel, ToolbarItemBase item)
        {
            CUITreeNode node = TreeViewControl.FindTreeNodeTag(item) ?? TreeViewControl.FindTreeNodeTag(panel);
            if (node != null)
                TreeViewControl.TreeView.SelectedNode = node;
        }
        #endregion

        #region Command list and workspace mode
        public void PopulateCustomizeTabCommandList(Document doc)
        {
            if (doc != null && doc.CUIFile != null)
                CommandListInterface.PopulateFromCUI(commandList, doc.CUIFile);
        }

        public void PopulateCustomizeTabCommandListForAllPartialCuis()
        {
            CommandListInterface.PopulateFromMainCuiAndAllPartialCuis(commandList);
        }

        /// <summary>Starts choosing the toolbars, menus and windows a workspace shows (check boxes in the tree).</summary>
        public void PopulateWorkspaceMode(CUIWorkspaceNode wsNode)
        {
            workspaceModeNode = wsNode;
            customizeTreeView.EnterPopulateWorkspaceMode(wsNode);
        }

        public void PopulateWorkspaceMode()
        {
            if (workspaceModeNode != null)
                customizeTreeView.EnterPopulateWorkspaceMode(workspaceModeNode);
        }

        public void PopuplateWorkspaceModeDone()
        {
            customizeTreeView.ExitPopulateWorkspaceMode();
        }
        #endregion

        #region Transfer tab
        public void PopulateTransferLeftPanelFromCUI(Document doc)
        {
            leftTransfer.TreeViewControl.PopulateAsTransferCUIFile(doc.CUIFile);
        }

        public void PopulateTransferRightPanelFromCUI(Document doc)
        {
            rightTransfer.TreeViewControl.PopulateAsTransferCUIFile(doc.CUIFile);
        }

        /// <summary>Closes a transfer file, asking to save it first when prompt is set; false when the user cancels.</summary>
        public bool CloseTransferDocument(Document doc, bool prompt)
        {
            if (doc == null)
                return true;
            if (prompt && !SaveDocument(doc, true))
                return false;
            doc.Close();
            return true;
        }

        public Document NewTransferDocument(bool left)
        {
            Document doc = new Document();
            doc.CUIFile.EnsureMenuHasDefaults();
            (left ? leftTransfer : rightTransfer).TreeViewControl.PopulateAsTransferCUIFile(doc.CUIFile);
            return doc;
        }
        #endregion

        /// <summary>Saves every modified open file (OK and Apply).</summary>
        private void SaveAll()
        {
            foreach (Document doc in new ArrayList(Document.Documents))
                if (doc.IsModified)
                    SaveDocument(doc, false);
        }

        #region Files, names and messages
        /// <summary>The main customization file (MENUNAME).</summary>
        public static string MainCUIPath { get { return ExtensionApplication.MainCUIPath; } }

        /// <summary>The enterprise customization file of the program's options, if one is set.</summary>
        public static string EnterpriseCUIPath
        {
            get
            {
                Autodesk.AutoCAD.Interop.QuadatorPreferences preferences = AcApp.Preferences as Autodesk.AutoCAD.Interop.QuadatorPreferences;
                string file = preferences == null ? null : preferences.Files.EnterpriseMenuFile;
                return string.IsNullOrEmpty(file) || file == "." ? null : file;
            }
        }

        public static bool IsUsingSmallImage { get { return Autodesk.AutoCAD.Internal.Utils.CUIIsUsingSmallIcon(); } }

        public static bool IsBldEnv() { return CustomizationSection.IsBldEnv(); }

        /// <summary>The name of an image kept in a file's package: the package path, a backslash and the image name.</summary>
        public static string decoratedName(string name, CustomizationSection cui)
        {
            if (cui == null || string.IsNullOrEmpty(cui.CUIFileName))
                return name;
            return cui.CUIFileName + "\\" + name;
        }

        public static string unDecoratedName(string name)
        {
            return name == null ? null : name.Substring(name.LastIndexOf('\\') + 1);
        }

        /// <summary>The open customization files: main, enterprise and partial files.</summary>
        public static Collection<CustomizationSection> GetCustomizationSections()
        {
            Collection<CustomizationSection> sections = new Collection<CustomizationSection>();
            foreach (Document doc in Document.Documents)
                if (doc.CUIFile != null && !sections.Contains(doc.CUIFile))
                    sections.Add(doc.CUIFile);
            return sections;
        }

        public static CustomizationSection GetCUIFileFromGroup(string menuGroupName)
        {
            foreach (CustomizationSection cs in GetCustomizationSections())
                if (string.Compare(cs.MenuGroupName, menuGroupName, true) == 0)
                    return cs;
            return null;
        }

        public static Toolbar FindToolbar(string menuGroup, string toolbarId)
        {
            CustomizationSection cs = GetCUIFileFromGroup(menuGroup);
            return cs == null ? null : cs.LookupElement(toolbarId) as Toolbar;
        }

        public static void updateToolbarPreview(Toolbar toolbar)
        {
            if (mainTab == null || toolbar == null)
                return;
            mainTab.toolbarPreview.PreviewInit(toolbar);
            mainTab.toolbarPreview.Visible = true;
            mainTab.toolbarPreview.UpdatePreview();
        }

        /// <summary>
        /// Saves a file. With prompt set, a modified file is saved only if the user says so
        /// (false when the user cancels). A file without a name is saved as a new one.
        /// </summary>
        public static bool SaveDocument(Document doc, bool prompt)
        {
            if (doc == null || doc.CUIFile == null)
                return true;
            if (prompt)
            {
                if (!doc.IsModified)
                    return true;
                DialogResult answer = ShowMessageBox(string.Format(LocalResources.GetString("MSG_SaveChanges"), doc.Filename), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1);
                if (answer == DialogResult.Cancel)
                    return false;
                if (answer == DialogResult.No)
                    return true;
            }
            if (doc.IsNewFile || string.IsNullOrEmpty(doc.Filename))
                return SaveDocumentAs(doc);
            return doc.Save();
        }

        /// <summary>Saves a file under a name the user gives (a dialog, or the command line when FILEDIA is 0).</summary>
        public static bool SaveDocumentAs(Document doc)
        {
            string fileName;
            if (Convert.ToInt32(AcApp.GetSystemVariable("FILEDIA")) == 0)
            {
                fileName = AcApp.DocumentManager.MdiActiveDocument.Editor.GetString("\nSave customization file as: ").StringResult;
            }
            else
            {
                using (SaveFileDialog dialog = new SaveFileDialog { Filter = "Customization files (*.cuix)|*.cuix", OverwritePrompt = true })
                {
                    if (dialog.ShowDialog() != DialogResult.OK)
                        return false;
                    fileName = dialog.FileName;
                }
            }
            return !string.IsNullOrEmpty(fileName) && doc.SaveAs(fileName);
        }

        public static void ShowAlert(string message)
        {
            ShowMessageBox(message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1);
        }

        public static DialogResult ShowMessageBox(string message, MessageBoxButtons buttons)
        {
            return ShowMessageBox(message, buttons, MessageBoxIcon.None, MessageBoxDefaultButton.Button1);
        }

        public static DialogResult ShowMessageBox(string message, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton defaultButton)
        {
            return MessageBox.Show(mainTab, message, LocalResources.GetString("DLG_CustomizeUserInterface"), buttons, icon, defaultButton);
        }

        public static bool ConfirmDelete(bool several)
        {
            string message = LocalResources.GetString(several ? "MSG_ConfirmDeleteItems" : "MSG_ConfirmDeleteItem");
            return ShowMessageBox(message, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.Yes;
        }

        public static void ReportException(Exception ex)
        {
            CustomizationHostServices.Instance().WriteMessage(ex.Message);
        }
        #endregion

        #region File lists (the tree's drop-down of files)
        /// <summary>Puts a file at the top of a recent-files list, keeping at most max entries (all when max is negative).</summary>
        public static void AddMRUFile(ArrayList mru, Document doc, int max)
        {
            if (doc == null || string.IsNullOrEmpty(doc.Filename))
                return;
            string name = doc.Filename;
            foreach (string file in mru.ToArray())
                if (Util.IsEqualNoCase(file, name))
                    mru.Remove(file);
            mru.Insert(0, name);
            while (max > 0 && mru.Count > max)
                mru.RemoveAt(mru.Count - 1);
        }

        /// <summary>
        /// Fills a file drop-down: the New and Open rows, the files, the row for all customization
        /// files, and a row for an unsaved new file. Column 0 is the text shown, column 1 the file.
        /// </summary>
        public static void InitMRUDropDownList(ComboBox list, bool newRow, bool openRow, ArrayList files, bool allFilesRow, bool unsavedNewRow)
        {
            DataTable table = new DataTable();
            table.Columns.Add("Option", typeof(string));
            table.Columns.Add("File", typeof(string));
            if (allFilesRow)
                table.Rows.Add(LocalResources.GetString("DLG_AllCustomizationFiles"), null);
            foreach (string file in files)
                table.Rows.Add(Path.GetFileName(file), file);
            if (unsavedNewRow)
                table.Rows.Add(LocalResources.GetString("DLG_NewFile"), null);
            if (newRow)
                table.Rows.Add(LocalResources.GetString("DLG_New"), null);
            if (openRow)
                table.Rows.Add(LocalResources.GetString("DLG_Open"), null);
            if (newRow)
                table.Rows.Add(LocalResources.GetString("DLG_SaveAs"), null);
            list.DataSource = table;
            list.DisplayMember = "Option";
        }

        public static void SelectMRU(ComboBox list, string fileName)
        {
            foreach (DataRowView row in list.Items)
            {
                string file = row.Row.ItemArray[1] as string;
                // A new file's name is empty (Document.Filename): its row is the unsaved new file's.
                if ((string.IsNullOrEmpty(fileName) && file == null && row.Row.ItemArray[0] as string == LocalResources.GetString("DLG_NewFile"))
                    || (!string.IsNullOrEmpty(fileName) && string.Compare(file, fileName, true) == 0))
                {
                    list.SelectedItem = row;
                    return;
                }
            }
        }

        public static void SelectMRUMainCUI(ComboBox list, string fileName) { SelectMRU(list, fileName); }

        /// <summary>Removes the row of an unsaved new file.</summary>
        public static void RemoveMRUEmptyDoc(ComboBox list)
        {
            DataTable table = list.DataSource as DataTable;
            if (table == null)
                return;
            foreach (DataRow row in table.Select())
                if (row[0] as string == LocalResources.GetString("DLG_NewFile"))
                    table.Rows.Remove(row);
        }
        #endregion

        #region Current workspace
        /// <summary>The current workspace (WSCURRENT) of the main file.</summary>
        public static Workspace WSCURRENT
        {
            get { return wsCurrent; }
            set
            {
                wsCurrent = value;
                if (value != null)
                    Autodesk.AutoCAD.Internal.Utils.SetCurrentWorkspace(value.Name, true, true);
            }
        }

        public static void initWSCURRENT()
        {
            wsCurrent = null;
            CustomizationSection main = Document.MainCuiFile;
            string name = AcApp.GetSystemVariable("WSCURRENT") as string;
            if (main == null || main.Workspaces == null || name == null)
                return;
            int index = main.Workspaces.IndexOfWorkspaceName(name);
            if (index >= 0)
                wsCurrent = main.Workspaces[index];
        }
        #endregion

        #region Commands and the program's requests
        /// <summary>cui: the dialog on the Customize tab.</summary>
        public static void CUICommand()
        {
            ShowDialog(TabPageIndex.CustomizeTab, null);
        }

        /// <summary>quickcui: the dialog with its command list and properties only (the tree folded).</summary>
        public static void QUICKCUICommand()
        {
            ShowDialog(TabPageIndex.CustomizeTab, form => form.customizeTreeView.Visible = false);
        }

        /// <summary>cuiimport: the Transfer tab, the file to take items from opened on the left.</summary>
        public static void ImportCUICommand()
        {
            ShowDialog(TabPageIndex.TransferTab, null);
        }

        /// <summary>cuiexport: the Transfer tab, the main file on the left to take items to a file on the right.</summary>
        public static void ExportCUICommand()
        {
            ShowDialog(TabPageIndex.TransferTab, null);
        }

        public static void InitForCustomizeToolbar(string menuGroup, string toolbarId)
        {
            ShowDialog(TabPageIndex.CustomizeTab, form => form.customizeTreeView.SelectInitialToolbarNode(menuGroup, toolbarId));
        }

        public static void InitForCustomizeToolpalettes()
        {
            ShowDialog(TabPageIndex.CustomizeTab, null);
        }

        public static void InitForCustomizeQuickProperties(string objectClassName, string objectDisplayName, string subtypeDisplayName, string subtypeGuid)
        {
            ShowDialog(TabPageIndex.CustomizeTab, form => form.SetObjectTypeAsCurrentSelection(Document.MainCuiFile == null ? null : Document.MainCuiFile.MenuGroup.QuickPropertiesObjectTypes.FindWithName(objectClassName)));
        }

        /// <summary>
        /// The program reports that the commands dragged from the command list were dropped on one
        /// of its toolbars: each becomes a button of that toolbar at the drop position.
        /// </summary>
        public static void HandleDropToolbarButtons(string groupName, string toolbarId, int index)
        {
            Toolbar toolbar = FindToolbar(groupName, toolbarId);
            if (toolbar == null || mainTab == null)
                return;
            foreach (UidPair uid in mainTab.commandList.ListView.SelectedUids)
            {
                MenuMacro macro = uid.Cui.getMenuMacro(uid.Uid);
                if (macro != null)
                    new ToolbarButton(macro.ElementID, macro.macro.Name, toolbar, index < 0 ? -1 : index++);
            }
            updateToolbarPreview(toolbar);
        }

        /// <summary>Gives a workspace of a file a quick access toolbar of its own; its UID.</summary>
        public static string CreateQATForWorkspace(string groupName, string workspaceName)
        {
            CustomizationSection cs = GetCUIFileFromGroup(groupName);
            if (cs == null || cs.Workspaces == null)
                return null;
            int index = cs.Workspaces.IndexOfWorkspaceName(workspaceName);
            if (index < 0)
                return null;
            QuickAccessToolbar qat = new QuickAccessToolbar(cs.MenuGroup);
            cs.Workspaces[index].WorkspaceQuickAccessToolbar = new WorkspaceQuickAccessToolbar(cs.Workspaces[index], qat);
            return qat.ElementID;
        }

        /// <summary>
        /// Gives a workspace the quick access toolbar of another workspace of the same file (the
        /// file by the handle the program got for it); the toolbar's UID, or null when the source
        /// workspace has none.
        /// </summary>
        public static string CopyQATForWorkSpace(IntPtr customization, string sourceWorkspace, string destinationWorkspace)
        {
            CustomizationSection cs = System.Runtime.InteropServices.GCHandle.FromIntPtr(customization).Target as CustomizationSection;
            if (cs == null || cs.Workspaces == null)
                return null;
            int source = cs.Workspaces.IndexOfWorkspaceName(sourceWorkspace);
            int destination = cs.Workspaces.IndexOfWorkspaceName(destinationWorkspace);
            if (source < 0 || destination < 0 || cs.Workspaces[source].WorkspaceQuickAccessToolbar == null)
                return null;
            Workspace target = cs.Workspaces[destination];
            target.WorkspaceQuickAccessToolbar = new WorkspaceQuickAccessToolbar(target, cs.Workspaces[source].WorkspaceQuickAccessToolbar);
            return target.WorkspaceQuickAccessToolbar.ToolbarId;
        }

        private static void ShowDialog(TabPageIndex tab, Action<MainForm> prepare)
        {
            if (mainTab != null)
            {
                mainTab.SelectedTab = tab;
                mainTab.Activate();
                return;
            }
            using (MainForm form = new MainForm(tab))
            {
                if (prepare != null)
                    prepare(form);
                AcApp.ShowModalDialog(form);
            }
        }
        #endregion
    }
}
