/*
 * Hosts a WPF dialog for building a point cloud filter, either for the current session or for one
 * grid row. With no DataGridItem, it reads and writes the filter and stylization availability
 * through MapPCUtil. With a row, the filter comes from that row and is written back to it.
 * InitDialog fills a combo box with the filter kinds on offer, selects one based on the first
 * existing SelectionDef, and shows the matching panel. Each panel is created once on first use and
 * reused whenever the combo box selection changes. Apply takes the SelectionDef list from the
 * shown panel, stores it, raises OnFinished and closes the dialog.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Collections.Generic;
using Autodesk.Gis.Map.ToolUtils;
using Autodesk.AutoCAD.Utilities.PointCloud;
using Autodesk.Gis.Map.PointCloud.UI.Properties;
using System.Windows.Input;
using System.Collections;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    /// <summary>
    /// Interaction logic for PointCloudFilter.xaml
    /// </summary>
    public partial class PointCloudFilter : Window
    {
        /// <summary>
        /// Spatial is always offered. The other three kinds can be left out of the combo box in
        /// session mode when no stylization data exists for them.
        /// </summary>
        public enum PointCloudFilterOptions
        {
            Classification,
            Elevation,
            Intensity,
            Spatial
        }

        /// <summary>
        /// Combo box entry: Name is displayed, and Type is the SelectedValue that the handlers cast
        /// back to the enum.
        /// </summary>
        private class PCFilterOption
        {
            public PointCloudFilterOptions Type { get; set; }

            public string Name { get; set; }
        }

        public delegate void OnFinishedEventHandler();

        /// <summary>
        /// The panel shown at the moment. Clear and Apply cast it to the panel type matching the
        /// combo selection, so ShowFilterPanel must keep the two in step.
        /// </summary>
        private UserControl filterContent = null;
        /// <summary>
        /// Null means session mode, where the filter and the waypoint go through MapPCUtil instead
        /// of a row.
        /// </summary>
        private DataGridItem dataGridItem = null;

        /// <summary>
        /// Only Apply in session mode uses the waypoint name. Only the first constructor creates
        /// that mode, so the row constructor keeps this default.
        /// </summary>
        private string cipWaypointName = "MAP.PointcloudCatalog";
        private string cipStateName = "MAP.PointCloudManager";

        public PointCloudFilter(string cip_waypointName, string cip_stateName)
        {
            dataGridItem = null;
            this.cipWaypointName = cip_waypointName;
            this.cipStateName = cip_stateName;
            InitializeComponent();
            InitDialog();
        }

        public PointCloudFilter(DataGridItem dataGridItem, string cip_stateName)
        {
            this.dataGridItem = dataGridItem;
            this.cipStateName = cip_stateName;
            InitializeComponent();
            // The filter must be set before InitDialog, because GetFilterType reads it to choose
            // the initial panel.
            this.Filter = dataGridItem.Filter;
            InitDialog();
        }

        private void InitDialog()
        {
            //set icon of point cloud filter dialog to Map's icon
            System.Windows.Media.ImageSource iconSource = Icons.MapWpfIcon;
            this.Icon = iconSource;

            // These flags start true, so row mode offers all four kinds. Only in session mode can
            // missing stylization data turn one off.
            bool c = true, e = true, i = true;
            
            if (dataGridItem == null)
            {
                List<SelectionDef> filter = null;
                MapPCUtil.GetFilter(ref filter);
                this.Filter = filter;
            }

            Stylization cd;
            Stylization ed;
            Stylization id;
            cd = null;
            ed = null;
            id = null;
            if (dataGridItem == null)
            {
                MapPCUtil.GetStylizationData(ref cd, ref ed, ref id);
                if (cd == null) c = false;
                if (ed == null) e = false;
                if (id == null) i = false;
            }

            List<PCFilterOption> itemsSource = new List<PCFilterOption>();
            if (c) itemsSource.Add(new PCFilterOption { Type = PointCloudFilterOptions.Classification, Name = Properties.Resources.Classification });
            if (e) itemsSource.Add(new PCFilterOption { Type = PointCloudFilterOptions.Elevation, Name = Properties.Resources.Elevation });
            if (i) itemsSource.Add(new PCFilterOption { Type = PointCloudFilterOptions.Intensity, Name = Properties.Resources.Intensity });
            itemsSource.Add(new PCFilterOption { Type = PointCloudFilterOptions.Spatial, Name = Properties.Resources.Spatial });

            this.cbFilterBy.ItemsSource = itemsSource;
            this.cbFilterBy.DisplayMemberPath = "Name";
            this.cbFilterBy.SelectedValuePath = "Type";

            // The type is chosen from the existing filter and then adjusted to an offered kind, so
            // the loop always finds a matching entry.
            PointCloudFilterOptions fType = GetFilterType(c, i);
            // For example, with no classification or elevation data and an empty filter,
            // GetFilterType returns Elevation. That Elevation is not in the list, so Spatial is
            // used instead.
            if (fType == PointCloudFilterOptions.Elevation && !e)
                fType = PointCloudFilterOptions.Spatial;
            for (int idx = 0; idx < itemsSource.Count; ++idx)
            {
                if (itemsSource[idx].Type == fType)
                {
                    this.cbFilterBy.SelectedIndex = idx;
                    break;
                }
            }

            //show filter panel
            ShowFilterPanel(fType);
            cbFilterBy.Focus();
        }

        public event OnFinishedEventHandler OnFinished;

        protected void RaiseOnFinishedEvent()
        {
            // With no subscribers, the event is skipped instead of invoked.
            if (OnFinished != null)
            {
                OnFinished();
            }
        }
        
        /// <summary>
        /// Only the first SelectionDef decides the kind. A null or empty filter, or an unmatched
        /// type, gives Classification. Classification or Intensity that is not offered falls back
        /// to Elevation, and the caller handles the case where Elevation is not offered.
        /// </summary>
        private PointCloudFilterOptions GetFilterType(bool bClass, bool bIntensity)
        {
            PointCloudFilterOptions result = PointCloudFilterOptions.Classification;
            if (Filter != null && Filter.Count > 0)
            {
                SelectionDef sd = Filter[0];
                switch (sd.GetType())
                {
                    case SelType.Classification: 
                        result = PointCloudFilterOptions.Classification;
                        break;
                    case SelType.Elevation:
                        result = PointCloudFilterOptions.Elevation;
                        break;
                    case SelType.Intensity:
                        result = PointCloudFilterOptions.Intensity;
                        break;
                    case SelType.SpatialBounds:
                    case SelType.SpatialCircle:
                    case SelType.SpatialPolygon:
                    case SelType.SpatialRectangle:
                    case SelType.SpatialRoute:
                        result = PointCloudFilterOptions.Spatial;
                        break;
                }
            }

            if ((result == PointCloudFilterOptions.Classification) && !bClass)
                result = PointCloudFilterOptions.Elevation;

            if (PointCloudFilterOptions.Intensity == result && !bIntensity)
                result = PointCloudFilterOptions.Elevation;

            return result;
        }

        private void ShowFilterPanel(PointCloudFilterOptions filterBy)
        {
            // If no case matches, filterContent stays null and the panel already shown is kept.
            filterContent = null;
            switch (filterBy)
            {
                case PointCloudFilterOptions.Classification:
                    filterContent = GetClassificationFilter();
                    break;

                case PointCloudFilterOptions.Elevation:
                    filterContent = GetElevationFilter();
                    break;

                case PointCloudFilterOptions.Intensity:
                    filterContent = GetIntensityFilter();
                    break;

                case PointCloudFilterOptions.Spatial:
                    filterContent = GetSpatialFilter();
                    break;
            }

            if (filterContent != null)
            {
                // The new panel is sized to the area the current panel takes up. A zero size, as
                // before the first layout, is not applied.
                if (StackPanelMain.Children.Count > 0)
                {
                    if (StackPanelMain.ActualWidth > 0)
                        filterContent.Width = StackPanelMain.ActualWidth;

                    if (StackPanelMain.ActualHeight > 0)
                        filterContent.Height = StackPanelMain.ActualHeight;
                }

                StackPanelMain.Children.Clear();
                StackPanelMain.Children.Add(filterContent);
            }
        }

        public List<SelectionDef> Filter { get; set; }

        private void btnClear_Click(object sender, RoutedEventArgs e)
        {
            // Clear only resets the visible panel's inputs. The Filter property stays unchanged
            // and the dialog stays open.
            PointCloudFilterOptions filterType = (PointCloudFilterOptions)cbFilterBy.SelectedValue;
            switch (filterType)
            {
                case PointCloudFilterOptions.Classification:
                    (filterContent as PCFilterClassification).ClearFilter();
                    break;

                case PointCloudFilterOptions.Intensity:
                    (filterContent as PCFilterIntensity).ClearFilter();
                    break;

                case PointCloudFilterOptions.Elevation:
                    (filterContent as PCFilterElevation).ClearFilter();
                    break;

                case PointCloudFilterOptions.Spatial:
                    (filterContent as PCFilterSpatial).ClearFilter();
                    break;
            }
        }

        private void btnApply_Click(object sender, RoutedEventArgs e)
        {
            // Only the panel for the selected kind supplies the result. Values typed into other
            // cached panels are dropped.
            PointCloudFilterOptions filterType = (PointCloudFilterOptions)cbFilterBy.SelectedValue;

            List<SelectionDef> listSelectDef = null;
            string strFilterType = string.Empty;
            switch (filterType)
            {
                case PointCloudFilterOptions.Classification:
                    listSelectDef = (filterContent as PCFilterClassification).GetApplyFilter();
                    strFilterType = "Classification";
                    break;

                case PointCloudFilterOptions.Intensity:
                    listSelectDef = (filterContent as PCFilterIntensity).GetApplyFilter();
                    strFilterType = "Intensity";
                    break;

                case PointCloudFilterOptions.Elevation:
                    listSelectDef = (filterContent as PCFilterElevation).GetApplyFilter();
                    strFilterType = "Elevation";
                    break;

                case PointCloudFilterOptions.Spatial:
                    listSelectDef = (filterContent as PCFilterSpatial).GetApplyFilter();
                    strFilterType = "Spatial";
                    break;
            }

            this.DialogResult = true;
            this.Filter = listSelectDef;
            // In session mode, the filter is stored through MapPCUtil and a waypoint records the
            // operation name and kind. In row mode, the filter is assigned to the row and the
            // row's status is reset so it is recomputed.
            if (dataGridItem == null)
            {
                MapPCUtil.SetFilter(listSelectDef);

                System.Collections.Hashtable h = new System.Collections.Hashtable();
                h.Add("MAP.PCOperationName", "Apply Filter");
                h.Add("MAP.PCOperationType", strFilterType);
                PCWayPoint.SetWayPoint(this.cipWaypointName, this.cipStateName, h);
            }
            else
            {
                dataGridItem.Filter = this.Filter;
                dataGridItem.ResetStatus();
            }

            // Subscribers are notified before the window closes.
            this.RaiseOnFinishedEvent();
            this.Close();
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            this.DialogResult = false;
            Close();
        }

        private void Window_KeyDown(object sender, KeyEventArgs e)
        {
            // Escape closes the dialog without setting DialogResult or storing anything.
            if (e.Key == Key.Escape)
            {
                Close();
            }
        }

        private void cbFilterBy_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Each selection change swaps in the cached panel for that kind, so values typed into
            // one panel remain when the user switches back.
            PointCloudFilterOptions filterType = (PointCloudFilterOptions)cbFilterBy.SelectedValue;
            ShowFilterPanel(filterType);
        }

        /// <summary>
        /// Each panel is built from Filter as it is on first display and then reused. Intensity and
        /// elevation panels get the row, which is null in session mode. The spatial panel gets this
        /// window.
        /// </summary>
        private PCFilterSpatial _spatialFilter = null;
        private PCFilterSpatial GetSpatialFilter()
        {
            if (_spatialFilter == null)
            {
                _spatialFilter = new PCFilterSpatial(Filter, this);
            }
            return _spatialFilter;
        }

        private PCFilterIntensity _intensityFilter = null;
        private PCFilterIntensity GetIntensityFilter()
        {
            if (_intensityFilter == null)
            {
                _intensityFilter = new PCFilterIntensity(dataGridItem, Filter);
            }
            return _intensityFilter;
        }

        private PCFilterElevation _elevationFilter = null;
        private PCFilterElevation GetElevationFilter()
        {
            if (_elevationFilter == null)
            {
                _elevationFilter = new PCFilterElevation(dataGridItem, Filter);
            }
            return _elevationFilter;
        }

        private PCFilterClassification _classificationFilter = null;
        private PCFilterClassification GetClassificationFilter()
        {
            if (_classificationFilter == null)
            {
                _classificationFilter = new PCFilterClassification(Filter);
            }
            return _classificationFilter;
        }
        private void Help(object sender, RoutedEventArgs e)
        {
            Utility.ShowHelp("filter_point_cloud_dialog_box");
        }
    }
}
