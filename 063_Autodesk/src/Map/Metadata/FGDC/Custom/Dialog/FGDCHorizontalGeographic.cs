/*
 * Edits the geographic part of a horizontal coordinate system: a latitude resolution, a longitude
 * resolution and a unit chosen from a localized list. LoadData copies the text of the latres,
 * longres and geogunit elements into the three inputs. GetValue writes the current input text back
 * out as a new geograph element. When an input gains focus, the control raises DescriptorEvent
 * with the tag name of the element that input edits, so a host can show help for that field.
 */
using System;
using System.Windows.Forms;
using System.Xml;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    public class FGDCHorizontalGeographic : UserControl
    {
        private System.ComponentModel.IContainer components = null;
        private Label labelLatitudeResolution;
        private Label labelLongitudeResolution;
        private Label labelGeographicCoordinateUnits;
        private TextBox textBoxLatitudeResolution;
        private TextBox textBoxLongitudeResolution;
        private ComboBox comboBoxGeographicCoordinateUnits;
        private TableLayoutPanel tableLayoutPanelGeographic;

        /// <summary>
        /// Public delegate field, not an event. It stays null until a host assigns a handler, so
        /// each focus handler checks it before invoking.
        /// </summary>
        public EventHandler<DescriptorEventArgs> DescriptorEvent;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Text, sizes and positions come from this type's resource file. The table puts each label
        /// in column 0 and its input in column 1: latitude on row 1, longitude on row 2, units on
        /// row 3. Layout is suspended while the controls are added and resumed once at the end.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FGDCHorizontalGeographic));
            this.labelLatitudeResolution = new Label();
            this.labelLongitudeResolution = new Label();
            this.labelGeographicCoordinateUnits = new Label();
            this.textBoxLatitudeResolution = new TextBox();
            this.textBoxLongitudeResolution = new TextBox();
            this.comboBoxGeographicCoordinateUnits = new ComboBox();
            this.tableLayoutPanelGeographic = new TableLayoutPanel();
            this.tableLayoutPanelGeographic.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelLatitudeResolution
            // 
            resources.ApplyResources(this.labelLatitudeResolution, "labelLatitudeResolution");
            this.labelLatitudeResolution.Name = "labelLatitudeResolution";
            // 
            // labelLongitudeResolution
            // 
            resources.ApplyResources(this.labelLongitudeResolution, "labelLongitudeResolution");
            this.labelLongitudeResolution.Name = "labelLongitudeResolution";
            // 
            // labelGeographicCoordinateUnits
            // 
            resources.ApplyResources(this.labelGeographicCoordinateUnits, "labelGeographicCoordinateUnits");
            this.labelGeographicCoordinateUnits.Name = "labelGeographicCoordinateUnits";
            // 
            // textBoxLatitudeResolution
            // 
            resources.ApplyResources(this.textBoxLatitudeResolution, "textBoxLatitudeResolution");
            this.textBoxLatitudeResolution.Name = "textBoxLatitudeResolution";
            // 
            // textBoxLongitudeResolution
            // 
            resources.ApplyResources(this.textBoxLongitudeResolution, "textBoxLongitudeResolution");
            this.textBoxLongitudeResolution.Name = "textBoxLongitudeResolution";
            // 
            // comboBoxGeographicCoordinateUnits
            // 
            this.comboBoxGeographicCoordinateUnits.FormattingEnabled = true;
            resources.ApplyResources(this.comboBoxGeographicCoordinateUnits, "comboBoxGeographicCoordinateUnits");
            this.comboBoxGeographicCoordinateUnits.Name = "comboBoxGeographicCoordinateUnits";
            // 
            // tableLayoutPanelGeographic
            // 
            resources.ApplyResources(this.tableLayoutPanelGeographic, "tableLayoutPanelGeographic");
            this.tableLayoutPanelGeographic.Controls.Add(this.labelLatitudeResolution, 0, 1);
            this.tableLayoutPanelGeographic.Controls.Add(this.comboBoxGeographicCoordinateUnits, 1, 3);
            this.tableLayoutPanelGeographic.Controls.Add(this.textBoxLatitudeResolution, 1, 1);
            this.tableLayoutPanelGeographic.Controls.Add(this.labelGeographicCoordinateUnits, 0, 3);
            this.tableLayoutPanelGeographic.Controls.Add(this.textBoxLongitudeResolution, 1, 2);
            this.tableLayoutPanelGeographic.Controls.Add(this.labelLongitudeResolution, 0, 2);
            this.tableLayoutPanelGeographic.Name = "tableLayoutPanelGeographic";
            // 
            // FGDCHorizontalGeographic
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanelGeographic);
            this.Name = "FGDCHorizontalGeographic";
            this.tableLayoutPanelGeographic.ResumeLayout(false);
            this.tableLayoutPanelGeographic.PerformLayout();
            this.ResumeLayout(false);
        }

        public FGDCHorizontalGeographic()
        {
            InitializeComponent();

            // Clear makes sure only the seven localized unit names remain. BeginUpdate and
            // EndUpdate stop the list from redrawing once per added item.
            comboBoxGeographicCoordinateUnits.BeginUpdate();
            comboBoxGeographicCoordinateUnits.Items.Clear();
            comboBoxGeographicCoordinateUnits.Items.Add(
                ResourceMgr.Instance.GetString("HorizontalGeographic_DecimalDegrees"));
            comboBoxGeographicCoordinateUnits.Items.Add(
                ResourceMgr.Instance.GetString("HorizontalGeographic_DecimalMinutes"));
            comboBoxGeographicCoordinateUnits.Items.Add(
                ResourceMgr.Instance.GetString("HorizontalGeographic_DecimalSeconds"));
            comboBoxGeographicCoordinateUnits.Items.Add(
                ResourceMgr.Instance.GetString("HorizontalGeographic_DegreesAndDecimalMinutes"));
            comboBoxGeographicCoordinateUnits.Items.Add(
                ResourceMgr.Instance.GetString("HorizontalGeographic_DegreesMinutesAndDecimalSeconds"));
            comboBoxGeographicCoordinateUnits.Items.Add(
                ResourceMgr.Instance.GetString("HorizontalGeograhpic_Radians"));
            comboBoxGeographicCoordinateUnits.Items.Add(
                ResourceMgr.Instance.GetString("HorizontalGeograhpic_Grads"));
            comboBoxGeographicCoordinateUnits.EndUpdate();

            this.textBoxLatitudeResolution.Enter += new EventHandler(textBoxLatitudeResolution_Enter);
            this.textBoxLongitudeResolution.Enter += new EventHandler(textBoxLongitudeResolution_Enter);
            this.comboBoxGeographicCoordinateUnits.Enter += new EventHandler(comboBoxGeographicCoordinateUnits_Enter);
        }

        void comboBoxGeographicCoordinateUnits_Enter(object sender, EventArgs e)
        {
            // The key is the same tag name that LoadData reads and GetValue writes for this input.
            // The sender passed on is the control that received focus.
            DescriptorEventArgs args = new DescriptorEventArgs("geogunit");
            if (DescriptorEvent != null)
            {
                DescriptorEvent(sender, args);
            }
        }

        void textBoxLongitudeResolution_Enter(object sender, EventArgs e)
        {
            DescriptorEventArgs args = new DescriptorEventArgs("longres");
            if (DescriptorEvent != null)
            {
                DescriptorEvent(sender, args);
            }
        }

        void textBoxLatitudeResolution_Enter(object sender, EventArgs e)
        {
            DescriptorEventArgs args = new DescriptorEventArgs("latres");
            if (DescriptorEvent != null)
            {
                DescriptorEvent(sender, args);
            }
        }

        /// <summary>
        /// GetElementsByTagName searches all descendants, not just direct children. A field is
        /// filled only when exactly one matching element exists; with none, or with duplicates, the
        /// input keeps its current text. The unit text is assigned straight to the combo box Text
        /// and is not matched to an item index.
        /// </summary>
        public void LoadData(XmlElement geographElement)
        {
            XmlNodeList latresElements = geographElement.GetElementsByTagName("latres");
            if (latresElements != null && latresElements.Count == 1)
            {
                this.textBoxLatitudeResolution.Text = latresElements[0].InnerText;
            }

            XmlNodeList longresElements = geographElement.GetElementsByTagName("longres");
            if (longresElements != null && longresElements.Count == 1)
            {
                this.textBoxLongitudeResolution.Text = longresElements[0].InnerText;
            }

            XmlNodeList geogunitElements = geographElement.GetElementsByTagName("geogunit");
            if (geogunitElements != null && geogunitElements.Count == 1)
            {
                this.comboBoxGeographicCoordinateUnits.Text = geogunitElements[0].InnerText;
            }
        }

        public string GetDisplayName()
        {
            return ResourceMgr.Instance.GetString("Geographic1");
        }

        /// <summary>
        /// Builds a new geograph element in the root's owner document with latres, longres and
        /// geogunit children, in that order. All three are written even when an input is empty. The
        /// element is appended to rootElement, and rootElement itself is returned, so calling this
        /// twice on one root adds two geograph elements.
        /// </summary>
        public XmlElement GetValue(XmlElement rootElement)
        {
            XmlDocument owner = rootElement.OwnerDocument;

            XmlElement geographElement = owner.CreateElement("geograph");

            XmlElement latresElement = owner.CreateElement("latres");
            latresElement.InnerText = this.textBoxLatitudeResolution.Text;
            geographElement.AppendChild(latresElement);

            XmlElement longresElement = owner.CreateElement("longres");
            longresElement.InnerText = this.textBoxLongitudeResolution.Text;
            geographElement.AppendChild(longresElement);

            XmlElement geogunitElement = owner.CreateElement("geogunit");
            geogunitElement.InnerText = this.comboBoxGeographicCoordinateUnits.Text;
            geographElement.AppendChild(geogunitElement);

            rootElement.AppendChild(geographElement);

            return rootElement;
        }
    }
}
