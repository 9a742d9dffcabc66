/*
 * A palette control that lists stored point clouds and adds the selected ones to the map. As in
 * the grid surface panel, the PCGenericControl base class gets the XAML controls through the
 * overridden accessors. ReadLocalData wraps each PointCloud_Datum from PCMDataStore, marks its
 * EPSG data as initialized and replaces _datumViewList. The add button collects output files and
 * CS values from the selected rows, and it reports a waypoint only when MapPCUtil says the add
 * succeeded.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Controls;
using System.Windows.Documents;
using Autodesk.Gis.Map.PointCloud.Manager;
using Autodesk.Gis.Map.PointCloud.UI.UserControls;
using System.Collections;
using Autodesk.AutoCAD.Windows;
using System.Windows;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    /// <summary>
    /// Interaction logic for PointCloudManager.xaml
    /// </summary>
    public partial class PointCloudManager : PCGenericControl
    {
        public PointCloudManager(PaletteSet parent)
        {
            // This runs before the Initialize calls, because they reach pcToolBar and pcDataGrid
            // through the accessors.
            InitializeComponent();
            ParentWindow = parent;

            InitializePCToolBar();
            InitializeDataGrid();
        }

        protected override void ReadLocalData()
        {
            try
            {
                // While processing is under way, the current list is kept as it is.
                if (IsOnProcessing) return;

                PCMDataStore ds = new PCMDataStore();
                List<PointCloud_Datum> data = ds.ReadPointCloudData();
                
                List<IDatumWrapper> list = new List<IDatumWrapper>();

                foreach (var d in data)
                {
                    DatumWrapper_PointCloud p = DatumWrapper_PointCloud.CreateWrapper(d);
                    // Here the flag is set on each wrapper before it goes into the view list.
                    p.HasEPSGInitialized = true;
                    list.Add(p);
                }
                _datumViewList = new PointCloudDatumViewList(list);

                if (pcDataGrid != null)
                {
                    this.InitializeDataGrid();
                }
            }
            catch (Exception)
            {
                // Any failure while loading or wrapping leaves a view list built from null in
                // place of the data.
                _datumViewList = new PointCloudDatumViewList(null);
            }
        }

        void LearnMore_Click(object sender, RoutedEventArgs e)
        {
            Utility.ShowHelp("point_cloud_manager_dialog_box");
        }

        private void btnAddToMap_Click(object sender, RoutedEventArgs e)
        {
            // The condition comes down to IsGroup or not IsFileInGroup, so it keeps group rows and
            // top-level files and drops files inside a group.
            IEnumerable<string> selectedPointClouds = (from DataGridItem pcv in pcDataGrid.BaseList.SelectedItems 
                                                       where (pcv.IsGroup || (!pcv.IsGroup && !pcv.IsFileInGroup) )
                                                       select pcv.OutputFile);
            // Both lists are built from the selection before the try block and before the call.
            List<string> selectedPointCloudList = selectedPointClouds.ToList();

            // This query enumerates SelectedItems with the same filter, so CS values line up index
            // by index with the output files; for example, a group plus one of its member files
            // gives one entry in each list.
            IEnumerable<UInt16> selectedPCCsys = (from DataGridItem pcv in pcDataGrid.BaseList.SelectedItems
                                                  where (pcv.IsGroup || (!pcv.IsGroup && !pcv.IsFileInGroup))
                                                  select pcv.CS);
            List<UInt16> selectedPCCsysList = selectedPCCsys.ToList();

            try
            {
                // AddPointCloudElementsToMap reports success with its return value, and the
                // waypoint is recorded only when it returns true.
                if (MapPCUtil.AddPointCloudElementsToMap(selectedPointCloudList, selectedPCCsysList))
                {
                    PCWayPoint.SetWayPoint(PCWayPoint.WPName_PCCatalog, 
                        PCWayPoint.StateName_PointCloudManager, PCWayPoint.AttributeName_OperationName, "Add to map");
                }
            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// These accessors give the base class the XAML-named controls of this panel.
        /// </summary>
        protected override PCToolBar PcToolBar
        {
            get
            {
                return this.pcToolBar;
            }
        }

        protected override BaseDataGrid PcDataGrid
        {
            get
            {
                return this.pcDataGrid;
            }
        }

        protected override Button BtnGenerate
        {
            get
            {
                return this.btnGenerate;
            }
        }

        protected override Button BtnAddToMap
        {
            get
            {
                return this.btnAddToMap;
            }
        }

        protected override TextBlock TbStatusMsg
        {
            get
            {
                return this.tbStatusMsg;
            }
        }
    }
}
