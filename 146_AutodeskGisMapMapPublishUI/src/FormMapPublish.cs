/*
 * This is a single modeless window over the MapPublisher for browsing a site's library and
 * publishing into it. A successful login fills the tree from the root string tag. Folder nodes
 * load their children only when expanded. Every site operation goes through the publisher, and any
 * exception is shown by HandleError rather than thrown out of an event handler. The publish events
 * update the status label and rebuild the tree, so a new folder appears afterwards.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.MapGuide.Studio.Site;

namespace Autodesk.Gis.Map.MapPublish.UI
{
    /// <summary>
    /// The modeless publishing window: pick a site and log in, browse its library (folders and
    /// resources), make, rename and delete folders, delete resources, and publish the current map into
    /// the chosen folder through the MapPublisher.
    /// </summary>
    public class FormMapPublish : Form
    {
        /// <summary>The site offered when no site has been used yet: the map server on this machine.</summary>
        internal const string DefaultSite = "http://localhost/mapguide/mapagent/mapagent.fcgi";
        /// <summary>
        /// This is the root node's Tag. PathOf returns it directly, because it is a string rather
        /// than a FolderInfo.
        /// </summary>
        private const string LibraryRoot = "Library://";

        /// <summary>
        /// GetInstance builds a new form when there is none or when the last one was disposed after
        /// closing.
        /// </summary>
        private static FormMapPublish m_instance;
        private readonly MapPublisher m_publisher = MapPublisher.GetMapPublisher();

        private ComboBox comboBoxSite;
        private Button buttonLogin;
        private MultiSelectTreeView treeViewLibrary;
        private Button buttonNewFolder;
        private Button buttonDelete;
        private RadioButton radioButtonOverwrite;
        private RadioButton radioButtonNewCopy;
        private Button buttonPublish;
        private Button buttonClose;
        private Label labelStatus;

        /// <summary>Raised when a resource of the site is selected in the tree.</summary>
        public event ResourceInfoEventHandler ResourceSelected;

        public static FormMapPublish GetInstance()
        {
            if (m_instance == null || m_instance.IsDisposed)
                m_instance = new FormMapPublish();
            return m_instance;
        }

        private FormMapPublish()
        {
            InitializeComponent();
            foreach (string site in m_publisher.RecentSites)
                comboBoxSite.Items.Add(site);
            // Connect inserts each site at index 0, so item 0 is the last site used. DefaultSite
            // is used only when the list is empty.
            comboBoxSite.Text = comboBoxSite.Items.Count > 0 ? (string)comboBoxSite.Items[0] : DefaultSite;
            // These are removed again in Dispose, so the publisher's events stop reaching a
            // disposed form.
            m_publisher.OnBeforePublish += Publisher_BeforePublish;
            m_publisher.OnAfterPublish += Publisher_AfterPublish;
            UpdateButtons();
        }

        protected override void Dispose(bool disposing)
        {
            m_publisher.OnBeforePublish -= Publisher_BeforePublish;
            m_publisher.OnAfterPublish -= Publisher_AfterPublish;
            base.Dispose(disposing);
        }

        /// <summary>
        /// BeforeLabelEdit cancels the edit unless the node holds a FolderInfo, so the root and
        /// resource nodes cannot be renamed.
        /// </summary>
        private void InitializeComponent()
        {
            comboBoxSite = new ComboBox { Name = "comboBoxSite", Location = new Point(12, 12), Width = 300 };
            buttonLogin = new Button { Name = "buttonLogin", Text = "Log In...", Location = new Point(320, 11), Width = 90 };
            treeViewLibrary = new MultiSelectTreeView { Name = "treeViewLibrary", Location = new Point(12, 44), Size = new Size(398, 260), LabelEdit = true, HideSelection = false };
            buttonNewFolder = new Button { Name = "buttonNewFolder", Text = "New Folder", Location = new Point(12, 312), Width = 90 };
            buttonDelete = new Button { Name = "buttonDelete", Text = "Delete", Location = new Point(108, 312), Width = 90 };
            radioButtonOverwrite = new RadioButton { Name = "radioButtonOverwrite", Text = "Overwrite", Location = new Point(12, 344), Width = 120, Checked = true };
            radioButtonNewCopy = new RadioButton { Name = "radioButtonNewCopy", Text = "New copy", Location = new Point(140, 344), Width = 120 };
            buttonPublish = new Button { Name = "buttonPublish", Text = "Publish", Location = new Point(224, 374), Width = 90 };
            buttonClose = new Button { Name = "buttonClose", Text = "Close", Location = new Point(320, 374), Width = 90 };
            labelStatus = new Label { Name = "labelStatus", Location = new Point(12, 404), Size = new Size(398, 20) };

            buttonLogin.Click += (s, e) => Login();
            buttonNewFolder.Click += (s, e) => NewFolder();
            buttonDelete.Click += (s, e) => DeleteSelected();
            buttonPublish.Click += (s, e) => Publish();
            buttonClose.Click += (s, e) => Close();
            treeViewLibrary.BeforeExpand += (s, e) => FillNode(e.Node);
            treeViewLibrary.AfterSelect += TreeViewLibrary_AfterSelect;
            treeViewLibrary.BeforeLabelEdit += (s, e) => e.CancelEdit = !(e.Node.Tag is FolderInfo);
            treeViewLibrary.AfterLabelEdit += TreeViewLibrary_AfterLabelEdit;

            Name = "FormMapPublish";
            Text = "Publish to Map Server";
            ClientSize = new Size(422, 432);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            CancelButton = buttonClose;
            Controls.AddRange(new Control[] { comboBoxSite, buttonLogin, treeViewLibrary, buttonNewFolder, buttonDelete,
                radioButtonOverwrite, radioButtonNewCopy, buttonPublish, buttonClose, labelStatus });
        }

        public string SiteName
        {
            get { return comboBoxSite.Text; }
        }

        /// <summary>Shows what went wrong with a site operation.</summary>
        public static void HandleError(IWin32Window owner, Exception ex)
        {
            // A MapPublishException message is shown as it is. Any other exception gets the
            // localized generic error line above its message.
            string message = ex is MapPublishException ? ex.Message : LocalizedStrings.GetString("ErrorMessage.MapPublishUnknownError") + "\n" + ex.Message;
            MessageBox.Show(owner, message, "Map Publish", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        private void Login()
        {
            using (FormLogin login = new FormLogin(this))
            {
                MapPublishSettings settings = m_publisher.Settings;
                login.UserName = settings.UserName;
                login.Password = settings.Password;
                login.RememberPassword = settings.RememberPassword;
                if (login.ShowDialog(this) != DialogResult.OK)
                    return;
                try
                {
                    m_publisher.Connect(SiteName, login.UserName, login.Password);
                    // Settings are saved only after Connect succeeds. When the password is not to
                    // be remembered, it is stored as an empty string.
                    m_publisher.Settings = new MapPublishSettings(login.UserName, login.RememberPassword ? login.Password : "", login.RememberPassword);
                    labelStatus.Text = m_publisher.CurrentConnection.UserName + " @ " + SiteName;
                }
                catch (Exception ex)
                {
                    // This leaves the publisher disconnected, so the FillTree call below clears
                    // the tree and disables the buttons.
                    m_publisher.Disconnect();
                    HandleError(this, ex);
                }
            }
            FillTree();
        }

        private void FillTree()
        {
            treeViewLibrary.Nodes.Clear();
            if (m_publisher.IsValid())
            {
                TreeNode root = new TreeNode(LibraryRoot) { Tag = LibraryRoot };
                treeViewLibrary.Nodes.Add(root);
                FillNode(root);
                root.Expand();
            }
            UpdateButtons();
        }

        private static string PathOf(TreeNode node)
        {
            // Callers pass only folder nodes or the root. A ResourceInfo tag would fail this
            // string cast.
            return node.Tag is FolderInfo ? ((FolderInfo)node.Tag).Path : (string)node.Tag;
        }

        /// <summary>Lists a folder node's folders, then its resources; folders get a placeholder child until expanded.</summary>
        private void FillNode(TreeNode node)
        {
            if (node.Tag is ResourceInfo)
                return;
            try
            {
                // Clearing removes the empty placeholder child, and it refreshes the list on every
                // expand.
                node.Nodes.Clear();
                foreach (FolderInfo folder in m_publisher.GetFolders(PathOf(node)))
                {
                    TreeNode child = node.Nodes.Add(folder.Name);
                    child.Tag = folder;
                    // The placeholder gives the folder an expand glyph, so that BeforeExpand fires
                    // and loads its real children.
                    child.Nodes.Add("");
                }
                foreach (ResourceInfo resource in m_publisher.GetResources(PathOf(node)))
                    node.Nodes.Add(resource.Name + "." + resource.ResourceType).Tag = resource;
            }
            catch (Exception ex)
            {
                HandleError(this, ex);
            }
        }

        private TreeNode SelectedFolderNode()
        {
            TreeNode node = treeViewLibrary.SelectedNode;
            // A selected resource resolves to its containing folder. With nothing selected, the
            // root is used. The result is null only when the tree is empty.
            while (node != null && node.Tag is ResourceInfo)
                node = node.Parent;
            return node ?? (treeViewLibrary.Nodes.Count > 0 ? treeViewLibrary.Nodes[0] : null);
        }

        private void NewFolder()
        {
            TreeNode parent = SelectedFolderNode();
            if (parent == null)
                return;
            try
            {
                string path = ResourcePath.Combine(PathOf(parent), "New Folder");
                // The first candidate is "New Folder", then "New Folder (2)", "New Folder (3)" and
                // so on, until no folder of that name exists.
                for (int index = 2; m_publisher.CurrentConnection.NewFolderInfo(path).Exists; index++)
                    path = ResourcePath.Combine(PathOf(parent), "New Folder (" + index + ")");
                m_publisher.CreateFolderIfNeeded(path);
                FillNode(parent);
                parent.Expand();
            }
            catch (Exception ex)
            {
                HandleError(this, ex);
            }
        }

        /// <summary>Asks first (naming what refers to a resource), then deletes the selected folders and resources.</summary>
        private void DeleteSelected()
        {
            ArrayList nodes = treeViewLibrary.SelectedNodes;
            bool all = false;
            foreach (TreeNode node in nodes)
            {
                // This skips the root, whose Tag is a string.
                if (!(node.Tag is FolderInfo || node.Tag is ResourceInfo))
                    continue;
                if (!all)
                {
                    ConfirmationDialog confirm = new ConfirmationDialog();
                    confirm.ResourceOrFolder = node.Tag;
                    confirm.Operation = ConfirmationDialog.OperationType.Delete;
                    confirm.ResourceName = node.Text;
                    confirm.MultipleWarnings = nodes.Count > 1;
                    DialogResult answer = confirm.ShowDialog(this);
                    // Cancel or Abort stops the whole loop, and No skips only this node. Any other
                    // answer deletes it. OK also stops the dialog from being shown for the
                    // remaining nodes.
                    if (answer == DialogResult.Cancel || answer == DialogResult.Abort)
                        break;
                    if (answer == DialogResult.No)
                        continue;
                    all = answer == DialogResult.OK;
                }
                try
                {
                    if (node.Tag is FolderInfo)
                        m_publisher.RemoveFolder(((FolderInfo)node.Tag).Path, true);
                    else
                        ((ResourceInfo)node.Tag).Delete();
                    // The node leaves the tree only after the delete succeeds. A failure is
                    // reported, and the loop goes on to the next node.
                    node.Remove();
                }
                catch (Exception ex)
                {
                    HandleError(this, ex);
                }
            }
            UpdateButtons();
        }

        private void TreeViewLibrary_AfterLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            FolderInfo folder = e.Node.Tag as FolderInfo;
            // An empty or null label, or the unchanged name, means there is nothing to rename.
            if (folder == null || string.IsNullOrEmpty(e.Label) || e.Label == folder.Name)
                return;
            ConfirmationDialog confirm = new ConfirmationDialog();
            confirm.ResourceOrFolder = folder;
            confirm.Operation = ConfirmationDialog.OperationType.Rename;
            confirm.ResourceName = folder.Name;
            if (confirm.ShowDialog(this) != DialogResult.Yes)
            {
                // Cancelling the edit puts the old label back on the node.
                e.CancelEdit = true;
                return;
            }
            try
            {
                // The new path is the parent's path plus the edited label.
                string newPath = ResourcePath.Combine(PathOf(e.Node.Parent), e.Label);
                m_publisher.RenameFolder(folder.Path, newPath, false);
            }
            catch (Exception ex)
            {
                e.CancelEdit = true;
                HandleError(this, ex);
            }
        }

        private void TreeViewLibrary_AfterSelect(object sender, TreeViewEventArgs e)
        {
            UpdateButtons();
            // The event is raised only for resource nodes, not for folders or the root.
            ResourceInfo resource = e.Node == null ? null : e.Node.Tag as ResourceInfo;
            if (resource != null && ResourceSelected != null)
                ResourceSelected(this, new ResourceInfoEventArgs(resource));
        }

        /// <summary>Publishes the current map into the selected folder.</summary>
        private void Publish()
        {
            TreeNode folder = SelectedFolderNode();
            if (folder == null)
                return;
            try
            {
                // The New copy radio button selects NewCopy. Otherwise Overwrite is used.
                m_publisher.UploadTo(PathOf(folder), radioButtonNewCopy.Checked ? PublishingOptions.NewCopy : PublishingOptions.Overwrite);
            }
            catch (Exception ex)
            {
                HandleError(this, ex);
            }
        }

        private void Publisher_BeforePublish(string siteUrl, string userName, string path)
        {
            labelStatus.Text = "Publishing to " + path;
        }

        private void Publisher_AfterPublish(object sender, EventArgs args)
        {
            labelStatus.Text = "Published " + m_publisher.BrowserTargetResourceId;
            // Rebuilding the tree shows the published folder, but it collapses everything except
            // the root.
            FillTree();
        }

        private void UpdateButtons()
        {
            bool connected = m_publisher.IsValid();
            buttonNewFolder.Enabled = connected;
            // The root has no parent, so Delete stays disabled while the root is selected.
            buttonDelete.Enabled = connected && treeViewLibrary.SelectedNode != null && treeViewLibrary.SelectedNode.Parent != null;
            buttonPublish.Enabled = connected;
        }
    }
}
