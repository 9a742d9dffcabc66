/*
 * A template column for each item's output path, edited either through a Save dialog button or by
 * typing in a text box. Both routes go through ValidateOutputfileAndSetIt. It assigns OutputFile
 * only when the path differs from the current one, its directory passes the utility check, and its
 * format matches the filter chosen for the item's kind. On success, the item's status and the
 * grid's buttons are reset.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;
using System.IO;
using Autodesk.Gis.Map.PointCloud.Manager;
using Properties = Autodesk.Gis.Map.PointCloud.UI.Properties;

namespace Autodesk.Gis.Map.PointCloud.UI.UserControls
{
    public partial class OutputColumn : Microsoft.Windows.Controls.DataGridTemplateColumn
    {
        public OutputColumn()
        {
            InitializeComponent();
        }

        private void btnSelectOutputPath(object sender, RoutedEventArgs e)
        {
            BaseDataGrid owner = this.DataGridOwner as BaseDataGrid;
            DataGridItem selectedItem = owner.CurrentItem as DataGridItem;
            string filter = GetOutputFilter(selectedItem);
            using (new PaletteSetRollUpOverride(owner.ParentWindow))
            {
                SaveFileDialog dlg = new SaveFileDialog();
                dlg.CheckPathExists = true;
                dlg.RestoreDirectory = false;
                try
                {
                    // Path methods can throw on a malformed current path. The empty catch then
                    // leaves the dialog's default name and folder.
                    dlg.FileName = Path.GetFileNameWithoutExtension(selectedItem.OutputFile);
                    dlg.InitialDirectory = Path.GetDirectoryName(selectedItem.OutputFile);                    
                }catch(Exception)
                {}
                if (false == selectedItem.IsPointCloud)
                {
                    // Grid outputs open with filter 1 preselected for Tiff and filter 2 otherwise.
                    dlg.FilterIndex = GetFilterIndexForGridOutput(selectedItem);
                }

                dlg.AddExtension = true;
                dlg.DefaultExt = "*.*";
                dlg.Filter = filter;

                if (DialogResult.OK == dlg.ShowDialog())
                {
                    string fileName = dlg.FileName;
                    string extension = string.Empty;
                    // The extension comes from the item kind and the chosen filter: .isd for point
                    // clouds, then .tif for filter 1, .asc for filter 2, and .tif for anything
                    // else. For example, "dem" with filter 2 becomes dem.asc. "dem.ASC" is kept as
                    // is because the check ignores case.
                    if (selectedItem.IsPointCloud)
                    {
                        extension = ".isd";
                    }
                    else if (1 == dlg.FilterIndex)
                    {
                        extension = ".tif";
                    }
                    else if (2 == dlg.FilterIndex)
                    {
                        extension = ".asc";
                    }
                    else
                    {
                        extension = ".tif";
                    }

                    try
                    {
                        if (false == fileName.EndsWith(extension, StringComparison.InvariantCultureIgnoreCase))
                            fileName += extension;
                    }
                    catch (Exception)
                    {
                    }
                    if (ValidateOutputfileAndSetIt(fileName, selectedItem))
                    {
                        selectedItem.ResetStatus();
                        owner.ResetGenerateAndAddButtons();
                    }
                }
            }
        }

        private static int GetFilterIndexForGridOutput(DataGridItem selectedItem)
        {
            // A null item or a point-cloud item gets 1.
            if (selectedItem == null || selectedItem.IsPointCloud) return 1;
            if (selectedItem.OutputType == FileType.Tiff) return 1;
            return 2;
        }

        private void TextBox_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            System.Windows.Controls.TextBox dataGridCell = sender as System.Windows.Controls.TextBox;
            // Runs when the text box becomes hidden, which ends editing. Typed text is validated
            // only if it differs from the current output path.
            if (false == (bool)e.NewValue)
            {
                DataGridItem selectedItem = dataGridCell.DataContext as DataGridItem;
                if (null != selectedItem && dataGridCell.Text != selectedItem.OutputFile && ValidateOutputfileAndSetIt(dataGridCell.Text, selectedItem))
                {
                    selectedItem.ResetStatus();
                    BaseDataGrid owner = this.DataGridOwner as BaseDataGrid;
                    owner.ResetGenerateAndAddButtons();
                }
            }
        }

        private bool ValidateOutputfileAndSetIt(string path, DataGridItem selectedItem)
        {
            bool IsValid = false;
            if (IsValidOutput(path, selectedItem))
            {
                selectedItem.OutputFile = path;
                IsValid = true;
            }
            return IsValid;
        }

        private static bool IsValidOutput(string path, DataGridItem selectedItem)
        {
            string filter = GetOutputFilter(selectedItem);
            // All three conditions must hold. A path equal to the current one returns false, so
            // picking the same file again does not reset the status.
            if (selectedItem.OutputFile != path && false == Utility.OutputfileDirectoryInvalid(path) && Utility.CheckForValidFormat(path, filter))
            {
                return true;
            }
            return false;
        }

        private static string GetOutputFilter(DataGridItem selectedItem)
        {
            // A null item gives an empty filter string.
            if (selectedItem == null) return string.Empty;
            string filter = string.Empty;
            if (selectedItem.IsPointCloud)
            {
                filter = Properties.Resources.PointCloudOutputFilter;
            }
            else
            {
                filter = Properties.Resources.GridSurfaceOutputFilter;
            }
            return filter;
        }
    }
}
