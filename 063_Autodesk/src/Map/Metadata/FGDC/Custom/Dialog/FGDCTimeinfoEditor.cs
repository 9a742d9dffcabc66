/*
 * Edits an FGDC time-information element in a modal dialog opened through the grid's custom
 * editing hook. StartEdit keeps the incoming value and its XML text, loads it into the time panel,
 * raises EditStart and blocks in ShowDialog. Save runs OnSave, which takes a fresh value from the
 * panel. Closing without saving runs OnCancel, after the base asks for confirmation when IsChanged
 * finds that the panel's text differs from the kept original. Both paths raise EditEnd, and
 * ReturnValue then hands back the value with the panel's display text.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using Autodesk.Map.Metadata.Common.UI;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    public partial class FGDCTimeinfoEditor : FGDCBaseEditor, IDataGridViewCustomEditingHandler
    {
        private FGDCTimeinfoPanel _timeInfoPanel = new FGDCTimeinfoPanel();
        public FGDCTimeinfoEditor()
        {
            InitializeComponent();

            _timeInfoPanel.Dock = DockStyle.Fill;
            _timeInfoPanel.MetadataElementSelected += new MetadataElementSelectedHanlder(_timeInfoPanel_MetadataElementSelected);
            // The panel is added to the form here, and on load the base moves it into the editor
            // container, because EditorControl returns this same panel.
            this.Controls.Add(_timeInfoPanel);
            Size = new Size(445, 440);

            // The first pane gets the height minus 108, and the remainder goes to the descriptor
            // viewer; for example, a height of 300 gives 192. A height of 108 or less is skipped,
            // so the distance never drops to zero or below.
            if(_spEditor.Height > 108 )
            {
                _spEditor.SplitterDistance = _spEditor.Height - 108;
            }
        }

        private DataGridViewCustomEditingValue _editValue;
        private bool _valueChanged;
        private string _originalValue = String.Empty;
        #region IDataGridViewCustomEditingHandler Members

        public bool ValueChanged
        {
            get
            {
                return _valueChanged;
            }
        }

        public DataGridViewCustomEditingValue ReturnValue
        {
            get
            {
                // The display text is re-read from the panel on each call. After OnSave,
                // _editValue is the panel's new value; otherwise it is still the value passed to
                // StartEdit.
                _editValue.DisplayValue = _timeInfoPanel.DisplayValue;
                return _editValue;
            }
        }

        protected override Control EditorControl
        {
            get
            {
                return _timeInfoPanel;
            }
        }

        public void StartEdit(DataGridViewCustomEditingControl editingControl
                            , DataGridViewCustomEditingValue editValue
                            , int ndx)
        {
            _editValue = editValue;

            // Without an incoming value, the original text stays empty, so any text in the panel
            // counts as a change.
            if (_editValue != null && _editValue.EditValue != null)
            {
                _originalValue = (_editValue.EditValue as System.Xml.XmlElement).InnerText;
            }

            _timeInfoPanel.LoadTimeInfoType(editValue);
            this.StartPosition = FormStartPosition.CenterParent;
            // EditStart is raised before ShowDialog, which blocks until OnSave or OnCancel, and
            // with it EditEnd, has run.
            if(this.mOnEditStart != null)
            {
                this.mOnEditStart(this, new EventArgs());
            }
            this.ShowDialog();
        }

        public event System.EventHandler EditEnd
        {
            add
            {
                this.mOnEditEnd += value;
            }
            remove
            {
                this.mOnEditEnd -= value;
            }
        }
        public event System.EventHandler EditStart
        {
            add
            {
                this.mOnEditStart += value;
            }
            remove
            {
                this.mOnEditStart -= value;
            }
        }

        #endregion

        protected override bool IsChanged
        {
            get
            {
                string newText = String.Empty;
                // Each read builds a new value from the panel, and the comparison on the following
                // line is case-sensitive.
                DataGridViewCustomEditingValue newEditValue = _timeInfoPanel.SaveTimeInfoType();
                if (newEditValue != null && newEditValue.EditValue != null)
                {
                    newText = (newEditValue.EditValue as System.Xml.XmlElement).InnerText;
                }

                return string.Compare(_originalValue, newText, false) != 0;
            }
        }


        #region Event Handler
        private System.EventHandler mOnEditEnd;
        private System.EventHandler mOnEditStart;

        protected override void OnSave(object sender, EventArgs e)
        {
            _editValue = _timeInfoPanel.SaveTimeInfoType();
            // ValueChanged reports true only after Save, and OnCancel resets it.
            _valueChanged = true;

            if (this.mOnEditEnd != null)
            {
                this.mOnEditEnd(sender, e);
            }
        }

        protected override void OnCancel(object sender, EventArgs e)
        {
            _valueChanged = false;

            if (this.mOnEditEnd != null)
            {
                this.mOnEditEnd(sender, e);
            }
        }

        protected override void OnHelp(object sender, EventArgs e)
        {
			MetadataService.Instance.HelpHandler("time_period_information_dialog_box");
        }

        void _timeInfoPanel_MetadataElementSelected(object sender, MetadataElementSelectedEventArgs e)
        {
            // The descriptor is shown only when the service exists and knows the element name;
            // otherwise the viewer is cleared.
            if (MetadataService.Instance != null &&
               MetadataService.Instance.ElementDescriptors.ContainsKey(e.ElementName))
            {
                ElementDescriptor elementDesc = MetadataService.Instance.ElementDescriptors[e.ElementName];
                _elementDescriptorViewer.SetDescriptor(elementDesc);
            }
            else
            {
                _elementDescriptorViewer.ClearDescriptor();
            }
        }
        #endregion
    }
}
