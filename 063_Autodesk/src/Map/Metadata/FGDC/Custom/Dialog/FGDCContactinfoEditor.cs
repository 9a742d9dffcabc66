using System;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;
using System.IO;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    /// <summary>
    /// Pop-up editor for a contact record. ValueChanged tells save from cancel, and ReturnValue
    /// gives the record after editing.
    /// </summary>
    public class FGDCContactinfoEditor : FGDCBaseEditor, 
        IPopupWindowCustomEditingHandler
    {
        /// <summary>
        /// Edit end
        /// </summary>
        public event EventHandler EditEnd;

        /// <summary>
        /// Edit start
        /// </summary>
        public event EventHandler EditStart;

        private FGDCContactinfoPanel _contactInfoPanel = new FGDCContactinfoPanel();
        private cntinfoType _contactInfoType;
        /// <summary>
        /// Stays empty when the editor is built with null, so a null record also saves as
        /// unchanged.
        /// </summary>
        private string _originalValue = string.Empty;
        private bool _valueChanged;
        private IContainer components = null;

        /// <summary>
        /// The default constructor.
        /// </summary>
        /// <param name="cntInfoType"></param>
        public FGDCContactinfoEditor(cntinfoType cntInfoType)
        {
            InitializeComponent();
            // Keep a reference to the original value
            _contactInfoType = cntInfoType;
            if (_contactInfoType != null)
            {
                StringBuilder stringBuilder = new StringBuilder();
                XmlTextWriter xmlTextWriter = new XmlTextWriter(new StringWriter(stringBuilder));
                XmlSerializer serializeType = new XmlSerializer(typeof(cntinfoType));

                serializeType.Serialize(xmlTextWriter, _contactInfoType);
                xmlTextWriter.Close();

                XmlDocument xmlDocument = new XmlDocument();
                xmlDocument.LoadXml(stringBuilder.ToString());
                // Only the joined text of all nodes is kept. Element names and attributes play no
                // part in the change check.
                _originalValue = xmlDocument.InnerText;
            }
            _contactInfoPanel.Dock = DockStyle.Fill;
            _contactInfoPanel.MetadataElementSelected += new
                MetadataElementSelectedHanlder(
                this._contactInfoPanel_MetadataElementSelected);
            Controls.Add(_contactInfoPanel);
            Size = new Size(525, 680);
            //reset the size of the splitter.
            if (_spEditor.Height > 108)
            {
                // Keeps the lower pane 108 pixels tall. This is skipped when the editor is no
                // taller than that.
                _spEditor.SplitterDistance = _spEditor.Height - 108;
            }
        }

        /// <summary>
        /// Determine whether the value has changed.
        /// </summary>
        public bool ValueChanged
        {
            get
            {
                return _valueChanged;
            }
        }

        /// <summary>
        /// Get the string value to display.
        /// </summary>
        public string DisplayValue
        {
            get
            {
                return _contactInfoPanel.DisplayValue;
            }
        }

        /// <summary>
        /// The object instance value to return.
        /// </summary>
        public object ReturnValue
        {
            get
            {
                // This is updated by OnSave and also by every read of IsChanged. After a cancel it
                // is still the record passed in, unless IsChanged was read.
                return _contactInfoType;
            }
        }

        #region FGDCBaseEditor Override

        /// <summary>
        /// Get the editor control
        /// </summary>
        /// <returns></returns>
        protected override Control EditorControl
        {
            get
            {
                return _contactInfoPanel;
            }
        }

        /// <summary>
        /// Invoked when "StartEdit" is raised.
        /// </summary>
        public void StartEdit()
        {
            _contactInfoPanel.LoadContactInfoType(_contactInfoType);
            this.StartPosition = FormStartPosition.CenterParent;
            // EditStart is raised before ShowDialog, which blocks until the dialog closes.
            if (EditStart != null)
                EditStart(this, new EventArgs());
            ShowDialog();
        }

        /// <summary>
        /// Determine if the value has been changed by user.
        /// </summary>
        protected override bool IsChanged
        {
            get
            {
                // Retrieve the current ContactInfo value from the input panel
                string currentValue = string.Empty;
                // Reading this property replaces the held record with the panel's current content.
                _contactInfoType = _contactInfoPanel.SaveContactInfoType();

                // See if the value has changed
                if (_contactInfoType != null)
                {
                    StringBuilder stringBuilder = new StringBuilder();
                    XmlTextWriter xmlTextWriter = new XmlTextWriter(
                        new StringWriter(stringBuilder));
                    XmlSerializer serializeType = new XmlSerializer(typeof(cntinfoType));

                    serializeType.Serialize(xmlTextWriter, _contactInfoType);
                    xmlTextWriter.Close();

                    XmlDocument xmlDocument = new XmlDocument();
                    xmlDocument.LoadXml(stringBuilder.ToString());
                    currentValue = xmlDocument.InnerText;
                }
                // The comparison is ordinal and case-sensitive. A null record gives an empty
                // string, which counts as unchanged only if the original was null too.
                return (string.Compare(_originalValue, currentValue, false) != 0);
            }
        }

        /// <summary>
        /// Handle "save" event.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected override void OnSave(object sender, EventArgs e)
        {
            // The client is retrieving the value, so save the value in this panel.
            _contactInfoType = _contactInfoPanel.SaveContactInfoType();
            // Set on any save, even when the content is the same as the original. Use IsChanged
            // for a content check.
            _valueChanged = true;
            if (EditEnd != null)
                EditEnd(sender, e);
        }

        /// <summary>
        /// Handle "cancel" event.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected override void OnCancel(object sender, EventArgs e)
        {
            _valueChanged = false;
            if (EditEnd != null)
                EditEnd(sender, e);
        }

        /// <summary>
        /// Handle "Help" event.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected override void OnHelp(object sender, EventArgs e)
        {
            MetadataService.Instance.HelpHandler(
                "contact_information_dialog_box");
        }
        #endregion

        private void _contactInfoPanel_MetadataElementSelected(object sender,
            MetadataElementSelectedEventArgs e)
        {
            // An element name with no descriptor, or no service instance, clears the viewer so
            // that no stale help stays shown.
            if (MetadataService.Instance != null &&
                MetadataService.Instance.ElementDescriptors.ContainsKey(
                e.ElementName))
            {
                ElementDescriptor el = MetadataService.Instance.ElementDescriptors[
                    e.ElementName];
                _elementDescriptorViewer.SetDescriptor(el);
            }
            else
            {
                _elementDescriptorViewer.ClearDescriptor();
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(FGDCContactinfoEditor));
            this.SuspendLayout();
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Name = "FGDCContactinfoEditor";
            this.ResumeLayout(false);
        }
    }
}
