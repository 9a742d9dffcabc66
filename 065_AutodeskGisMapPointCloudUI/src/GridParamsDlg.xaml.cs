/*
 * Shows a modal WPF window for choosing grid output settings (file type, output path, cell size
 * and units, gap filling, interpolation, search radius) and hands the result back through
 * OutputFile and GridParams. The caller passes in starting parameters, an output path and a
 * recent-files list; the controls are filled from them only once the window has loaded. OK
 * re-parses the controls into a fresh GridCreateParams and replaces both stored values only when
 * the numbers parse and the path has a grid extension. Picking a path, from the save dialog or on
 * OK, also moves the file-type radio buttons to match the path's extension.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.IO;

using Microsoft.Win32;

using PointCloudManager = Autodesk.Gis.Map.PointCloud.Manager;
using AecUiBase=Autodesk.Gis.Map.PointCloud.UI;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    public partial class GridParamsDlg : Window
    {
        /// <summary>
        /// Hold the caller's values until OK succeeds, so after Cancel, Escape or a failed OK the
        /// properties still return what was passed in.
        /// </summary>
        private string m_outputFile;
        private Manager.GridCreateParams m_gridParams;

        // save most recently used files
        private List<string> m_fileListMRU;
 
        private GridParamsDlg()
        {
            InitializeComponent();
            Icon = Autodesk.Gis.Map.ToolUtils.Icons.MapWpfIcon;
        }

        /// <summary>
        /// Controls are not touched here; they are filled in the Loaded handler from the values
        /// stored below.
        /// </summary>
        public GridParamsDlg(Manager.GridCreateParams gridParams, string outputFile, List<string> fileListMRU)
        {
            InitializeComponent();

            this.Loaded += GridParamsDlg_Loaded;

            m_gridParams = gridParams;
            m_outputFile = outputFile;

            m_fileListMRU = fileListMRU;
        }

        void GridParamsDlg_Loaded(object sender, RoutedEventArgs e)
        {
            // Sizing switches to manual once the window has loaded, so the window keeps its first
            // measured size instead of resizing again as the controls are filled.
            this.SizeToContent = SizeToContent.Manual;

            InitializControls(m_gridParams, m_outputFile, m_fileListMRU);
        }

        private void InitializControls(Manager.GridCreateParams gridParams, string outputFile, List<string> fileListMRU)
        {
            // With no parameters or an empty path, every control keeps its XAML default, including
            // the recent-files list.
            if (gridParams == null || string.IsNullOrEmpty(outputFile))
            {
                return;
            }

            // radio button type
            if (gridParams.Type == Manager.FileType.FILE_TYPE_GEOTIFF)
            {
                rbGeoTIFF.IsChecked = true;
            }
            else
            {
                rbESRIASC.IsChecked = true;
            }

            // output file
            tbOutputFile.Text = outputFile;

            // cell size
            cbCellUnits.SelectedIndex = (int)gridParams.Units;
            cbFillGaps.IsChecked = gridParams.FillGaps;
            cbInterpolationMethod.SelectedIndex = (int)gridParams.Interpolation;
            tbCellSize.Text = gridParams.CellSize.ToString();
            tbSearchRadius.Text = gridParams.SearchRadius.ToString();

            foreach (string fileName in fileListMRU)
            {
                tbOutputFile.Items.Add(fileName);
            }

            // set focus
            rbGeoTIFF.Focus();
        }

        private void btnPathPicker_Click(object sender, RoutedEventArgs e)
        {
            var saveFileDialog = new SaveFileDialog();
            saveFileDialog.Filter = AecUiBase.Properties.Resources.GridSurfaceOutputFilter;
            saveFileDialog.AddExtension = true;

            // Filter indexes start at 1; 1 is chosen for GeoTIFF and 2 otherwise, so the resource
            // filter must list the GeoTIFF entry first.
            if (rbGeoTIFF.IsChecked == true)
            {
                saveFileDialog.FilterIndex = 1;
            }
            else
            {
                saveFileDialog.FilterIndex = 2;
            }

            if (saveFileDialog.ShowDialog() == true)
            {
                // A name without a recognised grid extension is dropped; a valid one also flips
                // the radio buttons to its type.
                if (this.IsValidOutputPath(saveFileDialog.FileName))
                {
                    tbOutputFile.Text = saveFileDialog.FileName;
                }
            }
        }

        private void rbFileType_Checked(object sender, RoutedEventArgs e)
        {
            // The Checked event can be raised while the XAML is still loading, before the text box
            // exists.
            if (tbOutputFile == null)
            {
                return;
            }

            string fileTypeExt = string.Empty;
            if (sender as RadioButton == rbGeoTIFF)
            {
                fileTypeExt = ".tif";
            }
            else if (sender as RadioButton == rbESRIASC)
            {
                fileTypeExt = ".asc";
            }

            // validate file extension
            string outputFile = tbOutputFile.Text;
            tbOutputFile.Text = AecUiBase.Utility.GetOutputFileNameWithExt(outputFile, fileTypeExt);
        }

        private void btnOK_Click(object sender, RoutedEventArgs e)
        {
            string outputPath = tbOutputFile.Text.Trim();

            //Add extension if it is missed.
            try
            {
                // Path.GetExtension can throw on illegal path characters; the path is then left
                // unchanged and rejected later by IsValidOutputPath.
                if (string.IsNullOrEmpty(Path.GetExtension(outputPath)))
                {
                    if (rbGeoTIFF.IsChecked == true)
                    {
                        outputPath += ".tif";
                    }
                    else
                    {
                        outputPath += ".asc";
                    }
                }
            }
            catch (System.Exception)
            {
                //Ignore it if the path is not valid.
            }

            double cellSize;
            double radiusSize;

            var gridCreateParams = new Manager.GridCreateParams();
            // All three checks must pass; if any fails, the window closes with false and the
            // stored values stay as they were.
            if (double.TryParse(tbCellSize.Text, out cellSize) &&
                double.TryParse(tbSearchRadius.Text, out radiusSize) &&
                IsValidOutputPath(outputPath))
            {
                gridCreateParams.CellSize = cellSize;
                gridCreateParams.SearchRadius = radiusSize;

                if (rbGeoTIFF.IsChecked == true)
                {
                    gridCreateParams.Type = Manager.FileType.FILE_TYPE_GEOTIFF;
                }
                else
                {
                    gridCreateParams.Type = Manager.FileType.FILE_TYPE_ESRIASC;
                }

                gridCreateParams.Units = (Manager.CellUnits)cbCellUnits.SelectedIndex;

                gridCreateParams.FillGaps = cbFillGaps.IsChecked.Value;

                gridCreateParams.Interpolation = (Manager.InterpolationMethod)cbInterpolationMethod.SelectedIndex;

                m_gridParams = gridCreateParams;
                m_outputFile = outputPath;

                this.DialogResult = true;
            }
            else
            {
                this.DialogResult = false;
            }

            this.Close();
        }

        /// <summary>
        /// Besides testing the extension, this method sets the matching radio button, so calling it
        /// changes the dialog's state.
        /// </summary>
        private bool IsValidOutputPath(string output)
        {
            bool isValid = false;

            if (string.IsNullOrEmpty(output))
            {
                isValid = false;
            }
            else
            {
                Manager.FileType filetype;
                if (AecUiBase.Utility.TryGetGridFileType(output, out filetype))
                {
                    if (filetype == Manager.FileType.FILE_TYPE_GEOTIFF)
                    {
                        this.rbGeoTIFF.IsChecked = true;
                    }
                    else
                    {
                        this.rbESRIASC.IsChecked = true;
                    }

                    isValid = true;
                }
           }

            return isValid;
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            this.DialogResult = false;
            this.Close();
        }

        private void btnHelp_Click(object sender, RoutedEventArgs e)
        {
            AecUiBase.Utility.ShowHelp("grid_parameters_dialog_box");
        }

        public string OutputFile
        {
            get
            {
                return m_outputFile;
            }
        }

        public Manager.GridCreateParams GridParams
        {
            get
            {
                return m_gridParams;
            }
        }

        /// <summary>
        /// Closing without setting DialogResult makes ShowDialog return false, the same as Cancel.
        /// </summary>
        private void Window_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Escape)
            {
                this.Close();
            }
        }
    }
}
