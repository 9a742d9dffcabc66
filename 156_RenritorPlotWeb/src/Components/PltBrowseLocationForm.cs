using System;
using System.Windows.Forms;
using Renritor.Forms;
using Renritor.Plot.Web.Components.PlotLibrary;
using Renritor.Plot.Data;
using Renritor.Plot.Web.Components.PlotLibrary.Filter;

namespace Renritor.Plot.Web.Components
{
    /// <summary>
    /// Form to select a Plot library item
    /// </summary>
    public partial class PltBrowseLocationForm : DocumentForm
    {
        private PltPlotLibrary library;


        /// <summary>
        /// Plot Location Browse Form
        /// </summary>
        /// <param name="connection">Connection</param>
        public PltBrowseLocationForm(IPlotConnection connection) : this(connection, null)
        {}

        /// <summary>
        /// Plot Location Browse Form
        /// </summary>
        /// <param name="connection">Connection</param>
        /// <param name="filter">Filter</param>
        public PltBrowseLocationForm(IPlotConnection connection, IPltFilter filter)
            : base(connection.Document)
        {
            this.InitializeComponent();

            // The tree is built with the parameterless constructor so that filters are in place
            // before Connection triggers the build. Children loaded later use the same filter.
            this.library = new PltPlotLibrary();
            this.library.Filters.Clear();
            if (filter != null)
            {
                this.library.Filters.Add(filter);
            }
            // Added to the panel before Connection is assigned and the tree is built.
            this.plotLibraryPanel.Controls.Add(this.library);
            this.library.Connection = connection;
            // Save stays disabled, as set in the designer, until a node is selected.
            this.library.PlotTree.SelectedNodeSet += new EventHandler(PlotTreeSelectedNodeSet);
        }

        /// <summary>
        /// Library location
        /// </summary>
        public IPlotLibraryItem LibraryLocation
        {
            get
            {
                // Requires a selected node, because SelectedNode is dereferenced. Save is enabled
                // only after a selection. Returns null for a node whose tag is not a library item.
                IPlotLibraryItem item = null;
                Renritor.Forms.TreeNode selectedNode = this.library.PlotTree.SelectedNode;
                PltTreeNodeTag treeNodeTag = selectedNode.Tag as PltTreeNodeTag;

                if (treeNodeTag != null)
                {
                    item = treeNodeTag.NodeItem as IPlotLibraryItem;
                }

                return item;
            }
        }

        /// <summary>
        /// Tree node selected event handler
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event arguments</param>
        private void PlotTreeSelectedNodeSet(object sender, EventArgs e)
        {
            // Once enabled, Save is never disabled again.
            this.saveButton.Enabled = true;
        }

        /// <summary>
        /// Save button click event handler
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event arguments</param>
        private void SaveButtonClicked(object sender, EventArgs e)
        {
            this.Close(DialogResult.OK);
        }

        /// <summary>
        /// Cancel button click event handler
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event arguments</param>
        private void CancelButtonClicked(object sender, EventArgs e)
        {
            this.Close(DialogResult.Cancel);
        }
    }
}
