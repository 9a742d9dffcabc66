/*
 * WPF input editor for the ZoomToExtents activity that lets the user choose a layer, a selection
 * set or an extent as the zoom target and bind the matching property. SetHost stores the host
 * window, builds a drop-down bind editor for each of the three properties in its dock panel, then
 * selects the combo entry for the activity's current ExtentTarget. Changes from the bind editors
 * and from the combo are all passed to the host's RecordPropertyValueChange. The combo choice also
 * decides which of the three panels is visible.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Reflection;
using System.Collections.Specialized;

using Autodesk.Gis.Map.ToolUtils;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Services;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    public partial class ZoomToExtentsEditor : UserControl, IInputEditor
    {
        /// <summary>
        /// These names are looked up by reflection on ZoomToExtents, so they must match its
        /// property names exactly.
        /// </summary>
        private const string mapProperty = "Map";
        private const string layerProperty = "Layer";
        private const string selectionSetProperty = "SelectionSet";
        private const string extentProperty = "Extent";
        private const string extentTargetProperty = "ExtentTarget";
        private ZoomToExtents activity;
        private MapInputEditor parentWindow;
        private StringCollection excludeProperties;

        #region Constructors

        public ZoomToExtentsEditor(ZoomToExtents act)
        {
            // A failure here is shown in a message box rather than thrown. If InitializeComponent
            // fails, activity and excludeProperties stay unset.
            try
            {
                InitializeComponent();

                activity = act;
                excludeProperties = new StringCollection();
                excludeProperties.Add(mapProperty);
                excludeProperties.Add(layerProperty);
                excludeProperties.Add(selectionSetProperty);
                excludeProperties.Add(extentProperty);
                excludeProperties.Add(extentTargetProperty);
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message);
            }
        }

        public FrameworkElement GetInputControl()
        {
            return this;
        }

        /// <summary>
        /// Expose the properties of the activity in order to get some specified properties from the host editor window
        /// </summary>
        public StringCollection ExcludeProperties
        {
            get
            {
                return excludeProperties;
            }
        }

        /// <summary>
        /// Sets the host editor window and creates the bind editors for the layer, selection set and extent.
        /// </summary>
        public void SetHost(MapInputEditor inputEditor)
        {
            parentWindow = inputEditor;
            // Reads properties from the ZoomToExtents type itself, whereas showPanel uses the
            // runtime type of the activity.
            PropertyInfo[] props = typeof(ZoomToExtents).GetProperties();

            // Layer
            PropertyInfo layerProInfo = ActivityHelper.GetPropertyInfo(props, layerProperty);
            DropDownBindEditor layer = new DropDownBindEditor(layerProInfo, activity, layerDockPanel);
            layer.OnPropertyValueChanged += new PropertyValueChangeHandler(OnPropertyValueChanged);
            // Points each label's access key at the bind editor's focus target.
            layerPanelLabel.Target = layer.KeyboardShortcutTarget;

            // SelectionSet
            PropertyInfo selectionSetProInfo = ActivityHelper.GetPropertyInfo(props, selectionSetProperty);
            DropDownBindEditor selectionSet = new DropDownBindEditor(selectionSetProInfo, activity, selectionSetDockPanel);
            selectionSet.OnPropertyValueChanged += new PropertyValueChangeHandler(OnPropertyValueChanged);
            selectionSetPanelLabel.Target = selectionSet.KeyboardShortcutTarget;

            // Extent
            PropertyInfo extentProInfo = ActivityHelper.GetPropertyInfo(props, extentProperty);
            DropDownBindEditor extent = new DropDownBindEditor(extentProInfo, activity, extentDockPanel);
            extent.OnPropertyValueChanged += new PropertyValueChangeHandler(OnPropertyValueChanged);
            extentPanelLabel.Target = extent.KeyboardShortcutTarget;

            // Changing SelectedIndex raises OnExtentTypeChanged, which records ExtentTarget and
            // shows the matching panel.
            updateComboBox(activity.ExtentTarget);
        }

        #endregion

        #region Property Change Handler

        private void OnPropertyValueChanged(object sender, PropertyEventArgs e)
        {
            // Changes that arrive before SetHost has run are dropped.
            if (parentWindow != null)
            {
                parentWindow.RecordPropertyValueChange(e);
            }
        }
        #endregion

        #region OnCheckedEvents
        void OnExtentTypeChanged(object sender, SelectionChangedEventArgs e)
        {

            // The handler can fire before the named panels exist, and it does nothing until all
            // three are set.
            if (layerPanel == null || selectionSetPanel == null || extentPanel == null)
                return;
            // Show the corresponding panel.
            showPanel((ZoomToExtents.ExtentTargets)extentTypeCombo.SelectedIndex);
        }
        #endregion

        #region Helper Methods

        /// <summary>
        /// Hides all three panels, records the new ExtentTarget with the host, then shows at most
        /// one. A target other than Layer, SelectionSet or Extent leaves all three hidden.
        /// </summary>
        void showPanel(ZoomToExtents.ExtentTargets extTarget)
        {
            layerPanel.Visibility = Visibility.Hidden;
            selectionSetPanel.Visibility = Visibility.Hidden;
            extentPanel.Visibility = Visibility.Hidden;

            PropertyInfo propInfo = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), extentTargetProperty);
            parentWindow.RecordPropertyValueChange(new PropertyEventArgs(propInfo, extTarget));

            if (ZoomToExtents.ExtentTargets.Layer == extTarget)
            {
                layerPanel.Visibility = Visibility.Visible;
            }
            else if (ZoomToExtents.ExtentTargets.SelectionSet == extTarget)
            {
                selectionSetPanel.Visibility = Visibility.Visible;
            }
            else if (ZoomToExtents.ExtentTargets.Extent == extTarget)
            {
                extentPanel.Visibility = Visibility.Visible;
            }
        }

        void updateComboBox(ZoomToExtents.ExtentTargets extTarget)
        {
            // Relies on each ExtentTargets value equalling the index of its combo item, because
            // OnExtentTypeChanged casts the index back to the enum.
            extentTypeCombo.SelectedIndex = (int)extTarget;
        }
        #endregion
    }

}
