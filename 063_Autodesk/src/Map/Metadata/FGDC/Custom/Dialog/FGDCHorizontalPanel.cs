/*
 * Edits one horizontal coordinate system XML element from a grid cell. LoadData takes the element
 * from the editing value, picks the geographic, planar or local sub-panel by the name of its first
 * child, and fills the four geodetic fields from a last child named "geodetic". SaveData empties
 * that element (or a clone of it), lets the chosen sub-panel write into it, then appends a freshly
 * built geodetic element. The radio button handlers swap the chosen sub-panel into the detail
 * area, and focus on any field raises MetadataElementSelected with the matching XML tag name.
 * LoadData must run before SaveData, because SaveData works on the _rootElement that LoadData
 * stores.
 */
using System;
using System.Windows.Forms;
using System.Xml;
using Autodesk.Map.Metadata.Common.UI;


namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    public class FGDCHorizontalPanel : UserControl
    {
        /// <summary>
        /// The three sub-panels are created in the constructor rather than by the designer, so
        /// Dispose releases them itself.
        /// </summary>
        private FGDCHorizontalGeographic ucGeographic;
        private FGDCHorizontalPlanar ucPlanar;
        private FGDCHorizontalLocal ucLocal;
        private DataGridViewCustomEditingValue _editValue;
        private DataGridViewCustomEditingValue _tmpeditValue;
        /// <summary>
        /// The element taken from the last LoadData call; SaveData(true) rewrites it in place, and
        /// SaveData(false) rewrites only a clone of it.
        /// </summary>
        private XmlElement _rootElement;
        /// <summary>
        /// Raised with an XML element name when a geodetic field gains focus or when a sub-panel
        /// reports a descriptor event.
        /// </summary>
        public event MetadataElementSelectedHanlder MetadataElementSelected;
        public FGDCHorizontalPanel()
        {
            InitializeComponent();
            // The combo boxes only offer localized suggestions; their Text stays free, and
            // LoadData and SaveData move whatever string is in it.
            comboBoxhorizdn.BeginUpdate();
            comboBoxhorizdn.Items.Clear();
            comboBoxhorizdn.Items.Add(ResourceMgr.Instance.GetString("HorizontalPanel_NorthAmericanDatum1927"));
            comboBoxhorizdn.Items.Add(ResourceMgr.Instance.GetString("HorizontalPanel_NorthAmericanDatum1983"));
            comboBoxhorizdn.EndUpdate();

            comboBoxellips.BeginUpdate();
            comboBoxellips.Items.Clear();
            comboBoxellips.Items.Add(ResourceMgr.Instance.GetString("HorizontalPanel_Clarke1866"));
            comboBoxellips.Items.Add(ResourceMgr.Instance.GetString("HorizontalPanel_GeodeticReferenceSystem80"));
            comboBoxellips.EndUpdate();

            TabIndex = 0;
            TabStop = true;
            SuspendLayout();            
            // The geodetic fields and the horizontal choice are each wrapped in an expandable page
            // with a fixed height, and both pages go into _etcContainer.
            ExpandablePage geodeticPage= new ExpandablePage ();
            geodeticPage.TabIndex        = 1;
            geodeticPage.TabStop        = true;
            geodeticPage.Text            = ResourceMgr.Instance.GetString("HorizontalInfo_Title_Geodetic");
            geodeticPage.Height = 131;
            _groupGeodetic.Dock = DockStyle.Fill;
            geodeticPage.Controls.Add(_groupGeodetic);

            ExpandablePage horizontalPage = new ExpandablePage();
            horizontalPage.TabIndex = 0;
            horizontalPage.TabStop = true;
            horizontalPage.Text = ResourceMgr.Instance.GetString("HorizontalInfo_Title_Horizontal");
            horizontalPage.Height = 470;
            _groupHorizontal.Dock = DockStyle.Fill;
            horizontalPage.Controls.Add(_groupHorizontal);

            _etcContainer.AddPage(geodeticPage);
            _etcContainer.AddPage(horizontalPage);
            _etcContainer.Dock      = DockStyle.Fill;
            _etcContainer.TabIndex  = 0;
            _etcContainer.TabStop   = true;
            ResumeLayout();

            comboBoxhorizdn.Enter += new EventHandler(comboBoxhorizdn_Enter);
            comboBoxellips.Enter += new EventHandler(comboBoxellips_Enter);
            textBoxsemiaxis.Enter += new EventHandler(textBoxsemiaxis_Enter);
            textBoxdenflat.Enter += new EventHandler(textBoxdenflat_Enter);
            ucGeographic = new FGDCHorizontalGeographic();
            // The planar sub-panel receives the shared navigator that sits in the header row; that
            // navigator is only visible while Planar is chosen.
            ucPlanar = new FGDCHorizontalPlanar(popupNavigatorPlanar);
            ucLocal = new FGDCHorizontalLocal();           
            // The planar sub-panel reports through ControlEnter and the other two through
            // DescriptorEvent, but all three are forwarded as MetadataElementSelected.
            ucGeographic.DescriptorEvent += new EventHandler<DescriptorEventArgs>(DescriptorEvent);
            ucPlanar.ControlEnter += new EventHandler<DescriptorEventArgs>(DescriptorEvent);
            ucLocal.DescriptorEvent += new EventHandler<DescriptorEventArgs>(DescriptorEvent);           
        }

        private void DescriptorEvent(Object sender, DescriptorEventArgs e)
        {
            FireMetadataElementSelected(e.Message);
        }

        /// <summary>
        /// Throws when the editing value holds no element. Setting a radio button's Checked here
        /// also fires its CheckedChanged handler, which places the matching sub-panel in the detail
        /// area.
        /// </summary>
        public void LoadData(DataGridViewCustomEditingValue editValue)
        {
            _editValue    = editValue;
            _tmpeditValue = editValue;            
            if (_tmpeditValue.EditValue != null)
            {
                XmlElement element = _tmpeditValue.EditValue as XmlElement;
                _rootElement = element;
                if (element.HasChildNodes)
                {
                    // Only the first child decides the kind, so at most one of these three
                    // branches matches for a given element.
                    if (element.FirstChild.Name == "geograph")
                    {
                        radioButtonGeographic.Checked = true;
                        ucGeographic.LoadData(element.FirstChild as XmlElement);                           
                    }
                    if (element.FirstChild.Name == "planar")
                    {
                        radioButtonPlanar.Checked = true;
                        // Planar gets every descendant "planar" element as a list, not only the
                        // first child, so it can hold several entries.
                        ucPlanar.LoadData(element.GetElementsByTagName("planar") as XmlNodeList);
                    }
                    if (element.FirstChild.Name == "local")
                    {
                        radioButtonLocal.Checked = true;
                        ucLocal.LoadData(element.FirstChild as XmlElement);
                    }

                    // When the first child is none of the three kinds, the panel falls back to
                    // Geographic.
                    if (!radioButtonGeographic.Checked && !radioButtonPlanar.Checked && !radioButtonLocal.Checked)
                    {
                        radioButtonGeographic.Checked = true;
                    }
                    
                    // Geodetic values are read only when "geodetic" is the last child.
                    // GetElementsByTagName searches all descendants, and a field is set only when
                    // exactly one match exists; zero or two matches leave the control's current
                    // text unchanged.
                    if (element.LastChild.Name == "geodetic")
                    {
                        XmlElement geodetic = element.LastChild as XmlElement;
                        if ((geodetic.GetElementsByTagName("horizdn") != null) && (geodetic.GetElementsByTagName("horizdn").Count == 1))
                        {
                            comboBoxhorizdn.Text = geodetic.GetElementsByTagName("horizdn")[0].InnerText;
                        }

                        if ((geodetic.GetElementsByTagName("ellips") != null) && (geodetic.GetElementsByTagName("ellips").Count == 1))
                        {
                            comboBoxellips.Text = geodetic.GetElementsByTagName("ellips")[0].InnerText;
                        }
                        if ((geodetic.GetElementsByTagName("semiaxis") != null) && (geodetic.GetElementsByTagName("semiaxis").Count == 1))
                        {
                            textBoxsemiaxis.Text = geodetic.GetElementsByTagName("semiaxis")[0].InnerText;
                        }
                        if ((geodetic.GetElementsByTagName("denflat") != null) && (geodetic.GetElementsByTagName("denflat").Count == 1))
                        {
                            textBoxdenflat.Text = geodetic.GetElementsByTagName("denflat")[0].InnerText;
                        }
                    }                       
                }
            }
            else
            {
                throw new Exception(ResourceMgr.Instance.GetString("NoRootException"));
            }
        }

        /// <summary>
        /// With real set to false the work is done on a clone, so _rootElement keeps its content;
        /// with true it is changed in place.
        /// </summary>
        public DataGridViewCustomEditingValue SaveData(bool real)
        {
            DataGridViewCustomEditingValue editValue = new DataGridViewCustomEditingValue();
            XmlElement element = null;
            if (real)
            {
                element = _rootElement;
            }
            else
            {
                element = _rootElement.Clone() as XmlElement;
            }
            // RemoveAll drops all children and attributes, so the result is rebuilt only from the
            // sub-panel and the four geodetic fields.
            element.RemoveAll();
            if (radioButtonGeographic.Checked)
            {
                editValue.DisplayValue = ucGeographic.GetDisplayName();
                editValue.EditValue = ucGeographic.GetValue(element) as object;
            }
            else if (radioButtonPlanar.Checked)
            {                
                editValue.DisplayValue = ucPlanar.GetDisplayName();
                editValue.EditValue = ucPlanar.GetValue(element) as object;
            }
            else if (radioButtonLocal.Checked)
            {             
                editValue.DisplayValue = ucLocal.GetDisplayName();
                editValue.EditValue = ucLocal.GetValue(element) as object;
            }
            else
            {
                editValue.DisplayValue = string.Empty;
            }

            // The display text is cleared whenever the sub-panel gave no element or one whose text
            // is empty.
            if ((editValue.EditValue == null) || (string.IsNullOrEmpty((editValue.EditValue as XmlElement).InnerText)))
            {
                editValue.DisplayValue = string.Empty;
            }

            // Geodetic is appended after the sub-panel call, so it follows anything that call
            // added to element, in the last-child position LoadData checks.
            XmlElement geodetic = element.OwnerDocument.CreateElement("geodetic");
            element.AppendChild(geodetic);
            // A field is written only when its text is not empty; the text is not trimmed, so a
            // value of spaces is still written.
            if (!comboBoxhorizdn.Text.Equals(string.Empty))
            {
                XmlElement horizdn = element.OwnerDocument.CreateElement("horizdn");                
                geodetic.AppendChild(horizdn);
                horizdn.InnerText = comboBoxhorizdn.Text;
            }
            if (!comboBoxellips.Text.Equals(string.Empty))
            {
                XmlElement ellips = element.OwnerDocument.CreateElement("ellips");
                geodetic.AppendChild(ellips);
                ellips.InnerText = comboBoxellips.Text;
            }
            if (!textBoxsemiaxis.Text.Equals(string.Empty))
            {
                XmlElement semiaxis = element.OwnerDocument.CreateElement("semiaxis");
                geodetic.AppendChild(semiaxis);
                semiaxis.InnerText = textBoxsemiaxis.Text;
            }
            if (!textBoxdenflat.Text.Equals(string.Empty))
            {
                XmlElement denflat = element.OwnerDocument.CreateElement("denflat");
                geodetic.AppendChild(denflat);
                denflat.InnerText = textBoxdenflat.Text;
            }
            // Whitespace-only content counts as no value. For example, if only semiaxis holds "
            // ", the element gets geodetic/semiaxis, but its trimmed InnerText is empty, so
            // EditValue and DisplayValue are cleared.
            if ((element == null) || (element.InnerText.Trim().Equals(string.Empty)))
            {
                editValue.EditValue = null;
                editValue.DisplayValue = string.Empty;
            }
            return editValue;
        }

        /// <summary>
        /// Clearing Panel2 removes the previous sub-panel without disposing it, so the same
        /// instances can be shown again later.
        /// </summary>
        private void LoadControl(Control control)
        {
            splitContainerDetail.Panel2.Controls.Clear();
            splitContainerDetail.Panel2.Controls.Add(control);
            control.Dock = DockStyle.Fill;
        }

        /// <summary>
        /// Does nothing when no handler is attached.
        /// </summary>
        private void FireMetadataElementSelected(String elementName)
        {
            if (MetadataElementSelected != null)
            {
                MetadataElementSelected(this, new MetadataElementSelectedEventArgs(elementName));
            }
        }
        private void radioButtonGeographic_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonGeographic.Checked)
            {
                LoadControl(ucGeographic);
                labelType.Text = ResourceMgr.Instance.GetString("Geographic1");
                // Column 1 of the header row holds the planar navigator; width 0 hides it, and the
                // planar handler widens it to 30.
                tableLayoutPanel1.ColumnStyles[1].Width = 0F;
                popupNavigatorPlanar.Visible = false;
                popupNavigatorPlanar.Enabled = false;
            }
        }

        private void radioButtonPlanar_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonPlanar.Checked)
            {
                // Runs each time Planar is chosen, before the planar sub-panel is shown.
                ucPlanar.AddItemToEmptyPlanarList();
                LoadControl(ucPlanar);
                popupNavigatorPlanar.Visible = true;
                popupNavigatorPlanar.Enabled = true;
                popupNavigatorPlanar.BringToFront();
                labelType.Text = ResourceMgr.Instance.GetString("Planar1");
                tableLayoutPanel1.ColumnStyles[1].Width = 30F;
            }
        }

        private void radioButtonLocal_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonLocal.Checked)
            {
                LoadControl(ucLocal);
                labelType.Text = ResourceMgr.Instance.GetString("Local1");
                tableLayoutPanel1.ColumnStyles[1].Width = 0F;
                popupNavigatorPlanar.Visible = false;
                popupNavigatorPlanar.Enabled = false;
            }
        }

        #region MetadataElementSelected      

        /// <summary>
        /// The names passed here are the same tag names SaveData writes under geodetic.
        /// </summary>
        private void textBoxsemiaxis_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("semiaxis");
        }

        private void textBoxdenflat_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("denflat");
        }

        private void comboBoxellips_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("ellips");
        }

        private void comboBoxhorizdn_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("horizdn");
        }
        #endregion MetadataElementSelected
        
        /// <summary>
        /// The sub-panels are disposed explicitly because only one of them is a child control at
        /// any time, and the others would not be released with this control.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            if (disposing)
            {
                if (ucGeographic != null) ucGeographic.Dispose();
                if (ucPlanar != null) ucPlanar.Dispose();
                if (ucLocal != null) ucLocal.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code        
        /// <summary>
        /// The middle header column starts at absolute width 0, so the navigator is hidden until
        /// Planar is chosen.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FGDCHorizontalPanel));
            this.radioButtonGeographic = new System.Windows.Forms.RadioButton();
            this.radioButtonPlanar = new System.Windows.Forms.RadioButton();
            this.radioButtonLocal = new System.Windows.Forms.RadioButton();
            this.textBoxdenflat = new System.Windows.Forms.TextBox();
            this.labelhorizdn = new System.Windows.Forms.Label();
            this.textBoxsemiaxis = new System.Windows.Forms.TextBox();
            this.labelellips = new System.Windows.Forms.Label();
            this.comboBoxellips = new System.Windows.Forms.ComboBox();
            this.labelsemiaxis = new System.Windows.Forms.Label();
            this.comboBoxhorizdn = new System.Windows.Forms.ComboBox();
            this.labeldenflat = new System.Windows.Forms.Label();
            this.groupBoxDetail = new System.Windows.Forms.Panel();
            this.splitContainerDetail = new System.Windows.Forms.SplitContainer();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.labelLine = new System.Windows.Forms.Label();
            this.labelType = new System.Windows.Forms.Label();
            this.popupNavigatorPlanar = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
            this._groupHorizontal = new System.Windows.Forms.TableLayoutPanel();
            this.panel1 = new System.Windows.Forms.Panel();
            this._groupGeodetic = new System.Windows.Forms.TableLayoutPanel();
            this._etcContainer = new Autodesk.Map.Metadata.Common.UI.ExpandableTabControl();
            this.groupBoxDetail.SuspendLayout();
            this.splitContainerDetail.Panel1.SuspendLayout();
            this.splitContainerDetail.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this._groupHorizontal.SuspendLayout();
            this.panel1.SuspendLayout();
            this._groupGeodetic.SuspendLayout();
            this.SuspendLayout();
            // 
            // radioButtonGeographic
            // 
            resources.ApplyResources(this.radioButtonGeographic, "radioButtonGeographic");
            this.radioButtonGeographic.Name = "radioButtonGeographic";
            this.radioButtonGeographic.UseVisualStyleBackColor = true;
            this.radioButtonGeographic.CheckedChanged += new System.EventHandler(this.radioButtonGeographic_CheckedChanged);
            // 
            // radioButtonPlanar
            // 
            resources.ApplyResources(this.radioButtonPlanar, "radioButtonPlanar");
            this.radioButtonPlanar.Name = "radioButtonPlanar";
            this.radioButtonPlanar.UseVisualStyleBackColor = true;
            this.radioButtonPlanar.CheckedChanged += new System.EventHandler(this.radioButtonPlanar_CheckedChanged);
            // 
            // radioButtonLocal
            // 
            resources.ApplyResources(this.radioButtonLocal, "radioButtonLocal");
            this.radioButtonLocal.Name = "radioButtonLocal";
            this.radioButtonLocal.UseVisualStyleBackColor = true;
            this.radioButtonLocal.CheckedChanged += new System.EventHandler(this.radioButtonLocal_CheckedChanged);
            // 
            // textBoxdenflat
            // 
            resources.ApplyResources(this.textBoxdenflat, "textBoxdenflat");
            this.textBoxdenflat.Name = "textBoxdenflat";
            // 
            // labelhorizdn
            // 
            resources.ApplyResources(this.labelhorizdn, "labelhorizdn");
            this.labelhorizdn.Name = "labelhorizdn";
            // 
            // textBoxsemiaxis
            // 
            resources.ApplyResources(this.textBoxsemiaxis, "textBoxsemiaxis");
            this.textBoxsemiaxis.Name = "textBoxsemiaxis";
            // 
            // labelellips
            // 
            resources.ApplyResources(this.labelellips, "labelellips");
            this.labelellips.Name = "labelellips";
            // 
            // comboBoxellips
            // 
            this.comboBoxellips.FormattingEnabled = true;
            resources.ApplyResources(this.comboBoxellips, "comboBoxellips");
            this.comboBoxellips.Name = "comboBoxellips";
            // 
            // labelsemiaxis
            // 
            resources.ApplyResources(this.labelsemiaxis, "labelsemiaxis");
            this.labelsemiaxis.Name = "labelsemiaxis";
            // 
            // comboBoxhorizdn
            // 
            this.comboBoxhorizdn.FormattingEnabled = true;
            resources.ApplyResources(this.comboBoxhorizdn, "comboBoxhorizdn");
            this.comboBoxhorizdn.Name = "comboBoxhorizdn";
            // 
            // labeldenflat
            // 
            resources.ApplyResources(this.labeldenflat, "labeldenflat");
            this.labeldenflat.Name = "labeldenflat";
            // 
            // groupBoxDetail
            // 
            this.groupBoxDetail.Controls.Add(this.splitContainerDetail);
            resources.ApplyResources(this.groupBoxDetail, "groupBoxDetail");
            this.groupBoxDetail.Name = "groupBoxDetail";
            // 
            // splitContainerDetail
            // 
            resources.ApplyResources(this.splitContainerDetail, "splitContainerDetail");
            this.splitContainerDetail.Name = "splitContainerDetail";
            // 
            // splitContainerDetail.Panel1
            // 
            this.splitContainerDetail.Panel1.Controls.Add(this.tableLayoutPanel1);
            this.splitContainerDetail.TabStop = false;
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 0F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.labelLine, 2, 0);
            this.tableLayoutPanel1.Controls.Add(this.labelType, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.popupNavigatorPlanar, 1, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // labelLine
            // 
            resources.ApplyResources(this.labelLine, "labelLine");
            this.labelLine.BackColor = System.Drawing.SystemColors.ControlDark;
            this.labelLine.MaximumSize = new System.Drawing.Size(0, 1);
            this.labelLine.Name = "labelLine";
            // 
            // labelType
            // 
            resources.ApplyResources(this.labelType, "labelType");
            this.labelType.Name = "labelType";
            // 
            // popupNavigatorPlanar
            // 
            this.popupNavigatorPlanar.BindingDataSource = null;
            this.popupNavigatorPlanar.DeleteEnabled = false;
            resources.ApplyResources(this.popupNavigatorPlanar, "popupNavigatorPlanar");
            this.popupNavigatorPlanar.Name = "popupNavigatorPlanar";
            this.popupNavigatorPlanar.Position = -1;
            this.popupNavigatorPlanar.TabStop = false;
            // 
            // _groupHorizontal
            // 
            resources.ApplyResources(this._groupHorizontal, "_groupHorizontal");
            this._groupHorizontal.Controls.Add(this.radioButtonLocal, 0, 2);
            this._groupHorizontal.Controls.Add(this.radioButtonPlanar, 0, 1);
            this._groupHorizontal.Controls.Add(this.radioButtonGeographic, 0, 0);
            this._groupHorizontal.Controls.Add(this.panel1, 0, 3);
            this._groupHorizontal.Name = "_groupHorizontal";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.groupBoxDetail);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // _groupGeodetic
            // 
            resources.ApplyResources(this._groupGeodetic, "_groupGeodetic");
            this._groupGeodetic.Controls.Add(this.textBoxdenflat, 1, 3);
            this._groupGeodetic.Controls.Add(this.labelhorizdn, 0, 0);
            this._groupGeodetic.Controls.Add(this.textBoxsemiaxis, 1, 2);
            this._groupGeodetic.Controls.Add(this.comboBoxhorizdn, 1, 0);
            this._groupGeodetic.Controls.Add(this.comboBoxellips, 1, 1);
            this._groupGeodetic.Controls.Add(this.labelellips, 0, 1);
            this._groupGeodetic.Controls.Add(this.labeldenflat, 0, 3);
            this._groupGeodetic.Controls.Add(this.labelsemiaxis, 0, 2);
            this._groupGeodetic.Name = "_groupGeodetic";
            // 
            // _etcContainer
            // 
            resources.ApplyResources(this._etcContainer, "_etcContainer");
            this._etcContainer.Name = "_etcContainer";
            // 
            // FGDCHorizontalPanel
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this._etcContainer);
            this.Controls.Add(this._groupGeodetic);
            this.Controls.Add(this._groupHorizontal);
            this.Name = "FGDCHorizontalPanel";
            this.groupBoxDetail.ResumeLayout(false);
            this.splitContainerDetail.Panel1.ResumeLayout(false);
            this.splitContainerDetail.ResumeLayout(false);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this._groupHorizontal.ResumeLayout(false);
            this._groupHorizontal.PerformLayout();
            this.panel1.ResumeLayout(false);
            this._groupGeodetic.ResumeLayout(false);
            this._groupGeodetic.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion Component Designer generated code

        #region "declare"
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel groupBoxDetail;
        private System.Windows.Forms.RadioButton radioButtonGeographic;
        private System.Windows.Forms.RadioButton radioButtonLocal;
        private System.Windows.Forms.RadioButton radioButtonPlanar;
        private System.Windows.Forms.TextBox textBoxdenflat;
        private System.Windows.Forms.TextBox textBoxsemiaxis;
        private System.Windows.Forms.ComboBox comboBoxellips;
        private System.Windows.Forms.ComboBox comboBoxhorizdn;
        private System.Windows.Forms.Label labeldenflat;
        private System.Windows.Forms.Label labelsemiaxis;
        private System.Windows.Forms.Label labelellips;
        private System.Windows.Forms.Label labelhorizdn;
        private Autodesk.Map.Metadata.Common.UI.PopupNavigator popupNavigatorPlanar;
        private TableLayoutPanel _groupHorizontal;
        private TableLayoutPanel _groupGeodetic;
        private ExpandableTabControl _etcContainer;
        private Panel panel1;
        private SplitContainer splitContainerDetail;
        private Label labelType;
        private Label labelLine;
        private TableLayoutPanel tableLayoutPanel1;
        #endregion "declare"
    }
}
