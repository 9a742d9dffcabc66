using System;
using System.Reflection;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.ComponentModel;
using System.Workflow.ComponentModel;

using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors
{
    /// <summary>
    /// Workflow type editor for folder name typed input
    /// </summary>
    public partial class FolderEditor : System.Windows.Controls.UserControl, IUITypeEditorControl
    {
        #region Member variables
        /// <summary>
        /// Handlers of the property value changed event
        /// </summary>
        private PropertyValueChangeHandler _propertyValueChangedEvent;

        /// <summary>
        /// Store the value in this editor
        /// </summary>
        private object propValue;
        
        /// <summary>
        /// Store the property of the map activity that ths editor associated with
        /// </summary>
        private System.Reflection.PropertyInfo propInfo;
        #endregion Member variables
        
        #region IUITypeEditorControl Implementation
        /// <summary>
        /// These are the editor's own subscribers. UITypeEditor attaches here to forward changes.
        /// </summary>
        public event PropertyValueChangeHandler OnPropertyValueChanged
        {
            add
            {
                _propertyValueChangedEvent += value;
            }
            remove
            {
                _propertyValueChangedEvent -= value;
            }
        }
        #endregion IUITypeEditorControl Implementation

        /// <summary>
        /// The element that receives the keyboard shortcuts
        /// </summary>
        public UIElement KeyboardShortcutTarget
        {
            get
            {
                return this.txtFolderName;
            }
        }

        /// <summary>
        /// The value in this editor
        /// </summary>
        public object PropertyValue
        {
            get
            {
                return this.propValue;
            }
        }

        #region Constructor
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="propInfo"></param>
        /// <param name="propValue"></param>
        public FolderEditor(PropertyInfo propInfo, object propValue)
        {
            InitializeComponent();
            this.propValue = propValue;
            this.propInfo = propInfo;

            // Assign value
            if (propValue != null)
            {
                // The initial text is taken from the passed value. When the value is null, the box
                // stays empty.
                this.txtFolderName.Text = ReflectionUtils.GetPropertyValue(propValue);
            }

            // Only enable the tooltip when there is text value
            ToolTipService.SetIsEnabled(this.txtFolderName, !string.IsNullOrEmpty(this.txtFolderName.Text));
        }
        #endregion Constructor

        #region Private Function
        /// <summary>
        /// Restore the value of the control
        /// </summary>
        private void restorePreviousFolderName()
        {
            // Null, or a value that is not a string, clears the box.
            string path = this.propValue as string;
            if (!string.IsNullOrEmpty(path))
            {
                this.txtFolderName.Text = path;
            }
            else
            {
                this.txtFolderName.Text = string.Empty;
            }
        }
        #endregion Private Function

        #region Control Events
        /// <summary>
        /// Folder Name changed, we need to fire change event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnFolderNameChanged(object sender, RoutedEventArgs e)
        {
            bool valid = true;

            string theOldPath = this.propValue as string;
            // Environment variables are expanded only for the check. The stored value keeps the
            // text exactly as typed.
            string theNewPath = Environment.ExpandEnvironmentVariables(this.txtFolderName.Text);
            
            // maintain the result folder
            if (!string.IsNullOrEmpty(theOldPath) && !string.IsNullOrEmpty(theNewPath) && theOldPath != theNewPath)
            {
                if (!string.IsNullOrEmpty(theNewPath) 
                    && !Directory.Exists(theNewPath))
                {
                    System.Windows.Forms.MessageBox.Show(string.Format(LocalizedStrings.GetString("FolderDoesntExistText"), theNewPath),
                                           LocalizedStrings.GetString("FolderDoesntExistCaption"));

                    valid = false;
                }
            }

            if (valid)
            {
                // This commits the text on lost focus. Subscribers are notified even when the text
                // is unchanged.
                this.propValue = this.txtFolderName.Text;
                if (_propertyValueChangedEvent != null)
                {
                    _propertyValueChangedEvent(this, new PropertyEventArgs(propInfo, this.propValue));
                }
            }
            else
            {
                this.restorePreviousFolderName();
            }
        }

        /// <summary>
        /// Folder Name changed, we need to update ToolTip
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnTextChanged(object sender, TextChangedEventArgs e)
        {
            ToolTipService.SetIsEnabled(this.txtFolderName, !string.IsNullOrEmpty(this.txtFolderName.Text));
        }

        /// <summary>
        /// Browse button clicked
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">Event</param>
        public void OnBrowseButtonClicked(object sender, RoutedEventArgs e)
        {
            System.Windows.Forms.FolderBrowserDialog fileDlg = new System.Windows.Forms.FolderBrowserDialog();
            // The dialog starts at the current value when one is set.
            if (propValue != null)
            {
                fileDlg.SelectedPath = propValue.ToString();
            }

            fileDlg.ShowNewFolderButton = true;
            fileDlg.Description = LocalizedStrings.GetString("FolderDescription");

            if (System.Windows.Forms.DialogResult.OK == fileDlg.ShowDialog())
            {
                // A chosen folder is committed at once, without waiting for focus to leave the
                // text box.
                this.propValue = fileDlg.SelectedPath;
                this.txtFolderName.Text = fileDlg.SelectedPath;
                if (_propertyValueChangedEvent != null)
                {
                    _propertyValueChangedEvent(this, new PropertyEventArgs(propInfo, this.propValue));
                }
            }
        }
        #endregion Control Events
    }
}
