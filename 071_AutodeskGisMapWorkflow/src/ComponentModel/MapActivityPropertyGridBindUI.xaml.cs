/*
 * A dialog window that lets the user choose a value for an activity property through the embedded
 * bindTreeControl, which is given the selected activity, the property type and this window.
 * PropertyValue reads and writes straight through to that control, so the caller reads it after
 * the dialog ends. OK and Cancel end the dialog by setting DialogResult.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.ComponentModel.Design;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using System.Drawing.Design;
using System.Windows.Controls.Primitives;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// Interaction logic for MapActivityPropertyGridBindUI.xaml
    /// </summary>
    public partial class MapActivityPropertyGridBindUI : Window
    {
        #region Constructor
        public MapActivityPropertyGridBindUI(Activity selectedActivity, Type propertyType)
        {
            InitializeComponent();
            // This must follow InitializeComponent, because bindTreeControl is created when the
            // XAML loads.
            bindTreeControl.Initialize(selectedActivity, propertyType, this);
        }
        #endregion

        #region Properties
        public object PropertyValue
        {
            get
            {
                return bindTreeControl.PropertyValue;
            }
            set
            {
                bindTreeControl.PropertyValue = value;
            }
        }
        #endregion

        #region User Events

        private void OnOk(object sender, RoutedEventArgs e)
        {
            this.DialogResult = true;
        }

        private void OnCancel(object sender, RoutedEventArgs e)
        {
            this.DialogResult = false;
        }


        #endregion


    }
}
