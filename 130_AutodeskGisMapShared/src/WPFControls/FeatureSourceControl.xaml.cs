using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.Map.Platform.Internal;
using System.Windows.Markup;
using Autodesk.Gis.Map.Shared.Properties;
using System.Windows.Media.Media3D;
using System.Linq;
using OSGeo.MapGuide;
using SaveFileDialog = Autodesk.AutoCAD.Windows.SaveFileDialog;

namespace Autodesk.Gis.Map.Shared.WPFControls
{
    /// <summary>
    /// Interaction logic for FeatureSourceControl.xaml.
    /// </summary>
    public partial class FeatureSourceControl : UserControl
    {
        #region Dependency Properties

        /// <summary>
        /// Identifies the SelectionChanged routed event.
        /// </summary>
        public static readonly RoutedEvent SelectionChangedEvent =
            EventManager.RegisterRoutedEvent(
                "SelectionChanged",
                RoutingStrategy.Bubble,
                typeof(RoutedEventHandler),
                typeof(FeatureSourceControl));

        /// <summary>
        /// Occurs after the feature source or schema is selected.
        /// </summary>
        public event RoutedEventHandler SelectionChanged
        {
            add { AddHandler(SelectionChangedEvent, value); }
            remove { RemoveHandler(SelectionChangedEvent, value); }
        }

        /// <summary>
        /// Identifies the FeatureSourceComboBoxWidth dependency property.
        /// </summary>
        public static readonly DependencyProperty FeatureSourceComboBoxWidthProperty =
            DependencyProperty.Register(
                "FeatureSourceComboBoxWidth",
                typeof(double),
                typeof(FeatureSourceControl),
                new UIPropertyMetadata(40d));

        /// <summary>
        /// Gets or sets a value that indicates the width of the combo box. This is a dependency property.
        /// </summary>
        public double FeatureSourceComboBoxWidth
        {
            get { return (double) GetValue(FeatureSourceComboBoxWidthProperty); }
            set { SetValue(FeatureSourceComboBoxWidthProperty, value); }
        }

        /// <summary>
        /// Identifies the IsNewFileEnabled dependency property.
        /// </summary>
        public static readonly DependencyProperty IsNewFileEnabledProperty =
            DependencyProperty.Register(
                "IsNewFileEnabled",
                typeof(bool),
                typeof(FeatureSourceControl),
                new UIPropertyMetadata(false));

        #endregion

        #region Private Members

        /// <summary>
        /// This stays null until LoadFeatureSources runs. The handlers that use it assume that
        /// method has already been called.
        /// </summary>
        private FeatureSourceModelViewModel _featureSourceModelViewModel;
        /// <summary>
        /// Nothing in this class reads or writes this field.
        /// </summary>
        private Dictionary<string, string> _resourceId2Name = new Dictionary<string, string>();
        private Style _featureSourceImageStyle;
        private Style _featureSchemaImageStyle;
        private string _tooltipFmt = string.Empty;
        private bool _isLoaded;
        private string _coordSysWKT = string.Empty;
        private string _featureClassName = string.Empty;
        private string _defaultFeatureSchemaName = string.Empty;
        private List<string> _filterProviders = new List<string>();
        private FeatureSchemaViewModel _selectedViewModel;
        private FeatureSource _selectedFeatureSource;
        private MgFeatureSchema _featureSchema;
        private MgFeatureSchema _seededFeatureSchema;
        private DesiredFSInfo _desiredFeatureSourceInfo = DesiredFSInfo.FeatureClass;

        #endregion

        #region Public Members

        /// <summary>
        /// Gets a reference to a UIElement to use for setting focus to this feature source control.
        /// </summary>
        public UIElement KeyboardShortcutElement
        {
            get { return (UIElement)(featureSourceComboBox); }
        }

        /// <summary>
        /// Gets a reference to the currently selected feature source.
        /// </summary>
        public FeatureSource SelectedFeatureSource
        {
            get { return _selectedFeatureSource; }
            private set { _selectedFeatureSource = value; }
        }

        /// <summary>
        /// Gets a value that indicates if the new file button is enabled or visible.
        /// </summary>
        public bool IsNewFileEnabled
        {
            get { return (bool) GetValue(IsNewFileEnabledProperty); }
            set { SetValue(IsNewFileEnabledProperty, value); }
        }

        /// <summary>
        /// Gets or sets a string containing the well-known text format of the coordinate system.
        /// </summary>
        public string CoordSysWKT
        {
            get { return _coordSysWKT; }
            set { _coordSysWKT = value; }
        }

        /// <summary>
        /// Gets or sets a reference to the feature schema of feature source that is to be created.
        /// </summary>
        public MgFeatureSchema FeatureSchema
        {
            get { return _featureSchema; }
            set { _featureSchema = value; }
        }

        /// <summary>
        /// Gets or sets a string containing the name of the feature class of feature source that is to be created.
        /// </summary>
        public string FeatureClassName
        {
            get { return _featureClassName; }
            set { _featureClassName = value; }
        }

        /// <summary>
        /// Gets or sets a string containing the default feature schema name.
        /// </summary>
        public string DefaultFeatureSchemaName
        {
            get { return _defaultFeatureSchemaName; }
            set { _defaultFeatureSchemaName = value; }
        }

        /// <summary>
        /// Gets or sets a list of providers that indicate which feature source types to be filtered.
        /// </summary>
        public List<string> FilterProviders
        {
            get { return _filterProviders; }
            set { _filterProviders = value; }
        }

        /// <summary>
        /// Gets or sets a value that indicates if feature source contains feature classes, non-feature classes or all.
        /// </summary>
        public DesiredFSInfo DesiredFeatureSourceInfo
        {
            get { return _desiredFeatureSourceInfo; }
            set { _desiredFeatureSourceInfo = value; }
        }

        #endregion

        /// <summary>
        /// Initializes a new instance of the FeatureSourceControl class.
        /// </summary>
        public FeatureSourceControl()
        {
            InitializeComponent();

            // get the resources.
            _featureSourceImageStyle = FindResource("featureSourceImageStyle") as Style;
            _featureSchemaImageStyle = FindResource("featureSchemaImageStyle") as Style;
            _tooltipFmt = FindResource("selectedFSToolTipFormat") as string;

            // This is always true in the constructor. It seeds a default schema so
            // newFileButton_Click can create a data store even if the caller never sets one.
            if (FeatureSchema == null)
            {
                FeatureSchema = new MgFeatureSchema();
                FeatureSchema.Name = "Annotation";
                FeatureSchema.Description = "Default feature schema";
                _seededFeatureSchema = FeatureSchema;
            }
        }

        /// <summary>
        /// Handles the Loaded event of the FeatureSourceControl control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The RoutedEventArgs instance containing the event data.</param>
        private void featureSourceControl_Loaded(object sender, RoutedEventArgs e)
        {
            _isLoaded = true;
            // The focus handler is attached on every Loaded event and removed on Unloaded, so it
            // does not pile up when the control is reloaded.
            treeView.Loaded += new RoutedEventHandler(treeView_Loaded);
        }

        /// <summary>
        /// Handles the Unloaded event of the FeatureSourceControl control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The RoutedEventArgs instance containing the event data.</param>
        private void featureSourceControl_Unloaded(object sender, RoutedEventArgs e)
        {
            treeView.Loaded -= new RoutedEventHandler(treeView_Loaded);
        }

        /// <summary>
        /// Called to load feature sources according to filters that are specified.
        /// </summary>
        public void LoadFeatureSources()
        {
            // If the resource is missing, _featureSourceModelViewModel stays null and the next
            // line throws.
            if (TryFindResource("featureSourceModelViewModel") != null)
            {
                _featureSourceModelViewModel = (FeatureSourceModelViewModel)FindResource("featureSourceModelViewModel");
                _featureSourceModelViewModel.DesiredFeatureSourceInfo = _desiredFeatureSourceInfo;
                _featureSourceModelViewModel.FilterProviders = _filterProviders;
                _featureSourceModelViewModel.Load();
            }

            // Binding happens after Load, so the tree shows the filtered sources.
            treeView.ItemsSource = _featureSourceModelViewModel.FeatureSourceViewModels;

            // even though this is select first, nothing becomes the selected item
            // but an highlight is seen on the FeatureSource
            if (treeView.Items.Count > 0)
            {
                FeatureSourceViewModel fsoVM = treeView.Items[0] as FeatureSourceViewModel;
                // Only the first source's first schema is considered. A source with no schemas
                // selects nothing, because SelectItem ignores null.
                SelectFirstSchema(fsoVM);
            }
        }

        /// <summary>
        /// Handles the Loaded event of the treeView control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The RoutedEventArgs instance containing the event data.</param>
        private void treeView_Loaded(object sender, RoutedEventArgs e)
        {
            treeView.Focus();
        }

        /// <summary>
        /// Called to reflect custom tooltip changes for the given feature source and feature schema.
        /// </summary>
        private void SelectItem(FeatureSourceViewModel featureSourceVM, FeatureSchemaViewModel featureSchemaVM)
        {
            if (featureSourceVM == null || featureSchemaVM == null)
                return;

            // Setting IsSelected through the TwoWay binding also selects the item in the tree, and
            // that raises treeViewItem_Selected again.
            featureSchemaVM.IsSelected = true;
            _selectedViewModel = featureSchemaVM;

            // feature source image
            TextBlock fsoTextBlock = new TextBlock();
            fsoTextBlock.Text = featureSourceVM.Name;
            fsoTextBlock.VerticalAlignment = VerticalAlignment.Center;

            Image fsoImage = new Image();
            fsoImage.Style = _featureSourceImageStyle;

            // feature schema image
            TextBlock schemaTextBlock = new TextBlock();
            schemaTextBlock.Text = featureSchemaVM.Name;
            schemaTextBlock.VerticalAlignment = VerticalAlignment.Center;

            Image schemaImage = new Image();
            schemaImage.Style = _featureSchemaImageStyle;

            // create a stack to accumulate our child elements
            DockPanel panel = new DockPanel();
            panel.Children.Add(fsoImage);
            panel.Children.Add(fsoTextBlock);
            panel.Children.Add(schemaImage);
            panel.Children.Add(schemaTextBlock);

            // ok, at last we display out text and image
            selectedItem.Content = panel;
            selectedItem.IsSelected = true;

            featureSourceComboBox.ToolTip = string.Format(_tooltipFmt, featureSourceVM.Name, featureSchemaVM.Name);

            // A new object is built on each selection and holds only the chosen schema name, not
            // the full schema list.
            SelectedFeatureSource = new FeatureSource()
            {
                Name = featureSourceVM.Name,
                Provider = featureSourceVM.Provider,
                ResourceId = featureSourceVM.ResourceId,
                Schemas = new List<FeatureSchema>() { new FeatureSchema() { Name = featureSchemaVM.Name } }
            };

            // now raise the selected event
            RaiseEvent(new RoutedEventArgs(FeatureSourceControl.SelectionChangedEvent, this));
        }

        /// <summary>
        /// Called to find the parent view model.
        /// </summary>
        /// <param name="featureSchemaVM">Reference to the featureschemaviewmodel.</param>
        /// <returns>Reference to the parent viewmodel.</returns>
        private FeatureSourceViewModel findParent(FeatureSchemaViewModel featureSchemaVM)
        {
            FeatureSourceViewModel parent = null;

            foreach (FeatureSourceViewModel fsoVM in _featureSourceModelViewModel.FeatureSourceViewModels)
            {
                if (fsoVM.ContainedViewModels.Contains(featureSchemaVM))
                {
                    parent = fsoVM;
                    break;
                }
            }

            return parent;
        }

        /// <summary>
        /// Called to select the first schema from a feature source.
        /// </summary>
        /// <param name="fsoVM">Reference to the feature source viewmodel.</param>
        private void SelectFirstSchema(FeatureSourceViewModel fsoVM)
        {
            FeatureSchemaViewModel schemaVM = null;

            if (fsoVM != null && fsoVM.ContainedViewModels.Count > 0)
            {
                schemaVM = fsoVM.ContainedViewModels[0];
            }

            SelectItem(fsoVM, schemaVM);
        }

        /// <summary>
        /// Handle the combo box opened event.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The RoutedEventArgs instance containing the event data.</param>
        private void featureSourceComboBox_DropDownOpened(object sender, EventArgs e)
        {
            // If the tree highlight sits on a source node rather than a schema, the previous
            // schema is selected again so the highlight and the displayed choice agree.
            if (treeView.SelectedItem is FeatureSourceViewModel &&
                _selectedViewModel != null)
            {
                SelectItem(findParent(_selectedViewModel), _selectedViewModel);
            }
        }

        /// <summary>
        /// Handle the treeView item selected event.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The RoutedEventArgs instance containing the event data.</param>
        private void treeViewItem_Selected(object sender, RoutedEventArgs e)
        {
            try
            {
                // Picking a source node is swallowed. Only schema nodes change the selection.
                FeatureSchemaViewModel schemaVM = treeView.SelectedItem as FeatureSchemaViewModel;
                if (schemaVM == null)
                {
                    e.Handled = true;
                    return;
                }

                FeatureSourceViewModel fsoVM = findParent(schemaVM);

                if (fsoVM != null && schemaVM != null)
                {
                    SelectItem(fsoVM, schemaVM);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }

            // Marking the event handled stops the Selected event from bubbling to the ComboBoxItem
            // host.
            e.Handled = true;
        }

        /// <summary>
        /// Handles the Click event of the newFileButton control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The RoutedEventArgs instance containing the event data.</param>
        private void newFileButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                string fileTitle = (string)FindResource("FileSaveTitle");
                string fileName = (string)FindResource("DefaultFileSaveName");

                SaveFileDialog saveDlg = new SaveFileDialog(
                    fileTitle,
                    fileName,
                    "sqlite;sdf",
                    this.ToString(),
                    SaveFileDialog.SaveFileDialogFlags.PromptOverwrite);

                bool? result = saveDlg.ShowModal();
                // A null result or a false result both mean the dialog was cancelled.
                if (!result.HasValue || !result.HasValue || !result.Value)
                    return;

                string destFileName = saveDlg.Filename;
                string resId = "Library://" + FeatureClassName + ".FeatureSource";
                // The generated id is used only when the file does not already belong to a known
                // feature source.
                resId = Util.GenerateUniqueResId(resId); // start with default res id, check and return  unique one
                MgResourceIdentifier resIdentifier = new MgResourceIdentifier(resId);

                // check if file with same name already exists

                bool bResourceExists = false;
                // in this loop, check whether a feature source with given filename and provider type exists
                // if it exists, set the return value to the ToString of its resource id and break
                foreach (FeatureSource source in _featureSourceModelViewModel.FeatureSourceModel.FeatureSources)
                {
                    // if sqlite or sdf, check filename only (there is a chance that user may have item < file name >.FeatureSource already,
                    // which will have a different resource id

                    // 2.1 check if given file name matches
                    string fullFileName = Util.FeatureService.GetFileName(Util.ResourceService, source.ResourceId);

                    // This is a case-insensitive path compare, so the same file given with
                    // different casing counts as the same file.
                    if (string.Equals(fullFileName, destFileName, StringComparison.OrdinalIgnoreCase))
                    {
                        resId = source.ResourceId;
                        bResourceExists = true;
                        break;
                    }
                }

                // in case no feature source uses the file, delete the file and create the new one
                // the reason we do this is because FeatureService::CreateFeatureSource doesn't overwrite an 
                // existing file with same name, even if you specify bOverwrite = true.
                try
                {
                    // A failure to delete stops creation, and the exception reaches the outer
                    // handler.
                    if (!bResourceExists && System.IO.File.Exists(destFileName))
                    {
                        System.IO.File.Delete(destFileName);
                    }
                }
                catch (System.IO.IOException)
                { throw; }

                // A configured default schema name replaces the constructor's seeded schema, and a
                // null schema always falls back to it.
                if (FeatureSchema == null ||
                    (object.ReferenceEquals(FeatureSchema, _seededFeatureSchema) && !string.IsNullOrEmpty(DefaultFeatureSchemaName)))
                {
                    FeatureSchema = new MgFeatureSchema()
                    {
                        Name = DefaultFeatureSchemaName
                    };
                }

                FeatureSourceViewModel fsoVM = null;

                // An existing source with the same file is reused as it is. Its schema is not
                // replaced with FeatureSchema.
                if (bResourceExists == false)
                {
                    Util.FeatureService.CreateDataStoreAndApplySchema(destFileName, resIdentifier, CoordSysWKT, FeatureSchema);
                    Util.FeatureService.TestConnection(resIdentifier);
                    fsoVM = _featureSourceModelViewModel.Load(resIdentifier.ToString());
                }
                else
                {
                    fsoVM = _featureSourceModelViewModel.GetFeatureSourceViewModel(resId);
                }

                SelectFirstSchema(fsoVM);
            }
            catch (System.Exception newEx)
            {
                // All failures, including creation and connection tests, are only shown to the
                // user. The selection stays unchanged.
                MessageBox.Show(newEx.Message);
            }
        }

        /// <summary>
        /// Called when the selection in the feature source combo box changes.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The SelectionChangedEventArgs instance containing the event data.</param>
        private void featureSourceComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // This keeps the hidden display item selected, so picking the tree host item never
            // replaces what the combo box shows.
            selectedItem.IsSelected = true;
        }
    }
}
