/*
 * A combo box editor that lists the layer names of the active drawing and reports the chosen name
 * as a property value. The list is filled when the combo box loads; SelectionChanged stores the
 * selected name in propValue and raises OnPropertyValueChanged with the PropertyInfo given at
 * construction.
 */
using System.Windows.Controls;
using System.Reflection;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using QuadatorApp = Autodesk.AutoCAD.ApplicationServices.Application;

namespace Autodesk.Gis.Map.Workflow.Activities.TextEditingActivities
{
    /// <summary>
    /// Interaction logic for AutocadLayerControl.xaml
    /// </summary>
    public partial class AutoCADLayerControl : UserControl, IUITypeEditorControl
    {
        public object PropertyValue
        {
            get { return propValue; }
        }

        public System.Windows.UIElement KeyboardShortcutTarget
        {
            get { return quadatorLayerComboBox; }
        }

        public event PropertyValueChangeHandler OnPropertyValueChanged;

        /// <summary>
        /// With a null PropertyInfo and value, the initial selection comes from the current layer
        /// or the first item.
        /// </summary>
        public AutoCADLayerControl()
            : this(null, null)
        {
        }

        object propValue;
        PropertyInfo propInfo;
        public AutoCADLayerControl(PropertyInfo propInfo, object value)
        {
            InitializeComponent();
            propValue = value;
            this.propInfo = propInfo;
            quadatorLayerComboBox.Loaded += new System.Windows.RoutedEventHandler(quadatorLayerComboBox_Loaded);
            quadatorLayerComboBox.SelectionChanged += new System.Windows.Controls.SelectionChangedEventHandler(quadatorLayerComboBox_SelectionChanged);
        }

        /// <summary>
        /// Does nothing when no document is active, leaving the list empty.
        /// </summary>
        void quadatorLayerComboBox_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {
            
            Document doc = QuadatorApp.DocumentManager.MdiActiveDocument;
            if (doc == null)
            {
                return;
            }
            string sCurLayerName = string.Empty;
            // All layer records are opened read-only in one transaction, and the name whose id
            // matches the database's current layer is remembered.
            using (Transaction tr = doc.TransactionManager.StartTransaction())
            {
                LayerTable layerTable = (LayerTable)tr.GetObject(doc.Database.LayerTableId,
                                                OpenMode.ForRead);
                foreach (ObjectId layerId in layerTable)
                {
                    LayerTableRecord layer = (LayerTableRecord)tr.GetObject(layerId, OpenMode.ForRead);
                    quadatorLayerComboBox.Items.Add(layer.Name);
                    if (layerId == doc.Database.Clayer)
                        sCurLayerName = layer.Name;
                }
                tr.Commit();
            }
            // Selection order: a non-empty string value passed in, then the current layer, then
            // index 0. When this changes the selection, SelectionChanged runs and reports the
            // initial choice.
            if (quadatorLayerComboBox.Items.Count > 0)
            {
                if ((propValue is string) && !string.IsNullOrEmpty(propValue as string))
                    quadatorLayerComboBox.SelectedItem = propValue;
                else if (!string.IsNullOrEmpty(sCurLayerName))
                    quadatorLayerComboBox.SelectedItem = sCurLayerName;
                else
                    quadatorLayerComboBox.SelectedIndex = 0; // select the first one
            }
        }

        void quadatorLayerComboBox_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            // SelectedItem is a layer name string; propValue becomes null if nothing is selected.
            propValue = quadatorLayerComboBox.SelectedItem as string;
            if (null != OnPropertyValueChanged)
            {
                OnPropertyValueChanged(this, new PropertyEventArgs(propInfo, propValue));
            }
        }
    }   
}
