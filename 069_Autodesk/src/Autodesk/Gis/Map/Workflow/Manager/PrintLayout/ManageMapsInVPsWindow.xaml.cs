using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;
using System.Workflow.ComponentModel;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Gis.Map.Platform;

using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Activities;

namespace Autodesk.Gis.Map.Workflow.Manager.PrintLayout
{
    /// <summary>
    /// Interaction logic for ManageMapsInVPsWindow.xaml
    /// </summary>
    public partial class ManageMapsInVPsWindow : Window
    {        
        /// <summary>
        /// The workflow file that need to be returned
        /// </summary>
        private String workflowFile = String.Empty;
        /// <summary>
        /// Holds the path of the serialized workflow written by the OK handler; it stays empty if
        /// the dialog was cancelled, so callers should check DialogResult first.
        /// </summary>
        public String FinalWorkflow
        {
            get { return workflowFile; }
        }

        private Activity mainActivity;
        private List<String> hiddenLayers;

        /// <summary>
        /// The default constructor
        /// </summary>
        public ManageMapsInVPsWindow()
        {
            InitializeComponent();

            // set default values
            createViewport.IsChecked = true;
            
            // inititalize the mapguide maps
            Database currentDatabase = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase;            
            // The map service is bound to the working database, so the map list reflects whichever
            // drawing is active when the dialog opens.
            AcMapMapManagementService acMapMapService =AcMapMapManagementService.GetInstance(currentDatabase);
            hiddenLayers = new List<string>();

            // populate map list
            mapsList.ItemsSource = acMapMapService.GetMaps().Select(map => map.Name).ToList();            
            // If the drawing has no maps, index 0 selects nothing and SelectionChanged does not
            // fire, so no thumbnail or layers are shown.
            mapsList.SelectedIndex = 0; // select the first map
            mapsList.Focus();
        }

        #region UI event
        /// <summary>
        /// When the "CreateViewport" options is checked
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void createViewportChecked(object sender, RoutedEventArgs e)
        {
            ActionHeader.Header = "Choose a shape for the viewport:";
            viewportShape.Visibility = System.Windows.Visibility.Visible;
            
            // unchosen options
            associatePanel.Visibility = System.Windows.Visibility.Collapsed;
        }

        /// <summary>
        /// When the "AssociateMap" options is checked
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void associateMapChecked(object sender, RoutedEventArgs e)
        {
            ActionHeader.Header = "Choose whether to detach or attach the map:";
            viewportShape.Visibility = System.Windows.Visibility.Collapsed;            
            associatePanel.Visibility = System.Windows.Visibility.Visible;
            // Checking attach here resets any earlier detach choice each time this option is
            // picked again.
            attachMap.IsChecked = true; // the default is the attach map            
        }

        /// <summary>
        /// When the Ok button is clicked
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void okButton_Click(object sender, RoutedEventArgs e)
        {
            // SelectedItem is null when the drawing has no maps, so nothing is done in that case.
            if (mapsList.SelectedItem == null)
                return;
            String mapName = mapsList.SelectedItem.ToString();
            if (associateMap.IsChecked == true)
            {
                AttachMap attachActivity = new AttachMap();
                attachActivity.Attach = attachMap.IsChecked.Value;
                attachActivity.PromptToSelectViewport = true; // prompt the user to select the viewport to associate the map
                attachActivity.MapName = mapName;
                // The activity's own HiddenLayers list is captured so the loop below fills it in
                // place; it must be taken before Clear and Add run.
                hiddenLayers = attachActivity.HiddenLayers;                                       
                mainActivity = attachActivity;
            }
            else
            {
                // Add CreateViewport
                CreateViewport viewportActivity = new CreateViewport();
                // The combo items hold ComboBoxItem, not ListBoxItem, so this cast gives null; and
                // the parse relies on the item text matching a ViewportShape member name.
                String viewportShapeName = (viewportShape.SelectedItem as ListBoxItem).Content.ToString();
                viewportActivity.Shape = (CreateViewport.ViewportShape)Enum.Parse(typeof(CreateViewport.ViewportShape), viewportShapeName);
                viewportActivity.MapName = mapName;
                hiddenLayers = viewportActivity.HiddenLayers;                
                mainActivity = viewportActivity;                
            }

            // update the hiddent layers
            hiddenLayers.Clear();
            foreach (DMElement layer in layers.Items)
            {
                // The Visible flag is bound to the "Layers to hide" check boxes, so a checked box
                // means the layer goes into the hidden list.
                if (layer.Visible // visible layer
                    )
                {
                    hiddenLayers.Add(layer.Name);
                }
            }
            
            // create new sequential workflow wrapper
            MapSequentialWorkflow mainWorkflow = new MapSequentialWorkflow();
            mainWorkflow.Name="ManageMapWorkflow";
            mainWorkflow.Activities.Add(mainActivity);

            // serialize the workflow and pass to AutoCAD part
            String tempFile = Path.GetTempFileName();
            File.Delete(tempFile);
            workflowFile = tempFile + ".xoml";
            if( File.Exists(workflowFile))
            {
                File.Delete(workflowFile);
            }
            // The activity tree must be complete before serializing, because the markup records
            // only what has been added to mainWorkflow so far.
            FilerUtil.SerializeToMarkup(mainWorkflow, workflowFile, true);
            
            DialogResult = true;
            this.Close();
        }

        /// <summary>
        /// When the cancel button is clicked
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cancelButton_Click(object sender, RoutedEventArgs e)
        {
            DialogResult = false;
        }

        /// <summary>
        /// When the items of map list is selected
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void mapsList_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // This handler also runs when the selection is cleared, so SelectedItem can be null
            // here.
            String mapName = (sender as ListBox).SelectedItem.ToString();
            
            if (string.IsNullOrEmpty(mapName))
                return;
            
            BitmapImage imageSource = null;

            // get the thumbnail
            DMMapManager mapManager = DMMapManager.Instance;
            imageSource = mapManager.GetThumbnailForMap(mapName);

            // If no thumbnail is available, the previous map's image stays on screen.
            if (imageSource != null)
            {
                mapThumbnail.Source = imageSource;
            }

            // get layer IDs
            Database currentDatabase = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase;
            AcMapMapManagementService acMapMapService =AcMapMapManagementService.GetInstance(currentDatabase);
            AcMapMapCollection maps= acMapMapService.GetMaps();
            // populate the layer ids
            if (maps.Contains(mapName))
            {
                var map = maps.GetItem(mapName);
                // Every layer starts unchecked, so reselecting a map discards the hide choices
                // made for it before.
                layers.ItemsSource = map.GetLayers().Select(layer => new DMElement { Name = layer.Name, Visible = false }).ToList();
            }                        
        }
        #endregion
    }
}
