using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Collections;
using System.Linq;
using Renritor.Forms;
using Renritor.Plot.Data;
using Renritor.Plot.Web.Components.PlotLibrary.ContextMenu;
using Renritor.Plot.Web.Properties;
using Renritor.Plot.Web.Components.PlotLibrary.Command;
using Renritor.Plot.Web.Components.PlotLibrary.Filter;

namespace Renritor.Plot.Web.Components.PlotLibrary
{
    /// <summary>
    /// Tree representation of the plot library
    /// </summary>
    [ToolboxItem(true)]
    public partial class PltPlotLibrary : UserControl
    {
        /// <summary>
        /// Plot connection
        /// </summary>
        private IPlotConnection connection = null;
        private PltContextMenuFactory contextMenuFactory = null;
        private ICollection<IPltFilter> filters = null;

        /// <summary>
        /// Plot Library Tree Component
        /// </summary>
        public PltPlotLibrary()
        {
            this.InitializeComponent();
            this.pltTreeView.Web.Flat = true; // Workaround : with off, wrong selection is displayed ...
            this.connection = null;
            // Must exist before any node is built, because CreatePltTreeNode asks it for each
            // node's menu. The connection constructor runs this one first, so that holds there
            // too.
            this.contextMenuFactory = new PltContextMenuFactory(this);
            // An empty list accepts every item.
            this.filters = new List<IPltFilter>();
        }

        /// <summary>
        /// Plot Library Tree Component
        /// </summary>
        /// <param name="connection">Plot connection</param>
        public PltPlotLibrary(IPlotConnection connection)
            : this()
        {
            this.connection = connection;
            this.InitializePlotLibrary();
        }

        /// <summary>
        /// Connection to the plot library
        /// </summary>
        public IPlotConnection Connection
        {
            get
            {
                return this.connection;
            }
            set
            {
                // Every assignment rebuilds the whole tree. Assigning null keeps the tree that is
                // already shown.
                this.connection = value;
                this.InitializePlotLibrary();
            }
        }

        /// <summary>
        /// Context menu item event handler
        /// </summary>
        public EventHandler<MenuItemClickedEventArgs> ContextMenuHandler
        {
            get
            {
                // Each read returns a new delegate. Delegates with the same target and method
                // compare equal, so removing a handler with a second read still works.
                return new EventHandler<MenuItemClickedEventArgs>(ContextMenuItemClicked);
            }
        }

        /// <summary>
        /// Collection of filters
        /// </summary>
        public ICollection<IPltFilter> Filters
        {
            get
            {
                return this.filters;
            }
            set
            {
                // Must not be null, because AddLibraryItems enumerates it for every item. A new
                // list affects only nodes loaded afterwards; existing nodes stay until the tree is
                // rebuilt.
                this.filters = value;
            }
        }

        /// <summary>
        /// Tree view of the plot library
        /// </summary>
        public TreeView PlotTree
        {
            get
            {
                return this.pltTreeView;
            }
        }

        /// <summary>
        /// Initialize the plot library
        /// </summary> 
        public void InitializePlotLibrary()
        {
            if (this.connection != null)
            {
                IPlotGroup plotGroup = this.connection.Library.Root;
                // The root is never filtered and is always created as expandable.
                TreeNode rootNode = CreatePltTreeNode(Resources.PlotLibraryTreeNodeText, plotGroup, true);

                // The root's children are loaded eagerly, so NodeLoading skips the root because it
                // already has nodes. The old tree is cleared only after the new one is built.
                AddLibraryItems(plotGroup.Children, rootNode);

                this.pltTreeView.Nodes.Clear();
                this.pltTreeView.Nodes.Add(rootNode);
                rootNode.Expanded = true;
            }
        }

        /// <summary>
        /// Adds one level only; deeper levels come through NodeLoading. An item must pass every
        /// filter, and the first rejection stops the check. A rejected folder hides its whole
        /// subtree.
        /// </summary>
        private void AddLibraryItems(IEnumerable<IPlotLibraryItem> items, TreeNode parentNode)
        {
            if (items == null)
                return;

            foreach (IPlotLibraryItem item in items)
            {
                bool accept = true;

                foreach (IPltFilter filter in this.filters)
                {
                    if (!filter.Accept(item))
                    {
                        accept = false;
                        break;
                    }
                }

                if (accept)
                {
                    // Child count ignores filters. A folder whose children are all rejected still
                    // shows as expandable and is empty when opened.
                    TreeNode node = CreatePltTreeNode(item.Name, item, item.Children != null && item.Children.Count != 0);
                    parentNode.Nodes.Add(node);
                }
            }
        }

        /// <summary>
        /// Creates and initializes a Plot library tree node
        /// </summary>
        /// <param name="text">Text of the node</param>
        /// <param name="nodeType">Node descriptor</param>
        /// <param name="hasChildren">Node has children ?</param>
        private TreeNode CreatePltTreeNode(string text, object nodeType, bool hasChildren)
        {
            TreeNode pltTreeNode = new TreeNode();
            PltTreeNodeTag pltTreeNodeTag = new PltTreeNodeTag();

            pltTreeNode.Text = text;
            pltTreeNodeTag.NodeItem = nodeType;

            pltTreeNode.Tag = pltTreeNodeTag;
            // Types not matched in GetImageName get an empty picture name.
            pltTreeNode.PictureFile = this.GetImageName(nodeType);
            pltTreeNode.Clickable = true;
            pltTreeNode.Click += new EventHandler(NodeClicked);
            pltTreeNode.LazyLoad += new EventHandler(NodeLoading);
            // Items without children start as loaded. Only nodes with children wait for
            // NodeLoading.
            pltTreeNode.IsLoaded = !hasChildren;

            // Force creating a node as a node containings folders, and not only plots
            pltTreeNode.ForceHadChildren = hasChildren;

            // Create context menu
            pltTreeNode.ContextMenu = this.contextMenuFactory.GetMenuForNode(pltTreeNode, this);

            return pltTreeNode;
        }

        /// <summary>
        /// Get image name
        /// </summary>
        /// <param name="libraryItem">Library item</param>
        /// <returns>Image name</returns>
        private string GetImageName(object libraryItem)
        {
            string image = "";

            // The first matching interface wins, so an object implementing several of them gets
            // the earliest image.
            if (libraryItem is IPlotGroup)
            {
                image = "PlotFolder";
            }
            else if (libraryItem is IPlotTemplateGroup)
            {
                image = "PlotTemplateFolder";
            }
            else if (libraryItem is IPlotTemplate)
            {
                image = "PlotTemplateFile";
            }
            else if (libraryItem is IPlot)
            {
                image = "PlotFile";
            }

            return image;
        }

        #region Commands management

        /// <summary>
        /// A command has been clicked from a context menu
        /// </summary>
        public event EventHandler<CommandExecutedEventArgs> CommandExecuted;

        /// <summary>
        /// Callback to handle context menu clicks
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event arguments</param>
        private void ContextMenuItemClicked(object sender, MenuItemClickedEventArgs e)
        {
            // Clicks with no node or no command are ignored.
            if (e.PltTreeNode != null && e.PltCommand != null)
            {
                // The node is selected before executing, so a command reading the selection acts
                // on the node whose menu was used.
                this.pltTreeView.SelectedNode = e.PltTreeNode;
                e.PltCommand.Execute();
            }
        }

        /// <summary>
        /// Raised by commands to indicate that they have been executed
        /// </summary>
        /// <param name="command">Executed command</param>
        internal void IPltCommandExecuted(PltCommand command)
        {
            if (this.CommandExecuted != null)
            {
                this.CommandExecuted(this, new CommandExecutedEventArgs(command));
            }
        }

        #endregion Commands management

        #region Lazy loading

        /// <summary>
        /// Node has been clicked
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event arguments</param>
        private void NodeClicked(object sender, EventArgs e)
        {
            // A sender that is not a TreeNode clears the selection.
            TreeNode clickedNode = sender as TreeNode;
            this.pltTreeView.SelectedNode = clickedNode;
        }

        /// <summary>
        /// Node is loading
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event arguments</param>
        private void NodeLoading(object sender, EventArgs e)
        {
            TreeNode loadingNode = sender as TreeNode;

            if (loadingNode != null)
            {
                // Load node
                if (loadingNode.Nodes.Count == 0)
                {
                    PltTreeNodeTag nodeTag = loadingNode.Tag as PltTreeNodeTag;
                    // A node without a tag or library item returns here and is not marked loaded.
                    if (nodeTag == null)
                        return;

                    IPlotLibraryItem item = nodeTag.NodeItem as IPlotLibraryItem;
                    if (item == null)
                        return;

                    this.AddLibraryItems(item.Children, loadingNode);

                }

                // Marked loaded even when every child was filtered out.
                loadingNode.IsLoaded = true;
            }
        }

        #endregion Lazy loading
    }
}
