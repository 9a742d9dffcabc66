/*
 * A palette control that lists stored grid surfaces and adds the selected ones to the map as
 * layers. The PCGenericControl base class works through the overridden accessors, which hand it
 * the controls declared in the XAML. ReadLocalData loads grid surface data from PCMDataStore,
 * wraps each record and replaces _datumViewList. The add button passes the selected groups and
 * ungrouped files to AddGridLayerHelper and then reports a waypoint.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Controls;
using System.Windows.Documents;
using Autodesk.Gis.Map.PointCloud.Manager;
using Autodesk.Gis.Map.PointCloud.UI.UserControls;
using Autodesk.AutoCAD.Windows;
using System.Windows;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    /// <summary>
    /// Interaction logic for GridSurfaceProcessor.xaml
    /// </summary>
    public partial class GridSurfaceProcessor : PCGenericControl
    {
        public GridSurfaceProcessor(PaletteSet parent)
        {
            // This must run first, because it creates pcToolBar, pcDataGrid and the buttons that
            // the two Initialize calls reach through the accessors.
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
                List<GridSurface_Datum> data = ds.ReadGridSurfaceData();

                List<IDatumWrapper> list = new List<IDatumWrapper>();
                foreach (var d in data)
                {
                    list.Add(DatumWrapper_GridSurface.CreateWrapper(d));
                }
                _datumViewList = new GridSurfaceDatumViewList(list);

                // The flag is set after the view list is built, but on the same wrapper objects,
                // so the list sees it; each element is cast to DatumWrapper_GridSurface.
                foreach (DatumWrapper_GridSurface w in list)
                {
                    w.HasGridParamsInitialized = true;
                }

                // When pcDataGrid is not yet set, the grid is not rebuilt here.
                if (pcDataGrid != null)
                {
                    this.InitializeDataGrid();
                }
            }
            catch (Exception)
            {
                // Any failure in loading, wrapping or rebuilding leaves a view list built from
                // null in place of the data.
                _datumViewList = new GridSurfaceDatumViewList(null);
            }
        }

        void LearnMore_Click(object sender, RoutedEventArgs e)
        {
            Utility.ShowHelp("surface_manager_dialog_box");
        }

        private void btnAddToMap_Click(object sender, RoutedEventArgs e)
        {
            // Files inside a group are left out, because they are added through their group row;
            // the query is deferred and is enumerated inside AddGridLayersToMap.
            IEnumerable<DataGridItem> selectedGridSurfaces = (from DataGridItem gsv in pcDataGrid.BaseList.SelectedItems 
                                                              where (gsv.IsGroup || (gsv.IsFileOutGroup))
                                                              select gsv);

            try
            {
                AddGridLayerHelper.AddGridLayersToMap(selectedGridSurfaces);

                // The waypoint is reported only when adding the layers threw no exception.
                PCWayPoint.SetWayPoint(PCWayPoint.WPName_PCCatalog,
                        PCWayPoint.StateName_GridSurface, PCWayPoint.AttributeName_OperationName, "Add to map");
            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// These accessors give the base class the XAML-named controls, so that the shared toolbar,
        /// grid and status logic can act on this panel.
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
