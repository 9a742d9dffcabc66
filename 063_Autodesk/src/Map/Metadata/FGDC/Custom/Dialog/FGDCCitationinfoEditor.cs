using System;
using System.IO;
using System.Xml;
using System.Text;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    /// <summary>
    /// Citationinfo element custom editor
    /// </summary>
    public class FGDCCitationinfoEditor : FGDCBaseEditor, IPopupWindowCustomEditingHandler
    {
        System.ComponentModel.IContainer components;

        /// <summary>
        /// Override Dispose to dispose components
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FGDCCitationinfoEditor));
            this.SuspendLayout();
            // 
            // _elementDescriptorViewer
            // 
            resources.ApplyResources(this._elementDescriptorViewer, "_elementDescriptorViewer");
            // 
            // FGDCCitationinfoEditor
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "FGDCCitationinfoEditor";
            this.ResumeLayout(false);

        }

        /// <summary>
        /// EditEnd event
        /// </summary>
        public event EventHandler EditEnd;

        /// <summary>
        /// EditStart event
        /// </summary>
        public event EventHandler EditStart;

        private FGDCCitationinfoPanel _citationInfoPanel = new FGDCCitationinfoPanel();
        private bool _valueChanged;
        private citeinfoType _citeinfoType;
        private string _originalValue = string.Empty;

        /// <summary>
        /// Constructor to initialize
        /// </summary>
        /// <param name="citeInfoType"></param>
        public FGDCCitationinfoEditor(citeinfoType citeInfoType)
        {
            InitializeComponent();
            _citeinfoType = citeInfoType;
            if (_citeinfoType != null)
            {
                StringBuilder sb = new StringBuilder();
                XmlTextWriter tmpWriter = new XmlTextWriter(new StringWriter(sb));
                XmlSerializer sz = new XmlSerializer(typeof(citeinfoType));
                sz.Serialize(tmpWriter, _citeinfoType);
                tmpWriter.Close();
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(sb.ToString());
                // The baseline is the text content of the serialized citation; it stays empty when
                // no citation was passed in.
                _originalValue = xmlDoc.InnerText;
            }
            _citationInfoPanel.Dock = DockStyle.Fill;
            // Selecting a field in the panel shows its description in the viewer.
            _citationInfoPanel.MetadataElementSelected += new MetadataElementSelectedHanlder(_citationInfoPanel_MetadataElementSelected);
            Controls.Add(_citationInfoPanel);
            // The size is set before the splitter is positioned so that the distance is computed
            // from this height.
            this.Size = new System.Drawing.Size(525, 758);
            // Keeps the lower pane 108 pixels tall, e.g. a height of 700 gives a splitter distance
            // of 592; the guard stops a zero or negative distance on a short splitter.
            if (_spEditor.Height > 108)
            {
                _spEditor.SplitterDistance = _spEditor.Height - 108;
            }
        }

        /// <summary>
        /// ValueChanged
        /// </summary>
        public bool ValueChanged
        {
            get { return _valueChanged; }
        }

        /// <summary>
        /// Return value
        /// </summary>
        public object ReturnValue
        {
            get { return _citeinfoType; }
        }

        /// <summary>
        /// Display Value
        /// </summary>
        public string DisplayValue
        {
            get { return _citationInfoPanel.DisplayValue; }
        }

        /// <summary>
        /// Return custom editor
        /// </summary>
        protected override Control EditorControl
        {
            get { return _citationInfoPanel; }
        }

        /// <summary>
        /// Start edit
        /// </summary>
        public void StartEdit()
        {
            // The panel must be loaded before ShowDialog, which blocks until the dialog closes.
            _citationInfoPanel.LoadCitationInfoType(_citeinfoType);
            this.StartPosition = FormStartPosition.CenterParent;

            // This runs before the dialog opens.
            if (EditStart != null)
            {
                EditStart(this, new EventArgs());
            }
            this.ShowDialog();
        }

        /// <summary>
        /// Start edit
        /// </summary>
        /// <param name="pt"></param>
        public void StartEdit(System.Drawing.Point pt)
        {
            _citationInfoPanel.LoadCitationInfoType(_citeinfoType);
            // Places the dialog 20 pixels right of and 10 pixels below the given point;
            // StartPosition is set to manual so the location is kept.
            this.StartPosition = FormStartPosition.Manual;
            this.Left = pt.X + 20;
            this.Top = pt.Y + 10;

            if (EditStart != null)
            {
                EditStart(this, new EventArgs());
            }
            this.ShowDialog();
        }

        /// <summary>
        /// IsChanged
        /// </summary>
        protected override bool IsChanged
        {
            get
            {
                string currentValue = string.Empty;
                // Reading this property replaces the stored citation with the panel's current
                // content, so ReturnValue reflects unsaved edits once IsChanged has been checked.
                _citeinfoType = _citationInfoPanel.SaveCitationInfoType();
                if (_citeinfoType != null)
                {
                    StringBuilder sb = new StringBuilder();
                    XmlTextWriter tmpWriter = new XmlTextWriter(new StringWriter(sb));
                    XmlSerializer sz = new XmlSerializer(typeof(citeinfoType));
                    sz.Serialize(tmpWriter, _citeinfoType);
                    tmpWriter.Close();
                    XmlDocument xmlDoc = new XmlDocument();
                    xmlDoc.LoadXml(sb.ToString());
                    currentValue = xmlDoc.InnerText;
                }
                // Only the concatenated text of all nodes is compared, so element names and empty
                // elements do not count as changes; a null citation on both sides compares as
                // empty and unchanged.
                return (string.Compare(_originalValue, currentValue) != 0);
            }
        }

        /// <summary>
        /// On Save
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected override void OnSave(object sender, EventArgs e)
        {
            _citeinfoType = _citationInfoPanel.SaveCitationInfoType();
            // Set on every save, whether or not the content differs from the original.
            _valueChanged = true;
            // Handle EndEdit event
            if (EditEnd != null)
                EditEnd(sender, e);
        }

        /// <summary>
        /// On Cancel
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected override void OnCancel(object sender, EventArgs e)
        {
            // A cancel leaves _citeinfoType as it was, including any value written by an earlier
            // IsChanged read.
            _valueChanged = false;
            // Handle EndEdit event
            if (EditEnd != null)
                EditEnd(sender, e);
        }

        /// <summary>
        /// On Help
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected override void OnHelp(object sender, EventArgs e)
        {
            // Handle Help event with prepared document key
            MetadataService.Instance.HelpHandler("citation_information_dialog_box");
        }

        private void _citationInfoPanel_MetadataElementSelected(object sender, MetadataElementSelectedEventArgs e)
        {
            // Clears the description panel when the service is missing or the element has no
            // descriptor, so no stale description stays visible.
            if (MetadataService.Instance != null && MetadataService.Instance.ElementDescriptors.ContainsKey(e.ElementName))
            {
                ElementDescriptor ed = MetadataService.Instance.ElementDescriptors[e.ElementName];
                _elementDescriptorViewer.SetDescriptor(ed);
            }
            else
            {
                _elementDescriptorViewer.ClearDescriptor();
            }
        }
    }
}
