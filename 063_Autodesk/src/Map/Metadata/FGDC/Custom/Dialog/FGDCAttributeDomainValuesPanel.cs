/*
 * Edits one attribute domain value block stored in a DataGridViewCustomEditingValue. The user
 * picks one of four domain kinds with radio buttons, and each kind has its own panel of text
 * boxes. LoadAttributeDomainType deserializes the edit value into an attrdomvType and picks the
 * kind from the runtime type of its first item. It fills the matching boxes and binds the
 * enumerated rows to the navigator. SaveAttributeDomainType later builds a fresh attrdomvType from
 * the checked kind and writes it back into that same edit value, so a load must come before any
 * save. Whenever a field gets focus, the panel raises MetadataElementSelected with that field's
 * element name.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using System.Xml;

using Autodesk.Map.Metadata.Common.UI;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    /// <summary>
    /// A user control whose radio buttons and domain panels sit inside a single expandable page.
    /// The constructor builds that page around the layout that InitializeComponent creates.
    /// </summary>
    public class FGDCAttributeDomainValuesPanel : UserControl
    {
        #region Private Variables
        /// <summary>
        /// Backing delegate for MetadataElementSelected. The event accessors swap it with
        /// compare-and-exchange instead of a lock.
        /// </summary>
        private MetadataElementSelectedHanlder _metadataElementSelected;       
        /// <summary>
        /// Set by LoadAttributeDomainType and written back by SaveAttributeDomainType. Saving
        /// dereferences it, so a load has to happen first.
        /// </summary>
        private DataGridViewCustomEditingValue _editValue;
        /// <summary>
        /// Working model of the domain being edited. Load fills it from the edit value, and each
        /// save replaces it with a new instance before filling it.
        /// </summary>
        private attrdomvType _attrdomvType;
        /// <summary>
        /// Rows bound to the navigator for the enumerated kind. After BindEnumeratedDomain it holds
        /// at least one row, which the delete handler relies on.
        /// </summary>
        private List<edomType> _enumeratedList;

        #endregion

        #region Designer Variables
        /// <summary>
        /// Container for designer components, disposed in Dispose when present.
        /// </summary>
        private IContainer components;
        private PopupNavigator navigatorEnumerationDomain;
        private TableLayoutPanel tableLayoutPanel4;
        private TextBox textBoxValue;
        private TextBox textBoxValueDefinitionSource;
        private Label labelValueDefinitionSource;
        private Label labelValue;
        private Label labelValueDefinition;
        private TextBox textBoxValueDefinition;
        private TableLayoutPanel tableLayoutPanel6;
        private TextBox textBoxResource;
        private Label labelName;
        private TextBox textBoxName;
        private Label labelResource;
        private TableLayoutPanel tableLayoutPanel5;
        private Label label1;
        private TextBox textBoxUnrepresentableDomain;
        private TableLayoutPanel tableLayoutPanel3;
        private Label labelMinimum;
        private Label labelMaximum;
        private TextBox textBoxMinimum;
        private TextBox textBoxUnitsofMeasure;
        private TextBox textBoxMaximum;
        private Label labelMeasurementResolution;
        private Label labelUnitsofMeasure;
        private TextBox textBoxMeasurementResolution;
        private RadioButton radioButtonUnrepresentable;
        private RadioButton radioButtonEnumerated;
        private RadioButton radioButtonCodeset;
        private RadioButton radioButtonRange;
        private Panel _groupAttributeDVs;
        private TableLayoutPanel tableLayoutPanel1;
        private Panel _domainTypePanel;
        private ExpandableTabControl _etcContainer;
        private Panel groupBoxRangeDomain;
        private SplitContainer splitContainer1;
        private Label label2;
        private Label label7;
        private Panel groupBoxEnumeratedDomain;
        private SplitContainer splitContainer2;
        private Label label3;
        private Label label4;
        private Panel groupBoxUnrepresentableDomain;
        private SplitContainer splitContainer3;
        private Label label5;
        private Label label6;
        private Panel groupBoxCodesetDomain;
        private SplitContainer splitContainer4;
        private Label label8;
        private Label label9;
        private TableLayoutPanel tableLayoutPanelEnumerated;
        private TableLayoutPanel tableLayoutPanelUnrepresentable;
        private TableLayoutPanel tableLayoutPanelRange;
        private TableLayoutPanel tableLayoutPanelCodeset;
        #endregion

        #region Public Methods
        /// <summary>
        /// Both accessors read the current delegate and build a combined or reduced copy. They
        /// install the copy only if the field still holds what was read, and retry otherwise, so
        /// concurrent subscribe and unsubscribe calls don't overwrite each other.
        /// </summary>
        public event MetadataElementSelectedHanlder MetadataElementSelected
        {
            add
            {
                MetadataElementSelectedHanlder currentHanlder = _metadataElementSelected;
                MetadataElementSelectedHanlder orignHanlder;
                do
                {
                    orignHanlder = currentHanlder;
                    MetadataElementSelectedHanlder newHanlder = (MetadataElementSelectedHanlder)Delegate.Combine(orignHanlder,
                        value);
                    // CompareExchange returns the value it found. The loop ends when that value
                    // equals the one the new delegate was built from, which means the swap took
                    // effect.
                    currentHanlder = Interlocked.CompareExchange(ref _metadataElementSelected, newHanlder, orignHanlder);
                } while (currentHanlder != orignHanlder);
            }
            remove
            {
                MetadataElementSelectedHanlder currentHanlder = _metadataElementSelected;
                MetadataElementSelectedHanlder orignHanlder;
                do
                {
                    orignHanlder = currentHanlder;
                    MetadataElementSelectedHanlder newHanlder = (MetadataElementSelectedHanlder)Delegate.Remove(orignHanlder,
                        value);
                    currentHanlder = Interlocked.CompareExchange(ref _metadataElementSelected, newHanlder, orignHanlder);
                } while (currentHanlder != orignHanlder);
            }
        }

        /// <summary>
        /// Runs InitializeComponent first, because every step below uses controls it creates. It
        /// then wraps the radio-button group in a page and stacks the four domain panels in one
        /// host. It also attaches focus handlers that report element names.
        /// </summary>
        public FGDCAttributeDomainValuesPanel()
        {
            InitializeComponent();
            this.TabIndex = 0;
            this.TabStop = true;
            this.SuspendLayout();
            //
            // First panel of _etcContainer
            //
            ExpandablePage ep1 = new ExpandablePage();

            ep1.TabIndex = 0;
            ep1.TabStop = true;
            ep1.Text = ResourceMgr.Instance.GetString("AttributeDomainValues_Title_AttributeDomainValues");
            // Fixed pixel height of the single expandable page holding the kind selector and the
            // domain panels.
            ep1.Height = 262;
                    
            // The group fills the page, so the page's height decides how much room the domain
            // panels get.
            _groupAttributeDVs.Dock = DockStyle.Fill;
            ep1.Controls.Add(_groupAttributeDVs);        
            this._etcContainer.AddPage(ep1);

            this._etcContainer.Dock = DockStyle.Fill;
            this._etcContainer.TabIndex = 0;
            this._etcContainer.TabStop = true;
            this.ResumeLayout();            
        
            // Adding these panels here moves them out of the user control, where
            // InitializeComponent placed them, because a control has only one parent. All four
            // fill the same host, so visibility and z-order decide which one shows.
            _domainTypePanel.Controls.Add(groupBoxEnumeratedDomain);
            _domainTypePanel.Controls.Add(groupBoxRangeDomain);
            _domainTypePanel.Controls.Add(groupBoxCodesetDomain);
            _domainTypePanel.Controls.Add(groupBoxUnrepresentableDomain);
            groupBoxEnumeratedDomain.Dock = DockStyle.Fill;
            groupBoxRangeDomain.Dock = DockStyle.Fill;
            groupBoxCodesetDomain.Dock = DockStyle.Fill;
            groupBoxUnrepresentableDomain.Dock = DockStyle.Fill;

            // The delete handler chooses between removing the current row and clearing the last
            // remaining one.
            navigatorEnumerationDomain.DeletingItem += new EventHandler(navigatorEnumerationDomain_DeletingItem);
            textBoxValue.Enter += new EventHandler(textBoxValue_Enter);
            textBoxValueDefinition.Enter += new EventHandler(textBoxValueDefinition_Enter);
            textBoxValueDefinitionSource.Enter += new EventHandler(textBoxValueDefinitionSource_Enter);
            textBoxMinimum.Enter += new EventHandler(textBoxMinimum_Enter);
            textBoxMaximum.Enter += new EventHandler(textBoxMaximum_Enter);
            textBoxUnitsofMeasure.Enter += new EventHandler(textBoxUnitsofMeasure_Enter);
            textBoxMeasurementResolution.Enter += new EventHandler(textBoxMeasurementResolution_Enter);
            textBoxName.Enter += new EventHandler(textBoxName_Enter);
            textBoxResource.Enter += new EventHandler(textBoxResource_Enter);
            textBoxUnrepresentableDomain.Enter += new EventHandler(textBoxUnrepresentableDomain_Enter);
        }

        /// <summary>
        /// Each Enter handler below passes one fixed element name for the box that just got focus,
        /// so subscribers learn which element is being edited.
        /// </summary>
        private void textBoxUnrepresentableDomain_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("udom");
        }

        private void textBoxResource_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("codesets");
        }

        private void textBoxName_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("codesetn");
        }

        private void textBoxMeasurementResolution_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("attrmres");
        }

        private void textBoxUnitsofMeasure_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("attrunit");
        }

        private void textBoxMaximum_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("rdommax");
        }

        private void textBoxMinimum_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("rdommin");
        }

        private void textBoxValueDefinitionSource_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("edomvds");
        }

        private void textBoxValueDefinition_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("edomvd");
        }

        private void textBoxValue_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("edomv");
        }

        /// <summary>
        /// The four CheckedChanged handlers act only when their own button becomes checked. The
        /// button being unchecked at the same moment also raises the event but fails the Checked
        /// test. Each handler brings its panel to the front and hides the other three.
        /// </summary>
        private void radioButtonEnumerated_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonEnumerated.Checked)
            {
                groupBoxEnumeratedDomain.BringToFront();
                groupBoxEnumeratedDomain.Visible = true;
                groupBoxRangeDomain.Visible = false;
                groupBoxCodesetDomain.Visible = false;
                groupBoxUnrepresentableDomain.Visible = false;
            }
        }

        private void radioButtonRange_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonRange.Checked)
            {
                groupBoxRangeDomain.BringToFront();
                groupBoxEnumeratedDomain.Visible = false;
                groupBoxRangeDomain.Visible = true;
                groupBoxCodesetDomain.Visible = false;
                groupBoxUnrepresentableDomain.Visible = false;
            }
        }

        private void radioButtonCodeset_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonCodeset.Checked)
            {
                groupBoxCodesetDomain.BringToFront();
                groupBoxEnumeratedDomain.Visible = false;
                groupBoxRangeDomain.Visible = false;
                groupBoxCodesetDomain.Visible = true;
                groupBoxUnrepresentableDomain.Visible = false;
            }
        }

        private void radioButtonUnrepresentable_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonUnrepresentable.Checked)
            {
                groupBoxUnrepresentableDomain.BringToFront();
                groupBoxEnumeratedDomain.Visible = false;
                groupBoxRangeDomain.Visible = false;
                groupBoxCodesetDomain.Visible = false;
                groupBoxUnrepresentableDomain.Visible = true;
            }
        }

        /// <summary>
        /// The bound list never drops below one row. With two or more rows the navigator removes
        /// the current one. With exactly one, that row's fields are set to null and its text boxes
        /// are emptied, so the navigator still has an item for the bindings.
        /// </summary>
        private void navigatorEnumerationDomain_DeletingItem(object sender, EventArgs e)
        {
            if (_enumeratedList.Count > 1)
            {
                navigatorEnumerationDomain.RemovesCurrent();
            }
            else
            {
                _enumeratedList[0].edomv = null;
                _enumeratedList[0].edomvd = null;
                _enumeratedList[0].edomvds = null;
                // The boxes are cleared directly because the row was changed underneath the
                // bindings rather than through them.
                textBoxValue.Text = "";
                textBoxValueDefinition.Text = "";
                textBoxValueDefinitionSource.Text = "";
            }
        }

        /// <summary>
        /// Copies each non-null entry into a new edomType, so later edits don't touch the
        /// deserialized Items array. Each entry is cast to edomType. A row is dropped only when all
        /// three fields equal the empty string: {"", "", ""} is skipped, but {null, null, null} is
        /// kept because null differs from "". A null or empty array gives an empty list.
        /// </summary>
        private List<edomType> ArrayToList(object[] array)
        {
            List<edomType> list = new List<edomType>();
            if (array == null || array.Length <= 0)
            {
                return list;
            }

            for (int i = 0; i < array.Length; i++)
            {
                if (array[i] != null)
                {
                    edomType edom = new edomType();
                    edom.edomv = ((edomType)array[i]).edomv;
                    edom.edomvd = ((edomType)array[i]).edomvd;
                    edom.edomvds = ((edomType)array[i]).edomvds;
                    if (edom.edomv != "" || edom.edomvd != "" || edom.edomvds != "")
                        list.Add(edom);
                }
            }

            return list;
        }

        /// <summary>
        /// Returns null for a null or empty list, and also when no row has any non-null, non-empty
        /// field. That null later makes SaveAttributeDomainType clear the whole edit value. Kept
        /// rows are copied, with each field passed through Helper.ValidateString. Example: rows
        /// ("a", "", null) and ("", "", null) give a one-element array.
        /// </summary>
        private edomType[] ListToArray(List<edomType> list)
        {
            if (list == null || list.Count <= 0)
            {
                return null;
            }

            List<edomType> temp = new List<edomType>();
            if (list.Count > 0)
            {
                for (int i = 0; i < list.Count; i++)
                {
                    // && binds tighter than ||, so a row passes when any one of its three fields
                    // is both non-null and non-empty.
                    if (list[i].edomv != "" && list[i].edomv != null || (list[i].edomvd != "" && list[i].edomvd != null || list[i].edomvds != "" && list[i].edomvds != null))
                    {
                        edomType et = new edomType();
                        et.edomv = list[i].edomv;
                        et.edomvd = list[i].edomvd;
                        et.edomvds = list[i].edomvds;
                        temp.Add(et);
                    }
                }
            }

            // Filtering is done in a temporary list first, so the array can be sized exactly to
            // the rows kept.
            edomType[] array = null;
            if (temp.Count > 0)
            {
                array = new edomType[temp.Count];
                for (int i = 0; i < temp.Count; i++)
                {
                    array[i] = new edomType();
                    array[i].edomv = Helper.ValidateString(temp[i].edomv);
                    array[i].edomvd = Helper.ValidateString(temp[i].edomvd);
                    array[i].edomvds = Helper.ValidateString(temp[i].edomvds);
                }
            }
            return array;
        }
        #endregion

        #region LoadDomain

        /// <summary>
        /// Has to run after a Load method has set _enumeratedList, so that the navigator picks up
        /// the freshly loaded rows. LoadAttributeDomainType calls it on every load, whatever the
        /// domain kind.
        /// </summary>
        private void BindEnumeratedDomain()
        {
            // The bind mappings are added only once, on the first load; the data source is set on
            // every load. A row is seeded when the list is empty so the navigator has a current
            // item for the text boxes to bind to.
            if (_enumeratedList == null || _enumeratedList.Count == 0)
            {
                _enumeratedList = new List<edomType>();
                edomType edomtype = new edomType();
                _enumeratedList.Add(edomtype);
            }

            if (navigatorEnumerationDomain.BindingDataSource == null)
            {
                navigatorEnumerationDomain.BindingDataSource = _enumeratedList;
                navigatorEnumerationDomain.AddBindMapping(textBoxValue, "Text", "edomv");
                navigatorEnumerationDomain.AddBindMapping(textBoxValueDefinition, "Text", "edomvd");
                navigatorEnumerationDomain.AddBindMapping(textBoxValueDefinitionSource, "Text", "edomvds");
            }
            else
            {
                navigatorEnumerationDomain.BindingDataSource = _enumeratedList;
            }
        }

        /// <summary>
        /// Sets the display text to the enumerated kind name and shows the enumerated panel. It
        /// then converts the stored items into the working list, which stays unbound until
        /// BindEnumeratedDomain runs.
        /// </summary>
        private void LoadEnumeratedDomain()
        {
            _editValue.DisplayValue = ResourceMgr.Instance.GetString("EnumeratedDomain");

            // Checking the button raises CheckedChanged, which toggles the same panels. The
            // explicit settings below still apply when the button was already checked and no event
            // fires.
            radioButtonEnumerated.Checked = true;
            groupBoxEnumeratedDomain.BringToFront();
            groupBoxEnumeratedDomain.Visible = true;
            groupBoxRangeDomain.Visible = false;
            groupBoxCodesetDomain.Visible = false;
            groupBoxUnrepresentableDomain.Visible = false;

            // An empty Items array, as set for new or unrecognized data, gives an empty list here.
            // BindEnumeratedDomain then adds one blank row to it.
            _enumeratedList = ArrayToList(_attrdomvType.Items);
        }

        /// <summary>
        /// Shows the range panel and fills its four boxes from the first item, cast to rdomType.
        /// Only the first item is read. Boxes of the other kinds keep their earlier text, and
        /// saving reads only the boxes of the checked kind.
        /// </summary>
        private void LoadRangeDomain()
        {
            _editValue.DisplayValue = ResourceMgr.Instance.GetString("RangeDomain");

            radioButtonRange.Checked = true;
            groupBoxRangeDomain.BringToFront();
            groupBoxEnumeratedDomain.Visible = false;
            groupBoxRangeDomain.Visible = true;
            groupBoxCodesetDomain.Visible = false;
            groupBoxUnrepresentableDomain.Visible = false;

            if (_attrdomvType.Items[0] != null)
            {
                textBoxMinimum.Text = ((rdomType)_attrdomvType.Items[0]).rdommin;
                textBoxMaximum.Text = ((rdomType)_attrdomvType.Items[0]).rdommax;
                textBoxUnitsofMeasure.Text = ((rdomType)_attrdomvType.Items[0]).attrunit;
                double d;
                // The resolution is shown only when attrmresSpecified is set and the text parses
                // as a double in the current culture. Otherwise the box is cleared.
                if (((rdomType)_attrdomvType.Items[0]).attrmresSpecified && double.TryParse(((rdomType)_attrdomvType.Items[0]).attrmres, out d))
                {
                    textBoxMeasurementResolution.Text = ((rdomType)_attrdomvType.Items[0]).attrmres;
                }
                else
                {
                    textBoxMeasurementResolution.Text = "";
                }
            }
        }

        /// <summary>
        /// Shows the codeset panel and fills the name and resource boxes from the first item, cast
        /// to codesetdType.
        /// </summary>
        private void LoadCodesetDomain()
        {
            _editValue.DisplayValue = ResourceMgr.Instance.GetString("CodesetDomain");

            radioButtonCodeset.Checked = true;
            groupBoxCodesetDomain.BringToFront();
            groupBoxEnumeratedDomain.Visible = false;
            groupBoxRangeDomain.Visible = false;
            groupBoxCodesetDomain.Visible = true;
            groupBoxUnrepresentableDomain.Visible = false;

            if (_attrdomvType.Items[0] != null)
            {
                textBoxName.Text = ((codesetdType)_attrdomvType.Items[0]).codesetn;
                textBoxResource.Text = ((codesetdType)_attrdomvType.Items[0]).codesets;
            }
        }

        /// <summary>
        /// Shows the unrepresentable panel and puts the first item, cast to string, into its single
        /// box.
        /// </summary>
        private void LoadUnrepresentableDomain()
        {
            _editValue.DisplayValue = ResourceMgr.Instance.GetString("UnrepresentableDomain");

            radioButtonUnrepresentable.Checked = true;
            groupBoxUnrepresentableDomain.BringToFront();
            groupBoxEnumeratedDomain.Visible = false;
            groupBoxRangeDomain.Visible = false;
            groupBoxCodesetDomain.Visible = false;
            groupBoxUnrepresentableDomain.Visible = true;

            if (_attrdomvType.Items[0] != null)
            {
                textBoxUnrepresentableDomain.Text = (string)_attrdomvType.Items[0];
            }
        }
        #endregion

        #region Save
        /// <summary>
        /// Reads back the navigator's data source, which holds the rows the bound text boxes
        /// edited. It converts them to an array that is null when no row has content.
        /// </summary>
        private void SaveEnumeratedDomain()
        {
            _editValue.DisplayValue = ResourceMgr.Instance.GetString("EnumeratedDomain");

            _enumeratedList = (List<edomType>)navigatorEnumerationDomain.BindingDataSource;
            _attrdomvType.Items = ListToArray(_enumeratedList);
        }

        /// <summary>
        /// When all four boxes are exactly empty, Items becomes null and the whole edit value is
        /// cleared. Whitespace counts as content. Otherwise it stores one rdomType. The resolution
        /// is stored, with attrmresSpecified set, only if it parses as a double in the current
        /// culture. For example "0.5" is kept, while "abc" is dropped and the other three fields
        /// are still saved.
        /// </summary>
        private void SaveRangeDomain()
        {
            _editValue.DisplayValue = ResourceMgr.Instance.GetString("RangeDomain");

            if (textBoxMaximum.Text == "" && textBoxMinimum.Text == "" && textBoxUnitsofMeasure.Text == "" && textBoxMeasurementResolution.Text == "")
            {
                _attrdomvType.Items = null;
                return;
            }

            _attrdomvType.Items = new rdomType[1];
            _attrdomvType.Items[0] = new rdomType();

            ((rdomType)_attrdomvType.Items[0]).rdommin = Helper.ValidateString(textBoxMinimum.Text);
            ((rdomType)_attrdomvType.Items[0]).rdommax = Helper.ValidateString(textBoxMaximum.Text);
            ((rdomType)_attrdomvType.Items[0]).attrunit = Helper.ValidateString(textBoxUnitsofMeasure.Text);
            double d;
            if (double.TryParse(textBoxMeasurementResolution.Text, out d))
            {
                ((rdomType)_attrdomvType.Items[0]).attrmresSpecified = true;
                ((rdomType)_attrdomvType.Items[0]).attrmres = Helper.ValidateString(textBoxMeasurementResolution.Text);
            }
        }

        /// <summary>
        /// Both boxes exactly empty means no domain, so Items is null. Otherwise one codesetdType
        /// holds both validated strings.
        /// </summary>
        private void SaveCodesetDomain()
        {
            _editValue.DisplayValue = ResourceMgr.Instance.GetString("CodesetDomain");

            if (textBoxName.Text == "" && textBoxResource.Text == "")
            {
                _attrdomvType.Items = null;
                return;
            }

            _attrdomvType.Items = new codesetdType[1];
            _attrdomvType.Items[0] = new codesetdType();

            ((codesetdType)_attrdomvType.Items[0]).codesetn = Helper.ValidateString(textBoxName.Text);
            ((codesetdType)_attrdomvType.Items[0]).codesets = Helper.ValidateString(textBoxResource.Text);
        }

        /// <summary>
        /// An exactly empty box means no domain, so Items is null. Otherwise a one-element string
        /// array holds the validated text.
        /// </summary>
        private void SaveUnrepresentableDomain()
        {
            _editValue.DisplayValue = ResourceMgr.Instance.GetString("UnrepresentableDomain");

            if (textBoxUnrepresentableDomain.Text == "")
            {
                _attrdomvType.Items = null;
                return;
            }

            _attrdomvType.Items = new string[1];
            _attrdomvType.Items[0] = Helper.ValidateString(textBoxUnrepresentableDomain.Text);
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Invokes the subscribers synchronously on the calling thread, passing this panel as the
        /// sender. Without subscribers it does nothing.
        /// </summary>
        private void FireMetadataElementSelected(string elementName)
        {
            if (_metadataElementSelected != null)
            {
                _metadataElementSelected(this, new MetadataElementSelectedEventArgs(
                    elementName));
            }
        }

        /// <summary>
        /// Stores the edit value and deserializes it. It picks the kind from the runtime type of
        /// the first item only. A missing model, a null or empty Items array, or an unrecognized
        /// first item resets Items to empty and shows the enumerated kind. For example, [rdomType]
        /// loads the range panel, and [] gives the enumerated panel with one blank row. Binding and
        /// the event follow in every case.
        /// </summary>
        public void LoadAttributeDomainType(DataGridViewCustomEditingValue editValue)
        {
            this._editValue = editValue;
            _attrdomvType = (attrdomvType)Helper.Deserialize(editValue, typeof(attrdomvType));

            if (_attrdomvType != null && _attrdomvType.Items != null && _attrdomvType.Items.Length > 0)
            {
                if (_attrdomvType.Items[0] is edomType)
                {
                    LoadEnumeratedDomain();
                }
                else if (_attrdomvType.Items[0] is rdomType)
                {
                    LoadRangeDomain();
                }
                else if (_attrdomvType.Items[0] is codesetdType)
                {
                    LoadCodesetDomain();
                }
                else if (_attrdomvType.Items[0] is string)
                {
                    LoadUnrepresentableDomain();
                }
                else
                {
                    // Unrecognized items are thrown away so the enumerated path starts from an
                    // empty list.
                    _attrdomvType.Items = new object[0];
                    LoadEnumeratedDomain();
                }
            }
            else
            {
                if (_attrdomvType == null)
                {
                    _attrdomvType = new attrdomvType();
                }
                _attrdomvType.Items = new object[0];                
                LoadEnumeratedDomain();
            }
            BindEnumeratedDomain();

            FireMetadataElementSelected("");
        }        

        /// <summary>
        /// Starts from a new attrdomvType, so nothing from the loaded model carries over, and fills
        /// it from the checked kind only. When that kind produced no items, the edit value is set
        /// to null. Otherwise the model is serialized into the stored edit value, and the resulting
        /// XmlElement goes through Helper.RemoveEmptyElement. The same edit value object is
        /// returned.
        /// </summary>
        public DataGridViewCustomEditingValue SaveAttributeDomainType()
        {
            _attrdomvType = new attrdomvType();
            if (radioButtonEnumerated.Checked)
            {
                SaveEnumeratedDomain();
            }
            else if (radioButtonRange.Checked)
            {
                SaveRangeDomain();
            }
            else if (radioButtonCodeset.Checked)
            {
                SaveCodesetDomain();
            }
            else if (radioButtonUnrepresentable.Checked)
            {
                SaveUnrepresentableDomain();
            }
            if (_attrdomvType.Items == null)
            {
                _attrdomvType = null;
                _editValue.EditValue = null;
            }
            else
            {
                Helper.Serialize(_editValue, _attrdomvType, typeof(attrdomvType));
                // The cast yields null when EditValue is not an XmlElement, and that null is
                // passed on to RemoveEmptyElement as is.
                _editValue.EditValue = Helper.RemoveEmptyElement(_editValue.EditValue as XmlElement);
            }

            // Each Save method set DisplayValue to its kind name. This clears it whenever the
            // final edit value is null, whichever branch produced that null.
            if (_editValue.EditValue == null)
            {
                _editValue.DisplayValue = string.Empty;
            }

            return _editValue;
        }
        #endregion

        #region Component Designer generated code
        /// <summary>
        /// Disposes the designer component container only during explicit disposal, then lets the
        /// base control release the rest.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates every control, applies layout and text from the class resources, and wires the
        /// radio buttons' CheckedChanged handlers. It places the four domain panels directly on the
        /// user control, and the constructor moves them afterwards. The navigator starts with no
        /// data source, position -1 and deletion disabled.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(FGDCAttributeDomainValuesPanel));
            this.tableLayoutPanel3 = new TableLayoutPanel();
            this.labelMinimum = new Label();
            this.labelMaximum = new Label();
            this.textBoxMinimum = new TextBox();
            this.textBoxUnitsofMeasure = new TextBox();
            this.textBoxMaximum = new TextBox();
            this.labelMeasurementResolution = new Label();
            this.labelUnitsofMeasure = new Label();
            this.textBoxMeasurementResolution = new TextBox();
            this.tableLayoutPanel5 = new TableLayoutPanel();
            this.label1 = new Label();
            this.textBoxUnrepresentableDomain = new TextBox();
            this.tableLayoutPanel6 = new TableLayoutPanel();
            this.textBoxResource = new TextBox();
            this.labelName = new Label();
            this.textBoxName = new TextBox();
            this.labelResource = new Label();
            this.tableLayoutPanel4 = new TableLayoutPanel();
            this.textBoxValue = new TextBox();
            this.textBoxValueDefinitionSource = new TextBox();
            this.labelValueDefinitionSource = new Label();
            this.labelValue = new Label();
            this.labelValueDefinition = new Label();
            this.textBoxValueDefinition = new TextBox();
            this.radioButtonUnrepresentable = new RadioButton();
            this.radioButtonCodeset = new RadioButton();
            this.radioButtonEnumerated = new RadioButton();
            this.radioButtonRange = new RadioButton();
            this._groupAttributeDVs = new Panel();
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this._domainTypePanel = new Panel();
            this.groupBoxRangeDomain = new Panel();
            this.splitContainer1 = new SplitContainer();
            this.label7 = new Label();
            this.label2 = new Label();
            this.groupBoxEnumeratedDomain = new Panel();
            this.splitContainer2 = new SplitContainer();
            this.tableLayoutPanelEnumerated = new TableLayoutPanel();
            this.label3 = new Label();
            this.label4 = new Label();
            this.groupBoxUnrepresentableDomain = new Panel();
            this.splitContainer3 = new SplitContainer();
            this.label5 = new Label();
            this.label6 = new Label();
            this.groupBoxCodesetDomain = new Panel();
            this.splitContainer4 = new SplitContainer();
            this.label8 = new Label();
            this.label9 = new Label();
            this.tableLayoutPanelUnrepresentable = new TableLayoutPanel();
            this.tableLayoutPanelRange = new TableLayoutPanel();
            this.tableLayoutPanelCodeset = new TableLayoutPanel();
            this.navigatorEnumerationDomain = new PopupNavigator();
            this._etcContainer = new ExpandableTabControl();
            this.tableLayoutPanel3.SuspendLayout();
            this.tableLayoutPanel5.SuspendLayout();
            this.tableLayoutPanel6.SuspendLayout();
            this.tableLayoutPanel4.SuspendLayout();
            this._groupAttributeDVs.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.groupBoxRangeDomain.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.groupBoxEnumeratedDomain.SuspendLayout();
            this.splitContainer2.Panel1.SuspendLayout();
            this.splitContainer2.Panel2.SuspendLayout();
            this.splitContainer2.SuspendLayout();
            this.tableLayoutPanelEnumerated.SuspendLayout();
            this.groupBoxUnrepresentableDomain.SuspendLayout();
            this.splitContainer3.Panel1.SuspendLayout();
            this.splitContainer3.Panel2.SuspendLayout();
            this.splitContainer3.SuspendLayout();
            this.groupBoxCodesetDomain.SuspendLayout();
            this.splitContainer4.Panel1.SuspendLayout();
            this.splitContainer4.Panel2.SuspendLayout();
            this.splitContainer4.SuspendLayout();
            this.tableLayoutPanelUnrepresentable.SuspendLayout();
            this.tableLayoutPanelRange.SuspendLayout();
            this.tableLayoutPanelCodeset.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel3
            // 
            resources.ApplyResources(this.tableLayoutPanel3, "tableLayoutPanel3");
            this.tableLayoutPanel3.Controls.Add(this.labelMinimum, 1, 1);
            this.tableLayoutPanel3.Controls.Add(this.labelMaximum, 1, 2);
            this.tableLayoutPanel3.Controls.Add(this.textBoxMinimum, 2, 1);
            this.tableLayoutPanel3.Controls.Add(this.textBoxUnitsofMeasure, 2, 3);
            this.tableLayoutPanel3.Controls.Add(this.textBoxMaximum, 2, 2);
            this.tableLayoutPanel3.Controls.Add(this.labelMeasurementResolution, 1, 4);
            this.tableLayoutPanel3.Controls.Add(this.labelUnitsofMeasure, 1, 3);
            this.tableLayoutPanel3.Controls.Add(this.textBoxMeasurementResolution, 2, 4);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            // 
            // labelMinimum
            // 
            resources.ApplyResources(this.labelMinimum, "labelMinimum");
            this.labelMinimum.Name = "labelMinimum";
            // 
            // labelMaximum
            // 
            resources.ApplyResources(this.labelMaximum, "labelMaximum");
            this.labelMaximum.Name = "labelMaximum";
            // 
            // textBoxMinimum
            // 
            resources.ApplyResources(this.textBoxMinimum, "textBoxMinimum");
            this.textBoxMinimum.Name = "textBoxMinimum";
            // 
            // textBoxUnitsofMeasure
            // 
            resources.ApplyResources(this.textBoxUnitsofMeasure, "textBoxUnitsofMeasure");
            this.textBoxUnitsofMeasure.Name = "textBoxUnitsofMeasure";
            // 
            // textBoxMaximum
            // 
            resources.ApplyResources(this.textBoxMaximum, "textBoxMaximum");
            this.textBoxMaximum.Name = "textBoxMaximum";
            // 
            // labelMeasurementResolution
            // 
            resources.ApplyResources(this.labelMeasurementResolution, "labelMeasurementResolution");
            this.labelMeasurementResolution.Name = "labelMeasurementResolution";
            // 
            // labelUnitsofMeasure
            // 
            resources.ApplyResources(this.labelUnitsofMeasure, "labelUnitsofMeasure");
            this.labelUnitsofMeasure.Name = "labelUnitsofMeasure";
            // 
            // textBoxMeasurementResolution
            // 
            resources.ApplyResources(this.textBoxMeasurementResolution, "textBoxMeasurementResolution");
            this.textBoxMeasurementResolution.Name = "textBoxMeasurementResolution";
            // 
            // tableLayoutPanel5
            // 
            resources.ApplyResources(this.tableLayoutPanel5, "tableLayoutPanel5");
            this.tableLayoutPanel5.Controls.Add(this.label1, 1, 2);
            this.tableLayoutPanel5.Controls.Add(this.textBoxUnrepresentableDomain, 2, 2);
            this.tableLayoutPanel5.Name = "tableLayoutPanel5";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // textBoxUnrepresentableDomain
            // 
            resources.ApplyResources(this.textBoxUnrepresentableDomain, "textBoxUnrepresentableDomain");
            this.textBoxUnrepresentableDomain.Name = "textBoxUnrepresentableDomain";
            // 
            // tableLayoutPanel6
            // 
            resources.ApplyResources(this.tableLayoutPanel6, "tableLayoutPanel6");
            this.tableLayoutPanel6.Controls.Add(this.textBoxResource, 2, 2);
            this.tableLayoutPanel6.Controls.Add(this.labelName, 1, 1);
            this.tableLayoutPanel6.Controls.Add(this.textBoxName, 2, 1);
            this.tableLayoutPanel6.Controls.Add(this.labelResource, 1, 2);
            this.tableLayoutPanel6.Name = "tableLayoutPanel6";
            // 
            // textBoxResource
            // 
            resources.ApplyResources(this.textBoxResource, "textBoxResource");
            this.textBoxResource.Name = "textBoxResource";
            // 
            // labelName
            // 
            resources.ApplyResources(this.labelName, "labelName");
            this.labelName.Name = "labelName";
            // 
            // textBoxName
            // 
            resources.ApplyResources(this.textBoxName, "textBoxName");
            this.textBoxName.Name = "textBoxName";
            // 
            // labelResource
            // 
            resources.ApplyResources(this.labelResource, "labelResource");
            this.labelResource.Name = "labelResource";
            // 
            // tableLayoutPanel4
            // 
            resources.ApplyResources(this.tableLayoutPanel4, "tableLayoutPanel4");
            this.tableLayoutPanel4.Controls.Add(this.textBoxValue, 2, 1);
            this.tableLayoutPanel4.Controls.Add(this.textBoxValueDefinitionSource, 2, 3);
            this.tableLayoutPanel4.Controls.Add(this.labelValueDefinitionSource, 1, 3);
            this.tableLayoutPanel4.Controls.Add(this.labelValue, 1, 1);
            this.tableLayoutPanel4.Controls.Add(this.labelValueDefinition, 1, 2);
            this.tableLayoutPanel4.Controls.Add(this.textBoxValueDefinition, 2, 2);
            this.tableLayoutPanel4.Name = "tableLayoutPanel4";
            // 
            // textBoxValue
            // 
            resources.ApplyResources(this.textBoxValue, "textBoxValue");
            this.textBoxValue.Name = "textBoxValue";
            // 
            // textBoxValueDefinitionSource
            // 
            this.textBoxValueDefinitionSource.AcceptsReturn = true;
            resources.ApplyResources(this.textBoxValueDefinitionSource, "textBoxValueDefinitionSource");
            this.textBoxValueDefinitionSource.Name = "textBoxValueDefinitionSource";
            // 
            // labelValueDefinitionSource
            // 
            resources.ApplyResources(this.labelValueDefinitionSource, "labelValueDefinitionSource");
            this.labelValueDefinitionSource.Name = "labelValueDefinitionSource";
            // 
            // labelValue
            // 
            resources.ApplyResources(this.labelValue, "labelValue");
            this.labelValue.Name = "labelValue";
            // 
            // labelValueDefinition
            // 
            resources.ApplyResources(this.labelValueDefinition, "labelValueDefinition");
            this.labelValueDefinition.Name = "labelValueDefinition";
            // 
            // textBoxValueDefinition
            // 
            resources.ApplyResources(this.textBoxValueDefinition, "textBoxValueDefinition");
            this.textBoxValueDefinition.Name = "textBoxValueDefinition";
            // 
            // radioButtonUnrepresentable
            // 
            resources.ApplyResources(this.radioButtonUnrepresentable, "radioButtonUnrepresentable");
            this.radioButtonUnrepresentable.Name = "radioButtonUnrepresentable";
            this.radioButtonUnrepresentable.UseVisualStyleBackColor = true;
            this.radioButtonUnrepresentable.CheckedChanged += new EventHandler(this.radioButtonUnrepresentable_CheckedChanged);
            // 
            // radioButtonCodeset
            // 
            resources.ApplyResources(this.radioButtonCodeset, "radioButtonCodeset");
            this.radioButtonCodeset.Name = "radioButtonCodeset";
            this.radioButtonCodeset.UseVisualStyleBackColor = true;
            this.radioButtonCodeset.CheckedChanged += new EventHandler(this.radioButtonCodeset_CheckedChanged);
            // 
            // radioButtonEnumerated
            // 
            resources.ApplyResources(this.radioButtonEnumerated, "radioButtonEnumerated");
            this.radioButtonEnumerated.Name = "radioButtonEnumerated";
            this.radioButtonEnumerated.UseVisualStyleBackColor = true;
            this.radioButtonEnumerated.CheckedChanged += new EventHandler(this.radioButtonEnumerated_CheckedChanged);
            // 
            // radioButtonRange
            // 
            resources.ApplyResources(this.radioButtonRange, "radioButtonRange");
            this.radioButtonRange.Name = "radioButtonRange";
            this.radioButtonRange.UseVisualStyleBackColor = true;
            this.radioButtonRange.CheckedChanged += new EventHandler(this.radioButtonRange_CheckedChanged);
            // 
            // _groupAttributeDVs
            // 
            this._groupAttributeDVs.Controls.Add(this.tableLayoutPanel1);
            resources.ApplyResources(this._groupAttributeDVs, "_groupAttributeDVs");
            this._groupAttributeDVs.Name = "_groupAttributeDVs";
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.radioButtonUnrepresentable, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.radioButtonEnumerated, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.radioButtonCodeset, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.radioButtonRange, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this._domainTypePanel, 0, 4);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // _domainTypePanel
            // 
            resources.ApplyResources(this._domainTypePanel, "_domainTypePanel");
            this._domainTypePanel.Name = "_domainTypePanel";
            // 
            // groupBoxRangeDomain
            // 
            this.groupBoxRangeDomain.Controls.Add(this.splitContainer1);
            resources.ApplyResources(this.groupBoxRangeDomain, "groupBoxRangeDomain");
            this.groupBoxRangeDomain.Name = "groupBoxRangeDomain";
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.FixedPanel = FixedPanel.Panel1;
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Panel1.Controls.Add(this.tableLayoutPanelRange);
            this.splitContainer1.Panel2.Controls.Add(this.tableLayoutPanel3);
            this.splitContainer1.TabStop = false;
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.BackColor = SystemColors.ControlDark;
            this.label7.MaximumSize = new Size(0, 1);
            this.label7.Name = "label7";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // groupBoxEnumeratedDomain
            // 
            this.groupBoxEnumeratedDomain.Controls.Add(this.splitContainer2);
            resources.ApplyResources(this.groupBoxEnumeratedDomain, "groupBoxEnumeratedDomain");
            this.groupBoxEnumeratedDomain.Name = "groupBoxEnumeratedDomain";
            // 
            // splitContainer2
            // 
            resources.ApplyResources(this.splitContainer2, "splitContainer2");
            this.splitContainer2.FixedPanel = FixedPanel.Panel1;
            this.splitContainer2.Name = "splitContainer2";
            this.splitContainer2.Panel1.Controls.Add(this.tableLayoutPanelEnumerated);
            this.splitContainer2.Panel2.Controls.Add(this.tableLayoutPanel4);
            this.splitContainer2.TabStop = false;
            // 
            // tableLayoutPanelEnumerated
            // 
            resources.ApplyResources(this.tableLayoutPanelEnumerated, "tableLayoutPanelEnumerated");
            this.tableLayoutPanelEnumerated.Controls.Add(this.label3, 2, 0);
            this.tableLayoutPanelEnumerated.Controls.Add(this.navigatorEnumerationDomain, 1, 0);
            this.tableLayoutPanelEnumerated.Controls.Add(this.label4, 0, 0);
            this.tableLayoutPanelEnumerated.Name = "tableLayoutPanelEnumerated";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.BackColor = SystemColors.ControlDark;
            this.label3.MaximumSize = new Size(0, 1);
            this.label3.Name = "label3";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // groupBoxUnrepresentableDomain
            // 
            this.groupBoxUnrepresentableDomain.Controls.Add(this.splitContainer3);
            resources.ApplyResources(this.groupBoxUnrepresentableDomain, "groupBoxUnrepresentableDomain");
            this.groupBoxUnrepresentableDomain.Name = "groupBoxUnrepresentableDomain";
            // 
            // splitContainer3
            // 
            resources.ApplyResources(this.splitContainer3, "splitContainer3");
            this.splitContainer3.FixedPanel = FixedPanel.Panel1;
            this.splitContainer3.Name = "splitContainer3";
            this.splitContainer3.Panel1.Controls.Add(this.tableLayoutPanelUnrepresentable);
            this.splitContainer3.Panel2.Controls.Add(this.tableLayoutPanel5);
            this.splitContainer3.TabStop = false;
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.BackColor = SystemColors.ControlDark;
            this.label5.MaximumSize = new Size(0, 1);
            this.label5.MinimumSize = new Size(0, 1);
            this.label5.Name = "label5";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // groupBoxCodesetDomain
            // 
            this.groupBoxCodesetDomain.Controls.Add(this.splitContainer4);
            resources.ApplyResources(this.groupBoxCodesetDomain, "groupBoxCodesetDomain");
            this.groupBoxCodesetDomain.Name = "groupBoxCodesetDomain";
            // 
            // splitContainer4
            // 
            resources.ApplyResources(this.splitContainer4, "splitContainer4");
            this.splitContainer4.FixedPanel = FixedPanel.Panel1;
            this.splitContainer4.Name = "splitContainer4";
            this.splitContainer4.Panel1.Controls.Add(this.tableLayoutPanelCodeset);
            this.splitContainer4.Panel2.Controls.Add(this.tableLayoutPanel6);
            this.splitContainer4.TabStop = false;
            // 
            // label8
            // 
            resources.ApplyResources(this.label8, "label8");
            this.label8.BackColor = SystemColors.ControlDark;
            this.label8.MaximumSize = new Size(0, 1);
            this.label8.MinimumSize = new Size(0, 1);
            this.label8.Name = "label8";
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // tableLayoutPanelUnrepresentable
            // 
            resources.ApplyResources(this.tableLayoutPanelUnrepresentable, "tableLayoutPanelUnrepresentable");
            this.tableLayoutPanelUnrepresentable.Controls.Add(this.label5, 1, 0);
            this.tableLayoutPanelUnrepresentable.Controls.Add(this.label6, 0, 0);
            this.tableLayoutPanelUnrepresentable.Name = "tableLayoutPanelUnrepresentable";
            // 
            // tableLayoutPanelRange
            // 
            resources.ApplyResources(this.tableLayoutPanelRange, "tableLayoutPanelRange");
            this.tableLayoutPanelRange.Controls.Add(this.label7, 1, 0);
            this.tableLayoutPanelRange.Controls.Add(this.label2, 0, 0);
            this.tableLayoutPanelRange.Name = "tableLayoutPanelRange";
            // 
            // tableLayoutPanelCodeset
            // 
            resources.ApplyResources(this.tableLayoutPanelCodeset, "tableLayoutPanelCodeset");
            this.tableLayoutPanelCodeset.Controls.Add(this.label8, 1, 0);
            this.tableLayoutPanelCodeset.Controls.Add(this.label9, 0, 0);
            this.tableLayoutPanelCodeset.Name = "tableLayoutPanelCodeset";
            // 
            // navigatorEnumerationDomain
            // 
            this.navigatorEnumerationDomain.BindingDataSource = null;
            this.navigatorEnumerationDomain.DeleteEnabled = false;
            resources.ApplyResources(this.navigatorEnumerationDomain, "navigatorEnumerationDomain");
            this.navigatorEnumerationDomain.Name = "navigatorEnumerationDomain";
            this.navigatorEnumerationDomain.Position = -1;
            this.navigatorEnumerationDomain.TabStop = false;
            // 
            // _etcContainer
            // 
            resources.ApplyResources(this._etcContainer, "_etcContainer");
            this._etcContainer.Name = "_etcContainer";
            // 
            // FGDCAttributeDomainValuesPanel
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.groupBoxCodesetDomain);
            this.Controls.Add(this.groupBoxUnrepresentableDomain);
            this.Controls.Add(this.groupBoxEnumeratedDomain);
            this.Controls.Add(this.groupBoxRangeDomain);
            this.Controls.Add(this._etcContainer);
            this.Controls.Add(this._groupAttributeDVs);
            this.Name = "FGDCAttributeDomainValuesPanel";
            this.tableLayoutPanel3.ResumeLayout(false);
            this.tableLayoutPanel3.PerformLayout();
            this.tableLayoutPanel5.ResumeLayout(false);
            this.tableLayoutPanel5.PerformLayout();
            this.tableLayoutPanel6.ResumeLayout(false);
            this.tableLayoutPanel6.PerformLayout();
            this.tableLayoutPanel4.ResumeLayout(false);
            this.tableLayoutPanel4.PerformLayout();
            this._groupAttributeDVs.ResumeLayout(false);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.groupBoxRangeDomain.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.groupBoxEnumeratedDomain.ResumeLayout(false);
            this.splitContainer2.Panel1.ResumeLayout(false);
            this.splitContainer2.Panel2.ResumeLayout(false);
            this.splitContainer2.ResumeLayout(false);
            this.tableLayoutPanelEnumerated.ResumeLayout(false);
            this.tableLayoutPanelEnumerated.PerformLayout();
            this.groupBoxUnrepresentableDomain.ResumeLayout(false);
            this.splitContainer3.Panel1.ResumeLayout(false);
            this.splitContainer3.Panel2.ResumeLayout(false);
            this.splitContainer3.ResumeLayout(false);
            this.groupBoxCodesetDomain.ResumeLayout(false);
            this.splitContainer4.Panel1.ResumeLayout(false);
            this.splitContainer4.Panel2.ResumeLayout(false);
            this.splitContainer4.ResumeLayout(false);
            this.tableLayoutPanelUnrepresentable.ResumeLayout(false);
            this.tableLayoutPanelUnrepresentable.PerformLayout();
            this.tableLayoutPanelRange.ResumeLayout(false);
            this.tableLayoutPanelRange.PerformLayout();
            this.tableLayoutPanelCodeset.ResumeLayout(false);
            this.tableLayoutPanelCodeset.PerformLayout();
            this.ResumeLayout(false);
        }
        #endregion
    
    }
}
