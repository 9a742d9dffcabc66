/*
 * Converts the labels of a map layer into either multiline text on a drawing layer or annotation
 * text in a SHP or PostgreSQL feature source. On load it reads its resource strings, lists the
 * layers that have labels, fills the target layer list when the multiline text option is checked,
 * and sets up the feature source control. The two radio buttons switch the target, retarget the
 * access label and decide what enables OK. OK runs the chosen conversion on the selected source
 * layer, optionally limited to labels within the view, shows any error, and closes with
 * DialogResult true even after an error.
 */
using System.Windows;
using System.Windows.Controls;
using System.Collections.Generic;

using System;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Shared.WPFControls;
using Autodesk.Gis.Map.Platform.Internal;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Windows.Input;
using Autodesk.AutoCAD.Colors;
using OSGeo.MapGuide;
using System.Linq;
using Autodesk.Gis.Map.Platform.Utils;

namespace Autodesk.Gis.Map.TextEdit.UI
{    
    /// <summary>
    /// Interaction logic for ConvertLabelsDialog.xaml
    /// </summary>
    public partial class ConvertLabelsDialog : Window
    {
        bool _isLoaded = false;
        private Dictionary<string, string> _resourceId2Name = new Dictionary<string, string>();
        /// <summary>
        /// Text of the combo entry that means "create a new layer". It stays empty if the resource
        /// is missing.
        /// </summary>
        private string _newQuadatorLayer = string.Empty;
        /// <summary>
        /// Set to the source name plus _Text while the annotation target is active.
        /// </summary>
        private string _targetFeatureClass = string.Empty;
        private string _dataStoreReadOnlyMessage = string.Empty;
        private string _error = string.Empty;
        private string _mtext = string.Empty;

        public ConvertLabelsDialog()
        {
            InitializeComponent();
        }

        private void ConvertLabelsDialog_Loaded(object sender, RoutedEventArgs e)
        {
            // This must be set before loadQuadatorLayers, which returns early while it is false. The
            // checked radio button raises Checked during InitializeComponent, before the dialog
            // has loaded.
            _isLoaded = true;
            // NewQuadatorLayer is optional. The other resources use FindResource, which throws if the
            // key is missing.
            if (null != this.TryFindResource("NewQuadatorLayer"))
                _newQuadatorLayer = (string)this.FindResource("NewQuadatorLayer");
            _dataStoreReadOnlyMessage = (string)this.FindResource("DataStoreReadOnlyMessage");
            _error = (string)this.FindResource("Error");
            _mtext = (string)this.FindResource("MText");

            // Loads the source layers first, because loadQuadatorLayers enables OK only when the
            // source list has items.
            loadSourceLayers();
            if( mtextRadioButton.IsChecked.Value )
                loadQuadatorLayers();
            featureSourceControl.DesiredFeatureSourceInfo = DesiredFSInfo.Shp;
            featureSourceControl.FilterProviders = new List<string>()
            {
                FeatureServiceExtensions.SHPProvider,
                FeatureServiceExtensions.PostgreSQLProvider
            };
            featureSourceControl.LoadFeatureSources();
            // OK tracks the feature source choice only after this subscription. In multiline text
            // mode, loadQuadatorLayers drives OK instead.
            featureSourceControl.SelectionChanged += (s, a) => enableOKButton();
        }

        /// <summary>
        /// Used in annotation mode, where OK needs a chosen feature source.
        /// </summary>
        private void enableOKButton()
        {
            OKButton.IsEnabled = null != featureSourceControl.SelectedFeatureSource;
        }

        /// <summary>
        /// Lists only layers of the current map that have labels defined and selects the first.
        /// With none, OK is disabled and loadQuadatorLayers leaves it that way.
        /// </summary>
        private void loadSourceLayers()
        {
            AcMapMap acMapMap = AcMapMap.GetCurrentMap();
            MgLayerCollection mgLayers = acMapMap.GetLayers();

            foreach (var layer in mgLayers)
            {
                AcMapLayer acLayer = layer as AcMapLayer;
                if( acLayer.AreLabelsDefined() )
                    sourceComboBox.Items.Add(acLayer.Name);
            }

            if (sourceComboBox.Items.Count > 0)
                sourceComboBox.SelectedIndex = 0;
            else
                OKButton.IsEnabled = false;
        }

        private void loadQuadatorLayers()
        {
            if (!_isLoaded)
                return;

            this.targetLabel.Target = targetQuadatorLayerComboBox;
            if (sourceComboBox.Items.Count > 0)
                OKButton.IsEnabled = true;
            // The target list is filled only once, so switching back to multiline text does not
            // add the entries a second time.
            if (this.targetQuadatorLayerComboBox.Items.Count > 0)
                return;
            Utils.LoadLayers(this.targetQuadatorLayerComboBox, _newQuadatorLayer);
        }

        private void OnHelp(object sender, ExecutedRoutedEventArgs args)
        {
            Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(null, "convert_labels_to_annotation_dialog_box");
        }

        private void mtextRadioButton_Checked(object sender, RoutedEventArgs e)
        {
            loadQuadatorLayers();
        }

        /// <summary>
        /// Returns early with no source layer selected, leaving the feature source control and OK
        /// as they were.
        /// </summary>
        private void annotationRadioButton_Checked(object sender, RoutedEventArgs e)
        {
            var acMapLayer = getPlatformLayer();
            if (null == acMapLayer)
                return;
            // Stays empty when the spatial context yields no record.
            string coordSysWKT = string.Empty;
            try
            {
                var reader = acMapLayer.GetSpatialContext();
                try
                {
                    if (reader.ReadNext())
                        coordSysWKT = reader.CoordinateSystemWkt;
                }
                finally
                {
                    reader.Close();
                }
            }
            catch(Exception)
            {
                // Any failure while reading the layer's spatial context falls back to the map's
                // own coordinate system.
                coordSysWKT = AcMapMap.GetCurrentMap().MapSRS;
            }           
            _targetFeatureClass = getTargetFeatureClassName();            
            featureSourceControl.FeatureClassName = _targetFeatureClass;
            featureSourceControl.CoordSysWKT = coordSysWKT;
            this.targetLabel.Target = featureSourceControl.KeyboardShortcutElement;
            enableOKButton();
        }

        /// <summary>
        /// The within-view scope is read once and passed to whichever conversion runs. Any
        /// exception is reported in an error dialog instead of leaving the dialog open.
        /// </summary>
        private void OKButton_Click(object sender, RoutedEventArgs e)
        {
            var doLabelsWithinView = this.selectionScopeWithinView.IsChecked.Value;
            try
            {
                if (mtextRadioButton.IsChecked.Value)
                {
                    AcMapLayer acMapLayer = getPlatformLayer();
                    string layer = targetQuadatorLayerComboBox.SelectedItem.ToString();
                    // The entry equal to the NewQuadatorLayer resource means create a layer named
                    // after the source layer plus the MText resource string.
                    if (layer == _newQuadatorLayer)
                        layer = Utils.CreateNewQuadatorLayer(acMapLayer.Name + _mtext);
                    Mouse.OverrideCursor = Cursors.Wait;
                    try
                    {
                        acMapLayer.CreateMTextForLabels(layer, doLabelsWithinView);
                    }
                    finally
                    {
                        Mouse.OverrideCursor = null;
                    }
                }
                else
                {
                    var targetFS = featureSourceControl.SelectedFeatureSource;
                    // _targetFeatureClass goes by ref and the callback reads the field, so any
                    // name the helper sets is the one the conversion uses. The second callback
                    // shows the read-only data store message.
                    Utils.CreateAnnotationLayer(targetFS, ref _targetFeatureClass, (targetFeatureSource, selectedSchema) =>
                    {
                        AcMapLayer acMapLayer = getPlatformLayer();
                        acMapLayer.CreateAnnotativeTextForLabels(targetFeatureSource.ToString(), selectedSchema, _targetFeatureClass, doLabelsWithinView);
                    }, 
                    () =>
                    {
                        Utils.ShowErrorDialog(_error, _dataStoreReadOnlyMessage);
                    });
                }
            }
            catch (System.Exception ex)
            {
                Utils.ShowErrorDialog(_error, ex.Message);
            }

            // Reached after a successful conversion and after a shown error alike.
            DialogResult = true;
            Close();
        }

        private AcMapLayer getPlatformLayer()
        {
            if (null == sourceComboBox.SelectedItem)
                return null;
            string sourceLayer = sourceComboBox.SelectedItem.ToString();
            var map = AcMapMap.GetCurrentMap();
            // First throws if the map no longer has a layer of that name.
            var acMapLayer = map.GetLayers().Where(p => p.Name == sourceLayer).First() as AcMapLayer;
            return acMapLayer;
        }

        /// <summary>
        /// Only the annotation target depends on the source name; the multiline text targets do
        /// not.
        /// </summary>
        private void sourceComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (mtextRadioButton.IsChecked.Value)
                return;
            _targetFeatureClass = getTargetFeatureClassName();
            featureSourceControl.FeatureClassName = _targetFeatureClass;
        }

        /// <summary>
        /// Roads gives Roads_Text. With no selection, the null name yields just _Text.
        /// </summary>
        private string getTargetFeatureClassName()
        {
            var sourceLayer = sourceComboBox.SelectedItem as string;

            return sourceLayer + @"_Text";
        }
    }
}
