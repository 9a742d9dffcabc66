/*
 * A data grid template column whose menu-item and button handlers forward actions to the grid that
 * owns it. Most handlers cast DataGridOwner to BaseDataGrid and do nothing when the owner is not
 * one. The source button opens a single-file dialog filtered by the current item's kind, stores
 * the chosen path and then resets the item, the grid's buttons and, for grouped files, the group's
 * grid parameters. A hidden text box commits its edited text to the item's DisplayName.
 */
using System;
using System.ComponentModel;
using System.Windows;
using Microsoft.Windows.Controls.Primitives;

namespace Autodesk.Gis.Map.PointCloud.UI.UserControls
{
    /// <summary>
    /// Class to define a custom column
    /// </summary>
    public partial class SourceColumn : Microsoft.Windows.Controls.DataGridTemplateColumn
    {
        #region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        public SourceColumn()
        {
            // Builds the column's content from its XAML partial; must run before the column is
            // used.
            this.InitializeComponent();
        }
        #endregion

        #region Event Handlers

        #region Private

        #region AddFiles_MenuItem_Click

        /// <summary>
        /// handle click event for add files menu item
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AddFiles_MenuItem_Click(object sender, RoutedEventArgs e)
        {
            // The owner can be null or a grid of another type, so the menu item then does nothing.
            BaseDataGrid grid = this.DataGridOwner as BaseDataGrid;
            if (grid == null)
            {
                return;
            }
            string inputFilter;
            // The filter depends on the grid's type: a PointCloudDataGrid gets the point cloud
            // filter, and any other BaseDataGrid gets the grid surface filter.
            if (grid is PointCloudDataGrid)
            {
                inputFilter = UI.Properties.Resources.PointCloudSourceFilter;
            }
            else
            {
                inputFilter = UI.Properties.Resources.GridSurfaceSourceFilter;
            }            
            // The grid shows the file dialog itself and adds whatever files are chosen.
            grid.OpenDlgAndAddFiles(inputFilter);
        }

        #endregion

        #region RemoveFile_MenuItem_Click

        /// <summary>
        /// Remove file
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void RemoveFile_MenuItem_Click(object sender, RoutedEventArgs e)
        {
            BaseDataGrid grid = this.DataGridOwner as BaseDataGrid;
            if (grid != null)
            {
                // Which file is removed is decided by the grid, not by this column.
                grid.RemoveFile();
            }
        }
        #endregion

        #region RemoveFromGroup_MenuItem_Click

        /// <summary>
        /// Hanlder for Remove from group menu item
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void RemoveFromGroup_MenuItem_Click(object sender, RoutedEventArgs e)
        {
            BaseDataGrid grid = this.DataGridOwner as BaseDataGrid;
            if (grid != null)
            {
                grid.RemoveFromGroup();
            }
        }
        #endregion

        #region MoveUp_MenuItem_Click
        /// <summary>
        /// Move up one level
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public void MoveUp_MenuItem_Click(object sender, RoutedEventArgs e)
        {
            BaseDataGrid grid = this.DataGridOwner as BaseDataGrid;
            if (grid != null)
            {
                // Moving up and down is carried out by the grid, which owns the row order.
                grid.MoveUp_MenuItem();
            }
        }
        #endregion

        #region MoveDown_MenuItem_Click

        /// <summary>
        /// Move Down one level
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public void MoveDown_MenuItem_Click(object sender, RoutedEventArgs e)
        {
            BaseDataGrid grid = this.DataGridOwner as BaseDataGrid;
            if (grid != null)
            {
                grid.MoveDown_MenuItem();
            }
        }
        #endregion

        #region RemoveGroup_MenuItem_Click

        /// <summary>
        /// remove group 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public void RemoveGroup_MenuItem_Click(object sender, RoutedEventArgs e)
        {
            BaseDataGrid grid = this.DataGridOwner as BaseDataGrid;
            if (grid != null)
            {
                grid.RemoveGroup();
            }
        }
        #endregion

        #region GetInputFilterForNav

        /// <summary>
        /// Get FileFilter dependding on selectedItem type, pnts or ptg
        /// </summary>
        /// <param name="selectedItem"></param>
        /// <returns></returns>
        private static string GetInputFilterForNav(DataGridItem selectedItem)
        {
            // The empty starting value is always replaced, because both branches assign a filter.
            string inputFilter = string.Empty;
            // Unlike AddFiles_MenuItem_Click, the filter here follows the item's own kind rather
            // than the grid's type.
            if (selectedItem.IsPointCloud)
            {
                inputFilter = UI.Properties.Resources.PointCloudSourceFilter;
            }
            else
            {
                inputFilter = UI.Properties.Resources.GridSurfaceSourceFilter;
            }
            return inputFilter;
        }

        #endregion

        /// <summary>
        /// Handler for the click event of the button, change source path
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnSource_Click(object sender, RoutedEventArgs e)
        {
            BaseDataGrid grid = this.DataGridOwner as BaseDataGrid;
            DataGridItem selectedItem = grid.CurrentItem as DataGridItem;
            // A group row has no source file of its own, so clicking its button does nothing.
            if (selectedItem.IsGroup)
            {
                return;
            }
            // The override wraps only the dialog and is disposed when the block ends, even if the
            // dialog throws.
            using(new PaletteSetRollUpOverride(grid.ParentWindow))
            {
                System.Windows.Forms.OpenFileDialog dlg = new System.Windows.Forms.OpenFileDialog();
                dlg.Filter = GetInputFilterForNav(selectedItem);
                // An item has one source path, so only one file can be picked.
                dlg.Multiselect = false;
                try
                {
                    // A malformed stored path makes GetDirectoryName throw; the exception is
                    // ignored and the dialog opens at its default folder.
                    dlg.InitialDirectory = System.IO.Path.GetDirectoryName(selectedItem.Name);
                }
                catch (Exception)
                {
                }

                // The conditions short-circuit: the format check runs only after OK, and picking
                // the same path again leaves the item untouched.
                if (System.Windows.Forms.DialogResult.OK == dlg.ShowDialog() &&
                    Utility.CheckForValidFormat(dlg.FileName, dlg.Filter) &&
                    selectedItem.Name != dlg.FileName)
                {
                    selectedItem.Name = dlg.FileName;
                    // The old status and data belong to the previous file, so they are reset and
                    // refreshed before the grid buttons are reset.
                    selectedItem.ResetStatus();
                    selectedItem.Fresh();
                    grid.ResetGenerateAndAddButtons();
                    if (selectedItem.IsFileInGroup)
                    {
                        // A file in a group is assumed to hold an ItemImp_InGroup implementation,
                        // which gives access to its group.
                        ItemImp_Group group = (selectedItem._imp as ItemImp_InGroup).GroupImp;
                        // Changing a member's source changes the group's input, so the group's
                        // grid parameters must be checked again.
                        group.ResetGridParamsStatus();
                    }
                }
            }
        }
        #endregion

        #region TextBox_IsVisibleChanged

        /// <summary>
        /// Effectively update the display name value
        /// after changing the name through textbox editing
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void TextBox_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            System.Windows.Controls.TextBox txtBox = sender as System.Windows.Controls.TextBox;
            // NewValue false means the box is being hidden, which is when the edit ends and the
            // text is committed.
            if (!(bool)e.NewValue)
            {
                if (txtBox != null)
                {
                    DataGridItem item = txtBox.DataContext as DataGridItem;
                    if (item != null)
                    {
                        // The text is written even when it is unchanged.
                        item.DisplayName = txtBox.Text;
                    }
                }
            }
        }
        #endregion

        #endregion
    }
}
