/*
 * Modal dialog that edits a standard order process value held as an XmlElement, using a docked
 * panel for the fields and a descriptor viewer for help text. StartEdit records the original inner
 * text, loads the panel, raises EditStart and then blocks in ShowDialog. OnSave replaces
 * _editValue with the panel's output, sets ValueChanged and raises EditEnd, while OnCancel clears
 * the flag and raises EditEnd. IsChanged compares the original text with the panel's current
 * output, and selecting an element in the panel updates the descriptor viewer.
 */
using System;
using System.Windows.Forms;
using Autodesk.Map.Metadata.Common.UI;
using System.Xml;
using Autodesk.Map.Metadata;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    public partial class FGDCStandardOrderProcessEditor : FGDCBaseEditor, IDataGridViewCustomEditingHandler
    {
        public event EventHandler EditEnd;
        public event EventHandler EditStart;

        // The metadata element panel that hosts the metdata element. 
        private FGDCStandardOrderProcessPanel _standardOrderProcessPanel = new FGDCStandardOrderProcessPanel();

        // The string to save the original value.
        private string _originalValue = string.Empty;

        /// <summary>
        /// Holds the value passed to StartEdit until OnSave replaces it with the panel's output;
        /// ReturnValue exposes it.
        /// </summary>
        private DataGridViewCustomEditingValue _editValue;
        /// <summary>
        /// True only after OnSave and reset by OnCancel, so a caller can tell after the dialog
        /// closes whether ReturnValue holds saved edits.
        /// </summary>
        private Boolean _valueChanged;

        // Construction function.
        public FGDCStandardOrderProcessEditor()
        {
            this.InitializeComponent();
            _standardOrderProcessPanel.Dock = DockStyle.Fill;
            _standardOrderProcessPanel.MetadataElementSelected += _standardOrderProcessPanel_MetadataElementSelected;
            this.Controls.Add(_standardOrderProcessPanel);
            this.Size = new System.Drawing.Size(525, 720);

            // Leaves 108 pixels below the splitter; for example a height of 700 gives a splitter
            // distance of 592. Heights of 108 or less keep the default, since the distance would
            // be zero or negative.
            if (_spEditor.Height > 108)
            {
                this._spEditor.SplitterDistance = _spEditor.Height - 108;
            }
        }

        public bool ValueChanged { get { return _valueChanged; } }

        public DataGridViewCustomEditingValue ReturnValue
        {
            get { return _editValue; }
        }

        protected override Control EditorControl
        {
            get { return _standardOrderProcessPanel; }
        }


        /// <summary>
        /// Starts the edits.
        /// </summary>
        /// <param name="editingControl">The editing control.</param>
        /// <param name="editValue">The edit value.</param>
        public void StartEdit(DataGridViewCustomEditingControl editingControl, DataGridViewCustomEditingValue editValue, int ndx)
        {
            _editValue = editValue;
            // With a null value or null EditValue, _originalValue keeps its earlier content (empty
            // on first use), and IsChanged compares against that.
            if (_editValue != null && _editValue.EditValue != null)
            {
                _originalValue = (_editValue.EditValue as XmlElement).InnerText;
            }

            // The panel is loaded even when editValue is null.
            _standardOrderProcessPanel.LoadStandardOrderProcessType(editValue);
            this.StartPosition = FormStartPosition.CenterParent;
            // fire the editstart event before ShowDialog, which blocks until OnSave or OnCancel
            // has raised EditEnd.
            if (EditStart != null)
            {
                EditStart(this, new EventArgs());
            }
            this.ShowDialog();
        }

        protected override Boolean IsChanged
        {
            get
            {
                String theStr = String.Empty;
                // Builds a fresh value from the panel's current contents on each read instead of
                // using _editValue.
                DataGridViewCustomEditingValue theValue = _standardOrderProcessPanel.SaveStandardOrderProcessType();
                if (theValue != null && theValue.EditValue != null)
                {
                    theStr = (theValue.EditValue as XmlElement).InnerText;
                }

                // Case-sensitive comparison of inner text only: original "abc" against panel text
                // "ABC" counts as changed, while differences that leave the concatenated text
                // equal do not.
                return String.Compare(_originalValue, theStr, false) != 0;
            }
        }


        // The save button's confirm function.
        protected override void OnSave(object sender, EventArgs e)
        {
            _editValue = _standardOrderProcessPanel.SaveStandardOrderProcessType();
            // Set on every save, even when IsChanged would report no difference.
            _valueChanged = true;

            // fire the editend event.
            if (EditEnd != null)
            {
                EditEnd(sender, e);
            }
        }


        // The cancel button's function.
        protected override void OnCancel(object sender, EventArgs e)
        {
            // _editValue is left untouched, so ReturnValue after a cancel still returns the value
            // StartEdit received.
            _valueChanged = false;
            // fire the editend event.
            if (EditEnd != null)
            {
                EditEnd(sender, e);
            }
        }

        protected override void OnHelp(object sender, EventArgs e)
        {
            // Opens the help topic registered under this key.
            MetadataService.Instance.HelpHandler("standard_order_process_dialog_box");
        }

        /// <summary>
        /// Handles the MetadataElementSelected event of the _standardOrderProcessPanel control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="Autodesk.Map.Metadata.FGDC.MetadataElementSelectedEventArgs"/> instance containing the event data.</param>
        private void _standardOrderProcessPanel_MetadataElementSelected(object sender, MetadataElementSelectedEventArgs e)
        {
            // Clears the viewer when the service is missing or has no descriptor for the selected
            // name, so the previous element's descriptor does not stay on screen.
            if (MetadataService.Instance != null && MetadataService.Instance.ElementDescriptors.ContainsKey(e.ElementName))
            {
                ElementDescriptor descriptor = MetadataService.Instance.ElementDescriptors[e.ElementName];
                _elementDescriptorViewer.SetDescriptor(descriptor);
            }
            else
            {
                _elementDescriptorViewer.ClearDescriptor();
            }
        }
    }
}
