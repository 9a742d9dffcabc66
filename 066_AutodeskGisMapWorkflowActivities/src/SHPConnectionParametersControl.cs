/*
 * Provides a WPF input panel for choosing a SHP file or folder for the connect activity supplied
 * by the plugin. SetHost must run after construction: it stores the host MapInputEditor and builds
 * the FileName DropDownBindEditor, which the other members read through fileNameEditor. Edits
 * reach the host through RecordPropertyValueChange, both from the editor's change event and from
 * the lost-focus handler. The lost-focus handler checks that the typed path exists and otherwise
 * restores the connect activity's stored FileName. The folder button fills the editor with a
 * chosen directory.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using OSGeo.MapGuide;
using System.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Platform.Interop;
using Autodesk.Gis.Map.Workflow.Services.Utilities;
using System.Collections.Specialized;
using System.Reflection;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Interaction logic for SHPConnectionParametersControl.xaml
    /// </summary>

    partial class SHPConnectionParametersControl : UserControl , IInputEditor
    {
        /// <summary>
        /// Lost-focus validation and recording run only while this is null. The folder button sets
        /// it to null.
        /// </summary>
        ActivityBind fileNameBind;

        /// <summary>
        /// Source of ConnectActivity, whose FileName property this control edits.
        /// </summary>
        IConnectionParametersPlugin plugin;

        /// <summary>
        /// Host window. It stays null until SetHost, and change recording is skipped while it is
        /// null.
        /// </summary>
        MapInputEditor parentWindow;

        /// <summary>
        /// Created in AddBindEditor, which runs from SetHost. Members that dereference it therefore
        /// need SetHost to have run first.
        /// </summary>
        DropDownBindEditor fileNameEditor;

        public DropDownBindEditor FileNameEditor
        {
            get
            {
                return fileNameEditor;
            }
        }

        /// <summary>
        /// Public constructor for the SHP user input control. The 
        /// plugin that provides the connect activity is passed as an argument.
        /// </summary>
        /// <param name="plugin"></param>
        public SHPConnectionParametersControl(SHPConnectionParametersPlugin plugin)
        {
            InitializeComponent();            
            this.plugin = plugin;
        }

        public string SourceFileName
        {
            get
            {
                // Returns an empty string when the editor is missing or has no value, so callers
                // never get null.
                if (this.FileNameEditor != null && fileNameEditor.PropertyValue != null)
                {
                    return fileNameEditor.PropertyValue.ToString();
                }
                return string.Empty;
            }
            set
            {
                // Writes the editor's default text, which requires SetHost to have created the
                // editor.
                fileNameEditor.DefaultTextPropertyValue = value;                                               
            }
        }

        public ActivityBind FileNameBind
        {
            get
            {
                return fileNameBind;
            }
            set
            {
            }
        }

        private void AddBindEditor(PropertyInfo[] properties, string propName, Panel parentPanel, Label nameField)
        {
            // Looks up the named property among the connect activity's properties.
            PropertyInfo property = ActivityHelper.GetPropertyInfo(properties, propName);

            // The editor is tied to that property on the connect activity and placed in the given
            // panel.
            fileNameEditor = new DropDownBindEditor(property, (MapSequence)this.plugin.ConnectActivity, parentPanel, false);
            fileNameEditor.Margin = new Thickness(10, 0, 2, 11);
            // Attaches file picker settings given as string resource keys.
            fileNameEditor.CustomerFileUIEditorParametersAttribute = new FileUIEditorParametersAttribute("SHPFileFilter", "SelectSHPFile", false);
            // Registers the editor with the host under the property, so parentWindow must already
            // be set when this runs.
            parentWindow.PropertyControls[property] = fileNameEditor;
            // Changes made in the editor are forwarded to the host's change record.
            fileNameEditor.OnPropertyValueChanged += new PropertyValueChangeHandler(OnPropertyValueChanged);
            // Points the label's access key at the editor.
            nameField.Target = fileNameEditor.KeyboardShortcutTarget;
            // The match is case-insensitive because of ToUpper, so a provider name containing
            // "shp" or "SHP" qualifies for prefilling the current value.
            if (this.plugin.ConnectActivity.ProviderName.ToUpper().Contains("SHP"))
            {
                object activityBindObj = ReflectionUtils.GetPropertyValue(this.plugin.ConnectActivity, property);
                if (activityBindObj != null)
                {
                    // The value read from the property is passed through ReflectionUtils once more
                    // before it becomes the default text.
                    fileNameEditor.DefaultTextPropertyValue = ReflectionUtils.GetPropertyValue(activityBindObj);
                }
            }
        }

        void OnPropertyValueChanged(object sender, PropertyEventArgs e)
        {
            // Changes are ignored until SetHost has supplied a host.
            if (parentWindow != null)
            {
                parentWindow.RecordPropertyValueChange(e);
            }
        }

        /// <summary>
        /// Folder browse: a confirmed choice fills the editor with the folder path, and Cancel
        /// leaves the editor unchanged.
        /// </summary>
        private void shpFolderClicked(object sender, RoutedEventArgs e)
        {
            System.Windows.Forms.FolderBrowserDialog dlg = new System.Windows.Forms.FolderBrowserDialog();
            dlg.Description = LocalizedStrings.GetString("SelectSHPDirectory");

            if (System.Windows.Forms.DialogResult.OK == dlg.ShowDialog())
            {                                
                fileNameEditor.DefaultTextPropertyValue = dlg.SelectedPath;                
                // Clearing the bind keeps the lost-focus validation active for the chosen folder.
                fileNameBind = null;
            }
        }

        /// <summary>
        /// Called after a failed existence check. It puts back the FileName stored on the connect
        /// activity when that value is non-empty and differs from the typed text; otherwise it
        /// empties the box.
        /// </summary>
        private void restorePreviousFileName()
        {
            object propValue = null;
            // getting the previously used filename from the actual preview property
            PropertyInfo connectionProperty = ActivityHelper.GetPropertyInfo(plugin.ConnectActivity.GetType().GetProperties(), "FileName");
            if (connectionProperty != null)
            {
                propValue = ReflectionUtils.GetPropertyValue(plugin.ConnectActivity, connectionProperty);
            }
            string originalFileName = propValue as string;
            // For example, stored "C:\a.shp" with typed "C:\b.shp" restores C:\a.shp. If the
            // stored value is empty or equals the typed text, the box is cleared. CompareTo is a
            // culture-sensitive comparison.
            if (!string.IsNullOrEmpty(originalFileName) && originalFileName.CompareTo(fileNameEditor.PropertyValue.ToString()) != 0)
            {

                fileNameEditor.DefaultTextPropertyValue = originalFileName;
            }
            else
            {
                fileNameEditor.DefaultTextPropertyValue = string.Empty;
            }
        }

        private void OnFileNameTextBoxLostFocus(object sender, RoutedEventArgs e)
        {
            // While a bind is present, nothing is checked or recorded.
            if (fileNameBind == null)
            {
                // Stays null unless the path checks out, so an empty or missing path records null
                // for FileName.
                object value = null;

                //Validate if there is an existing file of the name and record the property
                string fileName = Environment.ExpandEnvironmentVariables(fileNameEditor.PropertyValue.ToString());

                // Expansion lets %VAR% paths pass the existence checks, but the value recorded is
                // the unexpanded text from the editor.
                if (!String.IsNullOrEmpty(fileName))
                {
                    // FileInfo also reports attributes for a folder path, and the next test uses
                    // them to tell folders from files.
                    FileInfo fi = new FileInfo(fileName);

                    // A flag test, so a folder with any extra attribute, such as ReadOnly or
                    // Hidden, is still treated as a folder. A missing path (attributes -1) is
                    // treated as a file, which then fails the File.Exists check.
                    if ((int)fi.Attributes != -1 && (fi.Attributes & FileAttributes.Directory) == FileAttributes.Directory)
                    {
                        if (!Directory.Exists(fileName))
                        {
                            // Warns with the path placed before the localized text, then reverts
                            // the box.
                            System.Windows.Forms.MessageBox.Show(fileName + " " + LocalizedStrings.GetString("DirectoryDoesntExistText"), LocalizedStrings.GetString("DirectoryDoesntExistCaption"));
                            restorePreviousFileName();
                        }
                        else
                        {
                            value = fileNameEditor.PropertyValue.ToString();
                        }
                    }
                    else
                    {
                        if (!File.Exists(fileName))
                        {
                            // Here the localized text is a format string with the path substituted
                            // into it.
                            System.Windows.Forms.MessageBox.Show(string.Format(LocalizedStrings.GetString("FileDoesntExistText"), fileName), LocalizedStrings.GetString("FileDoesntExistCaption"));
                            restorePreviousFileName();
                        }
                        else
                        {
                            value = fileNameEditor.PropertyValue.ToString();
                        }
                    }
                }

                // Record the property change in the host input window's bucket so that
                // changes are reflected when finish or ok button
                // is clicked.
                if (parentWindow != null)
                {
                    // Records whatever value the checks left, null included, against the connect
                    // activity's FileName property.
                    PropertyInfo property = ActivityHelper.GetPropertyInfo(this.plugin.ConnectActivity.GetType().GetProperties(), "FileName");
                    parentWindow.RecordPropertyValueChange(new PropertyEventArgs(property, value));
                }

            }
        }

        private void OnTextChanged(object sender, TextChangedEventArgs e)
        {           
            // The tooltip is enabled only while the editor holds non-empty text.
            ToolTipService.SetIsEnabled(fileNameEditor, !string.IsNullOrEmpty(this.fileNameEditor.PropertyValue.ToString()));            
        }

        #region IInputEditor Members

        /// <summary>
        /// Gets the control displayed for capturing user input
        /// </summary>
        /// <returns>This control</returns>
        public FrameworkElement GetInputControl()
        {
            // The control itself is the input surface the host displays.
            return this;
        }

        public StringCollection ExcludeProperties
        {
            get 
            {
                // Returns a new empty collection on each read, so no property is excluded.
                return new StringCollection();
            }
        }

        /// <summary>
        /// Sets the parent editor that is hosting the input editor control.
        /// </summary>
        /// <param name="inputEditor">Custom Input Editor</param>
        public void SetHost(MapInputEditor inputEditor)
        {
            // The host is stored first because AddBindEditor registers the editor in the host's
            // PropertyControls.
            parentWindow = inputEditor;

            // The editor is built only on the first call. Later calls only replace the host that
            // change events are forwarded to.
            if (fileNameEditor == null)
            {
            System.Reflection.PropertyInfo[] props = this.plugin.ConnectActivity.GetType().GetProperties();
            AddBindEditor(props, "FileName", this.shpFileNameBindEditorPanel, this.fileNameLabel);
            }
        }
        #endregion
    }
}
