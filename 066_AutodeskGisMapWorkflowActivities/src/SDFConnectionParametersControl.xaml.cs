/*
 * A WPF control that edits the FileName property of the connect activity held by an SDF connection
 * plugin, hosted in a MapInputEditor. SetHost must run first: it stores the host window and, only
 * once, builds a DropDownBindEditor in sdfFileNamePanel and registers it with the host. Value
 * changes from that editor, and the checked name from OnFileNameTextBoxLostFocus, reach the host
 * through RecordPropertyValueChange.
 */
using System;
using System.Windows.Controls;
using System.Windows;
using System.Collections.Specialized;
using System.Reflection;
using System.Workflow.ComponentModel.Design;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors;
using Autodesk.Gis.Map.Workflow.ComponentModel.TypeConverters;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Platform.Utils;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Interaction logic for SDFConnectionParametersControl.xaml
    /// </summary>
    internal partial class SDFConnectionParametersControl : UserControl, IInputEditor
    {
        /// <summary>
        /// Source of ConnectActivity, whose properties are read and edited by reflection.
        /// </summary>
        IConnectionParametersPlugin plugin;
        ActivityBind fileNameBind;
        /// <summary>
        /// Set by SetHost; while null, property changes are not recorded.
        /// </summary>
        MapInputEditor parentWindow;

        /// <summary>
        /// Created by AddBindEditor on the first SetHost call; null until then.
        /// </summary>
        private DropDownBindEditor fileNameEditor;

        public DropDownBindEditor FileNameEditor
        {
            get
            {
                return fileNameEditor;
            }
        }

        public SDFConnectionParametersControl(SDFConnectionParametersPlugin plugin)
        {
            InitializeComponent();
            this.plugin = plugin;
        }

        /// <summary>
        /// Returns an empty string when there is no editor or no value. The setter needs
        /// fileNameEditor, so it must not be used before SetHost.
        /// </summary>
        public string SourceFileName
        {
            get
            {
                if (FileNameEditor != null && FileNameEditor.PropertyValue != null)
                {
                    return FileNameEditor.PropertyValue.ToString();
                }
                else
                {
                    return string.Empty;
                }
            }
            set { fileNameEditor.DefaultTextPropertyValue = value; }
        }

        public ActivityBind FileNameBind
        {
            get { return fileNameBind; }
            set
            {
            }
        }

#region Bind Editor

        /// <summary>
        /// Looks up propName among properties, builds the bind editor for it, registers that editor
        /// in the host's PropertyControls under its PropertyInfo, and points nameField's access key
        /// at it. Relies on parentWindow already being set.
        /// </summary>
        private void AddBindEditor(PropertyInfo[] properties, string propName, Panel parentPanel, Label nameField)
        {
            PropertyInfo propertyInfo = ActivityHelper.GetPropertyInfo(properties, propName);

            fileNameEditor = new DropDownBindEditor(propertyInfo,
                                            plugin.ConnectActivity,
                                            parentPanel, false);

            fileNameEditor.Margin = new Thickness(10, 0, 11, 11);
            parentWindow.PropertyControls[propertyInfo] = fileNameEditor;
            fileNameEditor.OnPropertyValueChanged += new PropertyValueChangeHandler(OnPropertyValueChanged);

            nameField.Target = fileNameEditor.KeyboardShortcutTarget;
            // ToUpper makes the SDF test case-insensitive; only for such providers is the
            // activity's current value shown as the editor's default text.
            if (plugin.ConnectActivity.ProviderName.ToUpper().Contains("SDF"))
            {
                object oValue = ReflectionUtils.GetPropertyValue(plugin.ConnectActivity, propertyInfo);
                if (null != oValue)
                {
                    fileNameEditor.DefaultTextPropertyValue = ReflectionUtils.GetPropertyValue(oValue);
                }
            }
        }

        private void OnPropertyValueChanged(object sender, PropertyEventArgs e)
        {
            if (parentWindow != null)
            {
                parentWindow.RecordPropertyValueChange(e);
            }
        }
        #endregion

        /// <summary>
        /// Used after a missing file is reported: shows the activity's stored FileName if it is
        /// non-empty and differs from the entered text, otherwise clears the text. Example: stored
        /// "a.sdf" and typed "b.sdf" gives "a.sdf"; stored and typed both "b.sdf" gives an empty
        /// box.
        /// </summary>
        private void restorePreviousFileName()
        {
            object oFileName = null;
            Type type = plugin.ConnectActivity.GetType();
            PropertyInfo propInfode = ActivityHelper.GetPropertyInfo(type.GetProperties(), "FileName");
            if (null != propInfode)
            {
                oFileName = ReflectionUtils.GetPropertyValue(plugin.ConnectActivity, propInfode);
            }

            string sFileName = oFileName as string;
            if (!string.IsNullOrEmpty(sFileName) && sFileName.CompareTo(fileNameEditor.PropertyValue.ToString()) != 0)
            {
                fileNameEditor.DefaultTextPropertyValue = sFileName;
            }
            else
            {
                fileNameEditor.DefaultTextPropertyValue = string.Empty;
            }
        }

        private void OnFileNameTextBoxLostFocus(object sender, RoutedEventArgs e)
        {
            if (null == fileNameBind)
            {
                // Variables such as %TEMP% are expanded only for the existence check.
                string sPropertyValue = System.Environment.ExpandEnvironmentVariables(fileNameEditor.PropertyValue.ToString());
                
                string sFileName = null;                
                if (!string.IsNullOrEmpty(sPropertyValue))
                {
                    if (!System.IO.File.Exists(sPropertyValue))
                    {
                        // The message shows the text as typed, not the expanded path.
                        System.Windows.Forms.MessageBox.Show(String.Format(LocalizedStrings.GetString("FileDoesntExistText"),fileNameEditor.PropertyValue.ToString()),
                                                             LocalizedStrings.GetString("FileDoesntExistCaption"));
                        restorePreviousFileName();
                    }
                    else
                    {
                        // The unexpanded text is what gets recorded.
                        sFileName = fileNameEditor.PropertyValue.ToString();
                    }
                }
                if (null != parentWindow)
                {                    
                    PropertyInfo propInfo = ActivityHelper.GetPropertyInfo(plugin.ConnectActivity.GetType().GetProperties(), "FileName");
                    // sFileName is null when the box is empty or the file is missing, so FileName
                    // is recorded as null in those cases.
                    parentWindow.RecordPropertyValueChange(new PropertyEventArgs(propInfo, sFileName));                     
                }
            }
        }

        #region IInputEditor Members

        public System.Windows.FrameworkElement GetInputControl()
        {
            return this;
        }

        public System.Collections.Specialized.StringCollection ExcludeProperties
        {
            get
            {
                // A new empty collection each time, so no activity property is excluded.
                return new System.Collections.Specialized.StringCollection();
            }
        }

        public void SetHost(MapInputEditor inputEditor)
        {
            parentWindow = inputEditor;
            
            // The editor is built once; later SetHost calls only replace parentWindow, which
            // OnPropertyValueChanged reads at each change.
            if (fileNameEditor == null)
            {
                PropertyInfo[] properties = plugin.ConnectActivity.GetType().GetProperties();
                AddBindEditor(properties, "FileName", sdfFileNamePanel, fileNameLabel);
            }
        }
        #endregion
    }
}
