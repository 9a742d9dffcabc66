/*
 * Shows a file-path property as a text box with a browse button, and reports each accepted value
 * through OnPropertyValueChanged. FileEditor keeps the last accepted value in propValue.
 * OnFileNameChanged checks typed text against the property's FileUIEditorParametersAttribute and,
 * if the text is rejected, puts the value from propValue back in the box. The browse handler opens
 * a save or open dialog, chosen by the same attribute, and stores the picked path at once.
 * FileUIEditor creates the control and exposes its text box as the keyboard shortcut target, and
 * BindableFileUIEditor differs only in reporting Bindable as true.
 */
using System;
using System.IO;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;
using Autodesk.Gis.Map.Workflow.Services;
using AD = Autodesk.Gis.Map.Workflow;
using Autodesk.Gis.Map.Workflow.Resource;
using UserControl = System.Windows.Controls.UserControl;
using MessageBox = System.Windows.Forms.MessageBox;

namespace Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors
{
  /// <summary>
  /// Interaction logic for FileEditor.xaml
  /// </summary>
  public partial class FileEditor : UserControl, IUITypeEditorControl
  {
    /// <summary>
    /// Last accepted value: the text box is reset to it when typed text is rejected, and the browse
    /// dialog starts from it.
    /// </summary>
    private object propValue;
    private PropertyInfo propInfo;

    public event PropertyValueChangeHandler OnPropertyValueChanged;
    /// <summary>
    /// File name
    /// </summary>
    public UIElement KeyboardShortcutTarget
    {
      get
      {
        return txtFileName;
      }
    }
    public object PropertyValue { get { return propValue; } }
    /// <summary>
    /// Default filter and title for the browse dialog, replaced whenever the property carries its
    /// own attribute.
    /// </summary>
    FileUIEditorParametersAttribute settings = new FileUIEditorParametersAttribute("AllFile", "Open", false);

    public FileEditor(PropertyInfo propInfo, object propValue)
    {
      InitializeComponent();
      this.propValue = propValue;
      this.propInfo = propInfo;
      if (propValue != null)
      {
        txtFileName.Text = ReflectionUtils.GetPropertyValue(propValue);
      }
      // The tooltip is enabled only while the box holds text, so an empty box shows none;
      // OnTextChanged keeps this up to date.
      ToolTipService.SetIsEnabled(txtFileName, !string.IsNullOrEmpty(txtFileName.Text));
    }

    private void restorePreviousFileName()
    {
      // A null or non-string value gives null here, so the box is cleared.
      string fileName = propValue as string;
      if (!string.IsNullOrEmpty(fileName))
      {
        txtFileName.Text = fileName;
      }
      else
      {
        txtFileName.Text = string.Empty;
      }
    }

    private void OnFileNameChanged(object sender, RoutedEventArgs e)
    {
      FileUIEditorParametersAttribute attr =
        ReflectionUtils.GetAttribute<FileUIEditorParametersAttribute>(propInfo);
      bool accept = true;
      // Checks run only when the attribute asks for them; with no attribute, any text is accepted
      // as typed.
      if (attr != null && attr.CheckFileExists)
      {
        // Environment variables are expanded only for the checks; the unexpanded text is what gets
        // stored as the value.
        string fileName = System.Environment.ExpandEnvironmentVariables(txtFileName.Text);
        if (attr.IsSave)
        {
          string oldFN = propValue as string;
          // For a save path, the overwrite question is asked only when there was a previous path,
          // the new path differs from it and the file already exists.
          if (!string.IsNullOrEmpty(oldFN) && !string.IsNullOrEmpty(fileName)
            && oldFN != fileName
            && File.Exists(fileName))
          {
            DialogResult dr = MessageBox.Show(
              string.Format(LocalizedStrings.GetString("FileExistingWarning"), fileName),
              LocalizedStrings.GetString("FileExistsCaption"),
              MessageBoxButtons.YesNo);
            if (DialogResult.No == dr)
            {
              accept = false;
            }
          }
        }
        else
        {
          // For an open path, a non-empty path to a missing file is rejected; empty text passes
          // and clears the value.
          if (!string.IsNullOrEmpty(fileName) && !File.Exists(fileName))
          {
            System.Windows.Forms.MessageBox.Show(
                string.Format(LocalizedStrings.GetString("FileDoesntExistText"),
                    fileName),
                LocalizedStrings.GetString("FileDoesntExistCaption"));

            accept = false;
          }
        }
      }
      // Accepted text becomes the value and raises the event; rejected text is replaced by the
      // previous value and raises nothing.
      if (accept)
      {
        propValue = txtFileName.Text;
        if (OnPropertyValueChanged != null)
          OnPropertyValueChanged(this, new PropertyEventArgs(propInfo, propValue));
      }
      else
      {
        restorePreviousFileName();
      }
    }

    private void OnTextChanged(object sender, TextChangedEventArgs e)
    {
      ToolTipService.SetIsEnabled(txtFileName, !string.IsNullOrEmpty(txtFileName.Text));
    }

    public void OnBrowseButtonClicked(object sender, RoutedEventArgs e)
    {
      FileUIEditorParametersAttribute attr =
        ReflectionUtils.GetAttribute<FileUIEditorParametersAttribute>(propInfo);

      if (attr != null)
      {
        settings = attr;
      }
      FileDialog fdb = null;
      // A save dialog is used only when the attribute says so; otherwise an open dialog that
      // requires an existing file is shown.
      if (attr != null && attr.IsSave)
      {
        fdb = new SaveFileDialog();
      }
      else
      {
        fdb = new OpenFileDialog();
        fdb.CheckFileExists = true;
      }

      if (propValue != null)
      {
        // The previous path preselects the dialog only when it names an existing file; a path that
        // makes FileInfo throw is ignored.
        try
        {
          FileInfo info = new FileInfo(propValue.ToString());
          if (info.Exists)
          {
            fdb.FileName = propValue.ToString();
          }
        }
        catch (System.Exception) { }
      }
      fdb.Filter = settings.Filter;
      fdb.Title = settings.Title;

      // The chosen file is stored and announced at once, without going through the checks in
      // OnFileNameChanged.
      if (DialogResult.OK == fdb.ShowDialog())
      {
        propValue = fdb.FileName;
        txtFileName.Text = fdb.FileName;
        if (OnPropertyValueChanged != null)
          OnPropertyValueChanged(this, new PropertyEventArgs(propInfo, propValue));
      }
    }
  }

  public class FileUIEditor : UITypeEditor
  {
    public FileUIEditor() : base() { }

    protected override void CreateControl(PropertyInfo propInfo, object value)
    {
      // The control is built from the base editor's PropertyInfo and PropertyValue properties.
      editor = new FileEditor(PropertyInfo, PropertyValue);
    }

    public override System.Windows.UIElement KeyboardShortcutTarget
    {
      get
      {
        // Relies on editor holding the FileEditor that CreateControl created.
        return (editor as FileEditor).KeyboardShortcutTarget;
      }
    }

  }

  public class BindableFileUIEditor : FileUIEditor
  {
    public BindableFileUIEditor() : base() { }
    public override bool Bindable
    {
      get
      {
        return true;
      }
    }
  }
}
