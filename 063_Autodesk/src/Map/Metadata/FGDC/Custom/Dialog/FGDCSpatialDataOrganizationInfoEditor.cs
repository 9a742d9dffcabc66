using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.Xml;
using Autodesk.Map.Metadata.Common.UI;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    /// <summary>
    /// This is the FGDC Spatial Data Organization Information Editor.
    /// </summary>
    public partial class FGDCSpatialDataOrganizationInfoEditor : FGDCBaseEditor, IDataGridViewCustomEditingHandler
    {
        private FGDCSpatialDataOrganizationInfoPanel _spatialDataInfoPanel = new FGDCSpatialDataOrganizationInfoPanel();
        public event EventHandler EditEnd;
        public event EventHandler EditStart;
        private string _originalValue = String.Empty;
        private DataGridViewCustomEditingValue _editValue = null;
        private bool _valueChanged = false;

        /// <summary>
        /// FGDCSpatialDataOrganizationInfoEditor Constructor.
        /// </summary>
        public FGDCSpatialDataOrganizationInfoEditor()
        {
            InitializeComponent();
            _spatialDataInfoPanel.Dock = DockStyle.Fill;
            _spatialDataInfoPanel.MetadataElementSelected += new MetadataElementSelectedHanlder(_spatialDataInfoPanel_MetadataElementSelected);
            this.Controls.Add(_spatialDataInfoPanel);
            //change the default size
            Size = new Size(525, 460);
            // Reserves 108 pixels below the splitter for the element description viewer; skipped
            // when the splitter is shorter, since a negative distance is not allowed.
            if (_spEditor.Height > 108)
            {
                _spEditor.SplitterDistance = _spEditor.Height - 108;
            }
        }

        /// <summary>
        /// Whether indicates the widget's value had been changed .
        /// </summary>
        public bool ValueChanged
        {
            get { return _valueChanged; }
        }

        /// <summary>
        /// Gets the DataGridViewCustomEditingValue from the Editor.
        /// </summary>
        public DataGridViewCustomEditingValue ReturnValue
        {
            get { return _editValue; }
        }

        /// <summary>
        /// Editor Control.
        /// </summary>
        protected override Control EditorControl
        {
            get { return _spatialDataInfoPanel; }
        }

        /// <summary>
        /// Start the Editing.
        /// </summary>
        /// <param name="editingControl">The control embedded in the DataGridView that is providing the user interface for editing the cell.</param>
        /// <param name="editValue">The DataGridViewCustomEditingValue that contains the value of the cell to be edited.</param>
        /// <param name="ndx">The zero-based index of the cell.</param>
        public void StartEdit(DataGridViewCustomEditingControl editingControl,
            DataGridViewCustomEditingValue editValue, int ndx)
        {
            _editValue = editValue;
            // With no value to edit, the baseline stays empty, so a panel that also saves nothing
            // reports no change.
            if (null != _editValue && null != _editValue.EditValue)
            {
                // Only the inner text is kept as the baseline, so IsChanged ignores attribute or
                // markup differences that leave the text unchanged. The cast yields null for a
                // non-XmlElement value, and reading InnerText then throws.
                _originalValue = (_editValue.EditValue as XmlElement).InnerText;
            }

            _spatialDataInfoPanel.LoadSpatialDataOrganizationInfoType(editValue);
            StartPosition = FormStartPosition.CenterParent;
            // EditStart is raised before ShowDialog, which blocks until OnSave or OnCancel has
            // raised EditEnd.
            if (null != EditStart)
            {
                EditStart(this, new EventArgs());
            }
            ShowDialog();
        }

        /// <summary>
        /// Determines if the value has been changed.
        /// </summary>
        protected override bool IsChanged
        {
            get
            {
                string newValue = String.Empty;
                // Saving the panel is repeated on every read of this property, so each check
                // builds a fresh value rather than reusing the one kept by OnSave.
                DataGridViewCustomEditingValue editValue = _spatialDataInfoPanel.SaveSpatialDataOrganizationInfoType();

                if (null != editValue && null != editValue.EditValue)
                {
                    newValue = (editValue.EditValue as XmlElement).InnerText;
                }
                // Ordinal-style case-sensitive comparison: a change in letter case alone counts as
                // a change.
                return (0 != String.Compare(_originalValue, newValue, false));
            }
        }

        /// <summary>
        /// Implement On click handler to save editor information.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected override void OnSave(object sender, EventArgs e)
        {
            // The saved value replaces the one passed to StartEdit, so ReturnValue reflects the
            // panel only after a save. It is assumed non-null here.
            _editValue = _spatialDataInfoPanel.SaveSpatialDataOrganizationInfoType();
            // An empty section must not keep showing stale display text in the grid cell.
            if (null == _editValue.EditValue)
            {
                _editValue.DisplayValue = String.Empty;
            }
            // Set on every save, even when the saved text equals the original; IsChanged is the
            // text-based check.
            _valueChanged = true;
            if (null != EditEnd)
            {
                EditEnd(sender, e);
            }
        }

        /// <summary>
        /// Implement On click handler to cancel editor.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected override void OnCancel(object sender, EventArgs e)
        {
            // Cancel keeps the value passed to StartEdit, which must not be null here.
            _valueChanged = false;
            if (null == _editValue.EditValue)
            {
                _editValue.DisplayValue = String.Empty;
            }
            if (null != EditEnd)
            {
                EditEnd(sender, e);
            }
        }

        /// <summary>
        /// On Help.
        /// </summary>
        /// <param name="sender">Event Sender.</param>
        /// <param name="e">Event Args.</param>
        protected override void OnHelp(object sender, EventArgs e)
        {
            MetadataService.Instance.HelpHandler("spatial_data_organization_dialog_box");
        }

        /// <summary>
        /// Handle the event to get the selected element name logic.
        /// </summary>
        /// <param name="sender">Event Sender.</param>
        /// <param name="e">Event EventArgs.</param>
        void _spatialDataInfoPanel_MetadataElementSelected(object sender, MetadataElementSelectedEventArgs e)
        {
            // Unknown element names, or no service, clear the viewer so it never shows help for a
            // previously selected element.
            if ((MetadataService.Instance != null) &&
            MetadataService.Instance.ElementDescriptors.ContainsKey(e.ElementName))
            {
                ElementDescriptor desc = MetadataService.Instance.ElementDescriptors[e.ElementName];
                _elementDescriptorViewer.SetDescriptor(desc);
            }
            else
            {
                _elementDescriptorViewer.ClearDescriptor();
            }
        }

    }
}
