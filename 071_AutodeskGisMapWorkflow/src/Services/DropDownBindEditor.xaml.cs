/*
 * A WPF editor for one bindable activity property. The value can be typed into an editable combo
 * box, picked from a bind tree, or chosen with a file dialog. Each path stores the value in
 * propValue, mirrors it into cbSelectedItem.Tag (which PropertyValue returns), shows display text
 * in cbSelectedItem.Content, and raises OnPropertyValueChanged. The constructor must run
 * Initialize before the text-change listener is attached, and inLoad stops tree selections made
 * during Initialize from being treated as user choices.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Workflow.ComponentModel;
using System.Reflection;
using System.Drawing.Design;
using System.IO;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Services
{
    /// <summary>
    /// Interaction logic for DropDownBindEditor.xaml
    /// </summary>
    public partial class DropDownBindEditor : System.Windows.Controls.UserControl
    {
        #region Member Variables

        /// <summary>
        /// These three fields are filled only when a non-binding value is picked from the tree;
        /// GetFeatureClass splits that value into them.
        /// </summary>
        protected string featureSource;
        protected string schema;
        protected string featureClass;

        /// <summary>
        /// Member variable for last control property value
        /// </summary>
        private object propValue = null;

        /// <summary>
        /// Member variable for control PropertyInfo;
        /// </summary>
        private PropertyInfo propInfo;

        /// <summary>
        /// Member variable for Parent Activity
        /// </summary>
        private MapSequence parentActivity;

        /// <summary>
        /// True only while Initialize runs; treeView_nodeSelected returns early while it is set.
        /// </summary>
        private bool inLoad = false;

        /// <summary>
        /// Event for property value change
        /// </summary>
        public event PropertyValueChangeHandler OnPropertyValueChanged;

        /// <summary>
        /// Listens to ComboBox.TextProperty so that typing into the editable combo box reaches
        /// cb_OnTextChanged, which a selection event alone would not do.
        /// </summary>
        private DependencyPropertyDescriptor EditableTextChangedDescriptor =
            DependencyPropertyDescriptor.FromProperty(
            ComboBox.TextProperty,
            typeof(ComboBox));

        Panel parentPanel = null;

        #endregion

        #region Constructors

        /// <summary>
        /// Same as the four-argument constructor with assignValue true, so the combo box starts
        /// with the property's current value.
        /// </summary>
        public DropDownBindEditor(PropertyInfo propInfo, MapSequence parentActivity, Panel parentPanel)
            : this(propInfo, parentActivity, parentPanel, true)
        {
        }
        public DropDownBindEditor(PropertyInfo propInfo, MapSequence parentActivity, Panel parentPanel, bool assignValue)
        {
            try
            {
                // The control adds itself to parentPanel before Initialize runs, so the bind tree
                // is initialized on a control that already has a parent.
                InitializeComponent();

                this.propInfo = propInfo;
                this.parentActivity = parentActivity;
                this.parentPanel = parentPanel;


                if (parentPanel != null)
                {
                    parentPanel.Children.Add(this);
                }

                // The text listener is attached only after Initialize, so the value loaded there
                // raises no OnPropertyValueChanged.
                Initialize(assignValue);

                EditableTextChangedDescriptor.AddValueChanged(cb, cb_OnTextChanged);
                this.Loaded += (s, args) =>
                {
                    // Removing before adding keeps exactly one handler when the control is loaded
                    // again after being unloaded.
                    EditableTextChangedDescriptor.RemoveValueChanged(cb, cb_OnTextChanged);
                    EditableTextChangedDescriptor.AddValueChanged(cb, cb_OnTextChanged);
                };
                // Detaching on unload stops the descriptor's handler list from holding the control
                // after it leaves the visual tree.
                this.Unloaded += (s, args) => EditableTextChangedDescriptor.RemoveValueChanged(cb, cb_OnTextChanged);

            }
            catch (Exception ex)
            {
                // Any failure during setup is only shown in a message box, so the control can be
                // left partly initialized.
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }

        }


        #endregion

        #region Properties

        public System.Windows.UIElement KeyboardShortcutTarget
        {
            get { return this.cb; }
        }

        /// <summary>
        /// Get Property's value
        /// </summary>
        public object PropertyValue
        {
            // Returns the Tag, not propValue. The two differ only where a path sets one without
            // the other, such as DefaultTextPropertyValue, which changes Content but not Tag.
            get { return cbSelectedItem.Tag; }
        }

        /// <summary>
        /// Used by browseBtn_Click unless Initialize finds a FileUIEditorParametersAttribute on the
        /// property, which then replaces it.
        /// </summary>
        FileUIEditorParametersAttribute settings = new FileUIEditorParametersAttribute("AllFile", "Open", false);
        /// <summary>
        /// Get/Set the custom user interface editor used to display and set
        /// a file that will be associated with the activity property.
        /// </summary>
        public FileUIEditorParametersAttribute CustomerFileUIEditorParametersAttribute
        {
            get { return settings; }
            set { settings = value; }
        }

        /// <summary>
        /// Get/Set Parent Activity
        /// </summary>
        public MapSequence ParentActivity
        {
            get { return parentActivity; }
            set { parentActivity = value; }
        }

        /// <summary>
        /// Sets only the displayed text; the event still reports that text as the new value even
        /// though PropertyValue keeps the old Tag.
        /// </summary>
        public string DefaultTextPropertyValue
        {
            set
            {
                this.cbSelectedItem.Content = value;
                this.cbSelectedItem.IsSelected = true;
                if (OnPropertyValueChanged != null)
                    OnPropertyValueChanged(this, new PropertyEventArgs(propInfo, value));
            }
        }
        #endregion

        #region Methods

        private void Initialize(bool assignValue)
        {
            try
            {
                inLoad = true;
                // With assignValue false, or when the activity's property is null, Tag stays
                // unset, so PropertyValue returns null.
                if (assignValue)
                {
                    propValue = ReflectionUtils.GetPropertyValue(parentActivity, this.propInfo);
                    if (propValue != null)
                    {
                        // Content holds the display text that ReflectionUtils.GetPropertyValue
                        // produces from the value; Tag holds the raw value.
                        this.cbSelectedItem.Content = ReflectionUtils.GetPropertyValue(propValue);
                        this.cbSelectedItem.Tag = propValue;
                        this.cbSelectedItem.IsSelected = true;
                    }
                }


                bindTreeControl.MaxHeight = 200; 
                bindTreeControl.MinHeight = 100;
                bindTreeControl.Selected += new EventHandler(treeView_nodeSelected);
                // Initialize on the tree can raise Selected, which inLoad suppresses.
                bindTreeControl.Initialize(this.parentActivity, this.propInfo, this);
                BindEditorPropertyAttribute bind = ReflectionUtils.GetAttribute<BindEditorPropertyAttribute>(propInfo);
                // Without the attribute, the editable state and browse button visibility stay as
                // the markup defines them.
                if (bind != null)
                {
                    cb.IsEditable = bind.IsEditable;
                    this.browseBtn.Visibility = bind.IsBrowseSupported ? Visibility.Visible : Visibility.Collapsed;
                }

                FileUIEditorParametersAttribute uieditor = ReflectionUtils.GetAttribute<FileUIEditorParametersAttribute>(propInfo);
                if (uieditor != null)
                {
                    settings = uieditor;
                }

            }
            finally { inLoad = false; }
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// Whatever item the user picks, cbSelectedItem is kept as the selected item, since it is
        /// the item that carries the value.
        /// </summary>
        private void cb_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            this.cbSelectedItem.IsSelected = true;
        }

        private void cb_OnTextChanged(object sender, EventArgs e)
        {

            // Empty text clears the value to null; otherwise text that parses as a binding becomes
            // an ActivityBind, and anything else is kept as the raw string. The event fires in
            // every case, including null.
            if (string.IsNullOrEmpty(this.cb.Text))
            {
                propValue = null;
            }
            else
            {
                ActivityBind bind = ReflectionUtils.ParseTextToBinding(this.cb.Text);
                if (bind == null)
                    propValue = cb.Text;
                else
                    propValue = bind;
            }

            cbSelectedItem.Tag = propValue;

            if (OnPropertyValueChanged != null)
                OnPropertyValueChanged(this, new PropertyEventArgs(propInfo, propValue));
        }

        private void treeView_nodeSelected(object sender, EventArgs e)
        {
            // If loading, don't mess with the selection.
            if (this.inLoad) return;

            // A binding is shown through GetPropertyValue. Any other tree value is stored as its
            // string, split into the feature source, schema and class fields, and shown by its
            // display name.
            ActivityBind bind = this.bindTreeControl.PropertyValue as ActivityBind;
            if (bind != null)
            {
                this.propValue = bind;
                this.cbSelectedItem.Content = ReflectionUtils.GetPropertyValue(propValue);
            }
            else
            {
                this.propValue = bindTreeControl.PropertyValue.ToString();

                ReflectionUtils.GetFeatureClass(propValue.ToString(), out featureSource, out schema, out featureClass);
                this.cbSelectedItem.Content = ReflectionUtils.GetPropertyValueDisplayName(propValue);
            }
            this.cbSelectedItem.Tag = propValue;
            this.cbSelectedItem.IsSelected = true;
            if (OnPropertyValueChanged != null)
                OnPropertyValueChanged(this, new PropertyEventArgs(propInfo, propValue));
        }

        private void browseBtn_Click(object sender, RoutedEventArgs e)
        {
            System.Windows.Forms.FileDialog fd = null;
            // A save dialog is used when settings.IsSave is true; otherwise an open dialog that
            // requires the chosen file to exist.
            if (settings.IsSave)
            {
                fd = new System.Windows.Forms.SaveFileDialog();
            }
            else
            {
                fd = new System.Windows.Forms.OpenFileDialog();
                fd.CheckFileExists = true;
            }

            // The current value is preselected only if it names an existing file; a path FileInfo
            // rejects throws, the exception is swallowed, and the dialog opens with no file name.
            if (propValue != null)
            {
                try
                {
                    FileInfo fi = new FileInfo(propValue.ToString());
                    if (fi.Exists)
                    {
                        fd.FileName = propValue.ToString();
                    }
                }
                catch (Exception ) { }
            }

            fd.Filter = settings.Filter;
            fd.Title = settings.Title;
            // Cancelling leaves the value and display untouched. OK stores the chosen path as both
            // Content and Tag, then raises the change event.
            if (System.Windows.Forms.DialogResult.OK == fd.ShowDialog())
            {
                this.propValue = fd.FileName;
                this.cbSelectedItem.Content = fd.FileName;
                this.cbSelectedItem.Tag = propValue;
                this.cbSelectedItem.IsSelected = true;
                if (OnPropertyValueChanged != null)
                    OnPropertyValueChanged(this, new PropertyEventArgs(propInfo, propValue));
            }
        }


        private void cb_PreviewDrop(object sender, DragEventArgs e)
        {
            // Rebuilds the bind tree from the parent activity and property when something is
            // dropped on the combo box; the drop itself is left to the combo box.
            this.bindTreeControl.Initialize(this.parentActivity, this.propInfo, this);
        }
        #endregion

    }
}
