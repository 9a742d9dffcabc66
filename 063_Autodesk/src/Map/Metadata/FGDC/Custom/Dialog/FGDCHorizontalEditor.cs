/*
 * Edits one grid cell's horizontal coordinate system element in a modal dialog that hosts
 * FGDCHorizontalPanel. StartEdit keeps the cell value and its element's text, loads the panel and
 * shows the dialog. OnSave takes the panel's SaveData(true) result as ReturnValue and sets
 * ValueChanged, while OnCancel clears it; both raise EditEnd. IsChanged compares the kept text
 * with the text of a SaveData(false) result. When the panel reports a selected element, the
 * descriptor viewer shows that element's entry from MetadataService.Instance.ElementDescriptors.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using Autodesk.Map.Metadata.Common.UI;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    /// <summary>
    /// The horizontal coordinate system dialog (horizsys): FGDCHorizontalPanel in the FGDC editor frame, as the other
    /// FGDC editors hold their panels. Save rewrites the cell's element from the panel.
    /// </summary>
    public class FGDCHorizontalEditor : FGDCBaseEditor, IDataGridViewCustomEditingHandler
    {
        private FGDCHorizontalPanel _horizontalPanel = new FGDCHorizontalPanel();
        private DataGridViewCustomEditingValue _editValue;
        /// <summary>
        /// Starts empty, so a cell without an element is compared against no text in IsChanged.
        /// </summary>
        private string _originalValue = String.Empty;
        private bool _valueChanged;

        public event EventHandler EditEnd;
        public event EventHandler EditStart;

        public FGDCHorizontalEditor()
        {
            _horizontalPanel.Dock = DockStyle.Fill;
            _horizontalPanel.MetadataElementSelected += new MetadataElementSelectedHanlder(_horizontalPanel_MetadataElementSelected);
            this.Controls.Add(_horizontalPanel);
            // The width of 610 leaves room for the panel's widest boxes.
            Size = new Size(610, 520); // the planar parameters' boxes reach 551 px into their panel
            Text = "Horizontal coordinate system";
            // Places the splitter 108 pixels short of _spEditor's height, so a height of 400 gives
            // 292. A height of 108 or less would give a distance of zero or below, so it is
            // skipped.
            if (_spEditor.Height > 108)
            {
                _spEditor.SplitterDistance = _spEditor.Height - 108;
            }
        }

        public bool ValueChanged
        {
            get { return _valueChanged; }
        }

        public DataGridViewCustomEditingValue ReturnValue
        {
            get { return _editValue; }
        }

        protected override Control EditorControl
        {
            get { return _horizontalPanel; }
        }

        public void StartEdit(DataGridViewCustomEditingControl editingControl, DataGridViewCustomEditingValue editValue, int ndx)
        {
            _editValue = editValue;
            // A null value or element leaves _originalValue as it was.
            if (_editValue != null && _editValue.EditValue != null)
            {
                _originalValue = (_editValue.EditValue as XmlElement).InnerText;
            }
            _horizontalPanel.LoadData(editValue);
            // Set before ShowDialog so the dialog centers on its parent. ShowDialog blocks until
            // the dialog closes, so StartEdit returns only after the user has chosen Save or
            // Cancel.
            StartPosition = FormStartPosition.CenterParent;
            if (EditStart != null)
            {
                EditStart(this, new EventArgs());
            }
            ShowDialog();
        }

        protected override bool IsChanged
        {
            get
            {
                // An empty result counts as empty text, so clearing a filled element reads as a
                // change. The comparison is case-sensitive, so "abc" against "ABC" also counts as
                // a change.
                DataGridViewCustomEditingValue value = _horizontalPanel.SaveData(false);
                string newValue = (value != null && value.EditValue != null) ? (value.EditValue as XmlElement).InnerText : String.Empty;
                return String.Compare(_originalValue, newValue, false) != 0;
            }
        }

        protected override void OnSave(object sender, EventArgs e)
        {
            // This value replaces the one passed to StartEdit and is what ReturnValue hands back.
            _editValue = _horizontalPanel.SaveData(true);
            _valueChanged = true;
            if (EditEnd != null)
            {
                EditEnd(sender, e);
            }
        }

        protected override void OnCancel(object sender, EventArgs e)
        {
            _valueChanged = false;
            if (EditEnd != null)
            {
                EditEnd(sender, e);
            }
        }

        protected override void OnHelp(object sender, EventArgs e)
        {
            MetadataService.Instance.HelpHandler("horizontal_coordinate_system_dialog_box");
        }

        void _horizontalPanel_MetadataElementSelected(object sender, MetadataElementSelectedEventArgs e)
        {
            // With no service instance, or no descriptor for the element, the viewer is cleared
            // instead of keeping the previous element's text.
            if (MetadataService.Instance != null && MetadataService.Instance.ElementDescriptors.ContainsKey(e.ElementName))
            {
                _elementDescriptorViewer.SetDescriptor(MetadataService.Instance.ElementDescriptors[e.ElementName]);
            }
            else
            {
                _elementDescriptorViewer.ClearDescriptor();
            }
        }
    }
}
