/*
 * Dialog that lets the user pick layers from the active drawing's unlocked, unfrozen layers. The
 * view model is created along with the window, so the layer list is read at construction. Callers
 * may preselect names through SelectedLayers and SelectAll before showing the dialog. Pressing
 * Select stores the list box's selected items and closes with DialogResult true, after which
 * SelectedLayers returns the chosen names.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;


using Autodesk.Gis.Map.ToolUtils;

using AutocadApplication = Autodesk.AutoCAD.ApplicationServices.Application;

namespace Autodesk.Gis.Map.Shared.UI
{
    public partial class SelectLayersWindow : Window
    {
        #region Constructor

        public SelectLayersWindow()
        {
            InitializeComponent();

            Icon = Icons.MapWpfIcon;
        }

        #endregion

        #region Properties

        /// <summary>
        /// The getter and setter do not mirror each other. The getter returns only what Select
        /// stored, which is an empty list before that. The setter marks matching layers as selected
        /// and leaves the others unchanged. The value assigned must not be null.
        /// </summary>
        public IEnumerable<string> SelectedLayers
        {
            get
            {
                return _selectedLayers;
            }
            set
            {
                foreach (var layer in _viewModel.Layers)
                {
                    if (value.Contains(layer.Item))
                        layer.IsSelected = true;
                }
            }
        }

        public bool SelectAll
        {
            set
            {
                // Select or unselect all layers
                if (value)
                    _viewModel.Layers.SelectAll();
                else
                    _viewModel.Layers.UnselectAll();
            }
        }

        #endregion

        #region Private Methods

        private void selectLayersWindow_Loaded(object sender, RoutedEventArgs e)
        {
            // The view model is bound only once the window has loaded, and focus then goes to the
            // list.
            layersListBox.DataContext = _viewModel;

            layersListBox.Focus();
        }

        /// <summary>
        /// Function while help raised 
        /// </summary>       
        private void OnHelp(object sender, RoutedEventArgs args)
        {
            AutocadApplication.InvokeHelp("", "Select_Layer_Dialog_Box");
        }

        private void SelectButton_Click(object sender, RoutedEventArgs e)
        {
            // The query is deferred and reads layersListBox.SelectedItems each time the result is
            // enumerated, not just at this moment.
            _selectedLayers = from SelectionItem<string> selectedItem in layersListBox.SelectedItems
                              select selectedItem.Item;

            DialogResult = true;
            Close();
        }

        private void UnselectAll_Click(object sender, RoutedEventArgs e)
        {
            SelectAll = false;
        }

        private void SelectAll_Click(object sender, RoutedEventArgs e)
        {
            SelectAll = true;
        }
        #endregion

        #region Private Members
        // Holding the final result
        IEnumerable<string> _selectedLayers = new List<string>();

        private SelectLayersViewModel _viewModel = new SelectLayersViewModel();

        #endregion
    }
}
