/*
 * Provides a WPF control that edits a point cloud spatial filter (circle, polygon, rectangle or
 * proximity) by running an AutoCAD command that lets the user draw the boundary. GetFilterByJig
 * hides the host window and queues the command; the nested command class prompts for a point and
 * runs a boundary jig. It leaves its result in static fields shared with the control, because
 * AutoCAD runs the command in its own instance of that class. When the command ends, the control
 * copies the result into Filter, redraws the read-only summary text and reopens the host window as
 * a dialog. GetApplyFilter rebuilds a proximity filter from the point count or radius typed in the
 * proximity panel.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Utilities.PointCloud;

using Autodesk.Gis.Map.PointCloud.UI.Properties;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    public partial class PCFilterSpatial : UserControl
    {
        static private string strColon { get { return ": "; } }
        static private string strComma { get { return ", "; } }

        static private string strCircle { get { return Properties.Resources.Circle; } }
        static private string strRectangle { get { return Properties.Resources.Rectangle; } }
        static private string strPolygon { get { return Properties.Resources.Polygon; } }
        static private string strProximity { get { return Properties.Resources.Proximity; } }

        static private string strCenter { get { return Properties.Resources.Center + strColon; } }
        static private string strRadius { get { return Properties.Resources.Radius + strColon; } }
        static private string strPoint { get { return Properties.Resources.Point + strColon; } }

        /// <summary>
        /// One name serves three places: the CommandMethod registration, the string sent to the
        /// command line and the name matched in SelectCommandEnded, so all three stay in step.
        /// </summary>
        const string strCommand = "MapPCSpatialSelection";
        List<SelectionDef> _filter;
        Window _parentWin;
        /// <summary>
        /// Static so the command method and the control instance see the same values; holds the
        /// picked or last displayed point, which SetProximityFilter later uses as the proximity
        /// center.
        /// </summary>
        static Point3d _p3d;
        static SelectionDef _def;
        static SelType _type;
        /// <summary>
        /// Set true only when a boundary was actually completed; OnFinished reads it to decide
        /// whether to replace the filter.
        /// </summary>
        static bool _finish = false;
        /// <summary>
        /// Kept so the exact delegate added to CommandEnded can be removed again.
        /// </summary>
        CommandEventHandler _finishedHandler;
        #region Public

        /// <summary>
        /// AutoCAD creates this class to run the command, so it can reach only the static fields,
        /// never the control instance.
        /// </summary>
        public class PCFilterSpatialCommand
        {
            // initialize filter for spatial selection
            [CommandMethod(strCommand)]
            public void SpatialSelectionCommand()  
            {
                // The boundary is drawn in the active drawing, the same document GetFilterByJig
                // sent the command to.
                Editor ed = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor;

                // A fresh definition each run; the control copies it in OnFinished rather than
                // keeping this shared object.
                _def = new SelectionDef();
                var pt_res = ed.GetPoint(Properties.Resources.SelectPoint);
                // Only an accepted point continues; a cancelled or failed prompt skips the jig and
                // leaves _def uninitialized.
                switch (((PromptResult)pt_res).Status)
                {
                    case PromptStatus.OK:
                        _p3d = pt_res.Value;
                        _finish = false;
                        // Six zeroed values passed by reference to each jig call.
                        double[] processedPercentageSelection = new double[6];
                        processedPercentageSelection[0] = processedPercentageSelection[1] = processedPercentageSelection[2] =
                        processedPercentageSelection[3] = processedPercentageSelection[4] = processedPercentageSelection[5] = 0.0;
                        switch (_type)
                        {
                            case SelType.SELTYPE_CIRCLE:
                                // prepare boundary to select samples inside specified circle
                                AcMapBoundaryJigNet circlejig = new AcMapBoundaryJigNet(_p3d.X, _p3d.Y, _p3d.Z, BoundaryType.Circle);
                                double cx = 0, cy = 0, radius = 0;

                                // The jig returns whether the circle was completed; the center and
                                // radius are used only in that case.
                                _finish = circlejig.GetCircleParams(ref cx, ref cy, ref radius, ref processedPercentageSelection);

                                if (_finish)
                                    _def.InitCircle(cx, cy, radius);
                                break;

                            case SelType.SELTYPE_POLYGON:
                                // prepare boundary to select samples inside specified polygon
                                AcMapBoundaryJigNet polygonjig = new AcMapBoundaryJigNet(_p3d.X, _p3d.Y, _p3d.Z, BoundaryType.Polygon);
                                double[] ptsWithZ = new double[] { };
                                double height = 0;
                                double distanceFromGround = 0;
                                // ptsWithZ starts empty and is filled by the jig; height and
                                // distance from ground give the polygon's vertical extent.
                                _finish = polygonjig.GetPolygonParams(ref ptsWithZ, ref height, ref distanceFromGround, ref processedPercentageSelection);

                                if (_finish)
                                    _def.InitPolygonFrom2DPts(ptsWithZ, height, distanceFromGround);
                                break;

                            case SelType.SELTYPE_RECTANGLE:
                                // prepare boundary to select samples inside specified rectangle
                                AcMapBoundaryJigNet rectjig = new AcMapBoundaryJigNet(_p3d.X, _p3d.Y, _p3d.Z, BoundaryType.Rectangle);
                                double minx = 0, miny = 0, maxx = 0, maxy = 0, height2 = 0, distanceFromGround2 = 0;

                                _finish = rectjig.GetBoxParams(ref minx, ref miny, ref maxx, ref maxy, ref height2, ref distanceFromGround2, ref processedPercentageSelection);
                                if (_finish)
                                    _def.InitBox(minx, miny, maxx, maxy, height2, distanceFromGround2);
                                break;

                            // Proximity needs no jig: the picked point alone defines it, with a
                            // point count of 0 until SetProximityFilter applies the panel value.
                            case SelType.SELTYPE_SINGLE:
                                // prepare boundary to select point cloud sample based on closest point to specified point
                                _finish = true;
                                _def.InitProximity(_p3d.X, _p3d.Y, _p3d.Z, 0);
                                break;

                            // Any other selection type leaves _finish false, so OnFinished keeps
                            // the existing filter.
                            default:
                                break;
                        }
                        break;

                    default:
                        break;
                }
            }
        }

        public PCFilterSpatial(List<SelectionDef> filter, Window winHandle)
        {
            _parentWin = winHandle;
            InitializeComponent();

            // The summary is display only; the filter changes only through the drawing commands
            // and the proximity panel.
            tbSpatial.IsReadOnly = true;
            // load display value in tbSpatial textbox
            ShowSpatialFilterValue(filter);

            // cache filter
            this.Filter = filter;
            // Width is pinned once layout has run, see OnLoaded.
            this.Loaded += OnLoaded;
        }

        void OnLoaded(object sender, RoutedEventArgs e)
        {
            // Fixing Width at the first laid-out size stops later, longer summary text from
            // widening the control.
            tbSpatial.Width = tbSpatial.ActualWidth;
        }

        //format filter values 
        string DoubleWithPrecision(double inValue)
        {
            // LUPREC is the drawing's linear unit precision; for example 2 builds the format
            // "0.00", so 3.14159 shows as "3.14".
            short luprec = (short)Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("LUPREC");
            string format = "0.";
            for (int i = 0; i < luprec; i++)
            {
                format += "0";
            }
            return String.Format("{0:" + format + "}", inValue);
        }
        void ShowSpatialFilterValue(List<SelectionDef> filter)
        {
            // An empty list leaves the existing text untouched; otherwise the summary is rebuilt
            // from scratch.
            if (filter.Count > 0)
                tbSpatial.Text = String.Empty;

            foreach (var fi in filter)
            {
                // Entries after the first start on a new line.
                if (tbSpatial.Text.Length > 0)
                    tbSpatial.Text += Environment.NewLine;

                var t = fi.GetType();
                switch (t)
                {
                    case SelType.SELTYPE_CIRCLE:
                        panelProximity.Visibility = System.Windows.Visibility.Collapsed;

                        double cx = 0, cy = 0, r = 0;
                        fi.GetCircleParams(ref cx, ref cy, ref r);
                        tbSpatial.Text += strCircle + Environment.NewLine +
                                          strCenter + DoubleWithPrecision(cx) + strComma + DoubleWithPrecision(cy) + Environment.NewLine +
                                          strRadius + DoubleWithPrecision(r);
                        // Only the circle and proximity cases record a point in _p3d; rectangle
                        // and polygon leave it as it was.
                        _p3d = new Point3d(cx, cy, 0.0);
                        break;

                    case SelType.SELTYPE_RECTANGLE:
                        panelProximity.Visibility = System.Windows.Visibility.Collapsed;

                        double minx = 0.0, miny = minx, maxx = minx, maxy = minx, height = minx, distanceFromGround = minx;
                        fi.GetBoxParams(ref minx, ref miny, ref maxx, ref maxy, ref height,ref distanceFromGround);
                        tbSpatial.Text += strRectangle + Environment.NewLine +
                                          strPoint + DoubleWithPrecision(minx) + strComma + DoubleWithPrecision(miny) + Environment.NewLine +
                                          strPoint + DoubleWithPrecision(maxx) + strComma + DoubleWithPrecision(maxy);
                        break;

                    case SelType.SELTYPE_POLYGON:
                        panelProximity.Visibility = System.Windows.Visibility.Collapsed;

                        double[] pts = new double[] { };
                        double height2 = 0, distanceFromGround2 = 0;
                        fi.GetPolygonParams(ref pts, ref height2, ref distanceFromGround2);
                        // pts holds x,y pairs, so six values make three points; the "Polygon"
                        // heading is written only when there are more than two points.
                        int num_pts = pts.Length / 2;
                        if (num_pts > 2)
                            tbSpatial.Text += strPolygon;
                        // Each pair is printed on its own line as "Point: x, y".
                        for (int i = 0; i < pts.Length; i += 2)
                        {
                            tbSpatial.Text += Environment.NewLine;
                            tbSpatial.Text += strPoint + DoubleWithPrecision(pts[i]) + strComma + DoubleWithPrecision(pts[i + 1]);
                        }
                        break;

                    // A proximity entry opens the panel in closest-points mode and shows its
                    // stored point count.
                    case SelType.SELTYPE_SINGLE:
                        double pnt_x = 0, pnt_y = 0, pnt_z = 0;
                        ulong nPnts = 0;
                        fi.GetProximityParams(ref pnt_x, ref pnt_y, ref pnt_z, ref nPnts);
                        tbSpatial.Text += strProximity + Environment.NewLine +
                                          strPoint + DoubleWithPrecision(pnt_x) + strComma + DoubleWithPrecision(pnt_y);

                        // show proximity panel to locate such points
                        panelProximity.Visibility = System.Windows.Visibility.Visible;

                        // show number of vertices in proximity panel
                        rbClosest.IsChecked = true;
                        rbRadius.IsChecked = false;
                        tbProximity.Text = nPnts.ToString();
                        _p3d = new Point3d(pnt_x, pnt_y, pnt_z);
                        break;

                    // A sphere is shown as a proximity entry too, with the panel switched to
                    // radius mode and showing the radius.
                    case SelType.SELTYPE_SPHERE:
                        double radius = 0.0;
                        pnt_x = pnt_y = pnt_z = 0.0;
                        fi.GetSphereParams(ref pnt_x, ref pnt_y, ref pnt_z, ref radius);
                        tbSpatial.Text += strProximity + Environment.NewLine +
                                          strPoint + DoubleWithPrecision(pnt_x) + strComma + DoubleWithPrecision(pnt_y);

                        // show proximity panel to locate such points
                        panelProximity.Visibility = System.Windows.Visibility.Visible;

                        rbClosest.IsChecked = false;
                        rbRadius.IsChecked = true;
                        tbProximity.Text = DoubleWithPrecision(radius);
                        _p3d = new Point3d(pnt_x, pnt_y, pnt_z);
                        break;

                    default:
                        break;
                }
            }

        }
        #endregion

        #region Events

        private void btnLocate_Click(object sender, RoutedEventArgs e)
        {
            // The button toggles the popup; focusing the list while it is open lets the arrow keys
            // and Return pick a shape.
            popupSpatial.IsOpen = !popupSpatial.IsOpen;
            {
                if (popupSpatial.IsOpen)
                {
                    spatialListBox.Focus();   // To handle arrow keys
                    // No item is preselected, so Return with nothing chosen falls to the default
                    // case and does nothing.
                    spatialListBox.SelectedIndex = -1;
                }
            }
        }

        private void spatialListBox_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Return)
            {
                // The index order circle, polygon, rectangle, proximity must match the order of
                // the list items; reordering the list means updating this mapping.
                switch (spatialListBox.SelectedIndex)
                {
                    case 0:
                        btnCircle_Click(this, null);
                        break;
                    case 1:
                        btnPolygon_Click(this, null);
                        break;
                    case 2:
                        btnRect_Click(this, null);
                        break;
                    case 3:
                        btnProximity_Click(this, null);
                        break;
                    default:
                        break;
                }
            }
        }

        private void btnCircle_Click(object sender, RoutedEventArgs e)
        {
            GetFilterByJig(SelType.SELTYPE_CIRCLE);
        }

        private void btnPolygon_Click(object sender, RoutedEventArgs e)
        {
            GetFilterByJig(SelType.SELTYPE_POLYGON);
        }

        private void btnRect_Click(object sender, RoutedEventArgs e)
        {
            GetFilterByJig(SelType.SELTYPE_RECTANGLE);
        }

        private void btnProximity_Click(object sender, RoutedEventArgs e)
        {
            GetFilterByJig(SelType.SELTYPE_SINGLE);
        }

        public void GetFilterByJig(SelType stype)
        {
            // Must be set before the command is queued, because the command method reads _type to
            // choose the jig.
            _type = stype;
            Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            _finishedHandler = new CommandEventHandler(SelectCommandEnded);
            doc.CommandEnded += _finishedHandler;
            // The command runs asynchronously after this method returns, so completion is handled
            // in SelectCommandEnded rather than here.
            doc.SendStringToExecute(strCommand + "\n", true, false, false);
            // The host window is hidden so the user can draw in the drawing; OnFinished shows it
            // again.
            _parentWin.Hide();
            popupSpatial.IsOpen = false;
        }

        private void SelectCommandEnded(object sender, CommandEventArgs e)
        {
            // CommandEnded fires for every command, so only the end of the selection command is
            // handled, and only then is the handler removed.
            if (e.GlobalCommandName.Equals(strCommand, StringComparison.InvariantCultureIgnoreCase))
            {
                OnFinished();

                Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
                doc.CommandEnded -= _finishedHandler;
            }
        }

        /// <summary>
        /// Runs after the command has finished, whether or not a boundary was drawn.
        /// </summary>
        private void OnFinished()
        {
            if (_finish)
            {
                Filter.Clear();
                // Copying _def keeps the stored filter independent of the shared static object
                // that the next command run replaces.
                SelectionDef def = new SelectionDef(_def);
                Filter.Add(def);   // add item to filter
                ShowSpatialFilterValue(Filter); 
            }
            // The host window is always shown again, modally, even when the selection was
            // cancelled.
            _parentWin.ShowDialog();
        }

        internal List<SelectionDef> GetApplyFilter()
        {
            // A visible proximity panel means the current filter is proximity based, so the typed
            // count or radius is applied before returning.
            if (panelProximity.Visibility == System.Windows.Visibility.Visible)
                SetProximityFilter();
            return Filter;
        }

        void SetProximityFilter()
        {
            // With no filter there is no proximity point to rebuild from, so nothing is done.
            if (Filter.Count == 0) return;

            // The old entry is removed first; if the text does not parse, the filter stays empty.
            Filter.Clear();
            if (rbClosest.IsChecked.Value)
            {
                double value;
                if (double.TryParse(tbProximity.Text, out value))
                {
                    // The count is rounded up, so 2.3 becomes 3 closest points.
                    ulong num_points = (ulong)Math.Ceiling(value);
                    SelectionDef def = new SelectionDef();
                    def.InitProximity(_p3d.X, _p3d.Y, _p3d.Z, num_points);
                    Filter.Add(def);
                }
            }
            else  // Radius
            {
                double radius;
                if (double.TryParse(tbProximity.Text, out radius))
                {
                    SelectionDef def = new SelectionDef();
                    // Radius mode turns the same center into a sphere filter with the typed
                    // radius.
                    def.InitSphere(_p3d.X, _p3d.Y, _p3d.Z, radius);
                    Filter.Add(def);
                }
            }
        }

        internal void ClearFilter()
        {
            Filter.Clear();
            tbSpatial.Clear();

            // Hiding the panel also stops GetApplyFilter from rebuilding a proximity filter.
            panelProximity.Visibility = Visibility.Collapsed;
        }

        private void textBoxProximity_TextChanged(object sender, TextChangedEventArgs e)
        {
            TextBox tb = sender as TextBox;

            // Only the first change is examined; its offset and added length say where the new
            // text went.
            TextChange[] change = new TextChange[e.Changes.Count];
            e.Changes.CopyTo(change, 0);

            int offset = change[0].Offset;
            // Deletions are never checked; only insertions are validated.
            if (change[0].AddedLength > 0)
            {
                double num = 0;
                // The whole text must parse as a double, so typing "a" after "12" gives "12a", the
                // added character at offset 2 is removed again and the caret returns to offset 2;
                // a lone "-" or "." is rejected the same way.
                if (!Double.TryParse(tb.Text, out num))
                {
                    tb.Text = tb.Text.Remove(offset, change[0].AddedLength);
                    tb.Select(offset, 0);
                }
            }
        }

        #endregion

        #region Properties
        /// <summary>
        /// Created lazily, so the getter never returns null, even after a null was assigned.
        /// </summary>
        public List<SelectionDef> Filter
        {
            get
            {
                if (_filter == null)
                    _filter = new List<SelectionDef>();
                return _filter;
            }
            set
            {
                _filter = value;
            }
        }
        #endregion
    }
}
