/*
 * A grid-surface version of BaseDataGrid. Its add-files button opens the shared file dialog with
 * the grid-surface source filter. Clicking parameters opens GridParamsDlg for the current item.
 * Accepted parameters and output path are written back, then the item's status and the owner's
 * buttons are reset.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using Microsoft.Windows.Controls;
using AcMgd = Autodesk.AutoCAD.ApplicationServices.Application;
using File = System.IO.File;
using FileInfo = System.IO.FileInfo;
using Autodesk.Gis.Map.PointCloud.Manager;
using Properties = Autodesk.Gis.Map.PointCloud.UI.Properties;

namespace Autodesk.Gis.Map.PointCloud.UI.UserControls
{
    public partial class GridSurfaceDataGrid : BaseDataGrid
    {
        public GridSurfaceDataGrid()
        {
            InitializeComponent();
        }

        /// <summary>
        /// This is used for user to edit the grid params
        /// </summary>
        private void Parameters_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {

            using (new PaletteSetRollUpOverride(this.ParentWindow))
            {
                DataGridItem selectedView = CurrentItem as DataGridItem;
                if (null == selectedView)
                    return;
                //------------------Per bug#365517--------------------
                List<string> OutputfileNames = (from item in BaseList where (false == item.IsFileInGroup) && (null != item.CreationTimeString) select item.OutputFile).ToList();

                DatumWrapper_GridSurface datumImp = selectedView._imp._datumImp as DatumWrapper_GridSurface;
                // Grid parameters are set up lazily the first time the dialog opens for an item.
                // The cast expects the item's datum to be a DatumWrapper_GridSurface.
                if (false == datumImp.HasGridParamsInitialized)
                    datumImp.InitGridCreateParams(selectedView);

                GridParamsDlg dlg = new GridParamsDlg(selectedView.GridParams, selectedView.OutputFile, OutputfileNames);

                // ShowModalWindow returns a nullable bool, and only true applies the changes.
                // Cancelling or closing leaves the item unchanged.
                if (AcMgd.ShowModalWindow(dlg) == true)
                {
                    selectedView._imp.GridParams = dlg.GridParams;
                    // The output path is assigned only when it actually changed.
                    if (selectedView.OutputFile != dlg.OutputFile)
                        selectedView.OutputFile = dlg.OutputFile;
                    selectedView.ResetStatus();
                    this.ResetGenerateAndAddButtons();
                }
            }
        }

        #region Events of Buttons
        private void btnAddFiles_Click(object sender, RoutedEventArgs e)
        {            
            string gridSurfaceSourceFilter = Properties.Resources.GridSurfaceSourceFilter;
            OpenDlgAndAddFiles(gridSurfaceSourceFilter);
        }
        #endregion
    }
}
