/*
 * Edits one contact-information record for a metadata editor. LoadContactInfoType converts a
 * cntinfoType into a cntinfoBindType working copy, fills the text boxes and binds popup navigators
 * to the lists of repeated values. SaveContactInfoType reads the controls back into that working
 * copy and turns it into a new cntinfoType, or into null when every part is empty. Person-primary
 * and organization-primary modes share the person and organization text boxes but keep separate
 * records in _person and _organization. Entering any input control raises MetadataElementSelected
 * with that field's element name. Load must run before Save, because the save steps read
 * _cntInfoBindType and the data sources that loading gives the navigators.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Autodesk.Map.Metadata.Common.UI;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    /// <summary>
    /// User control whose designer-built panels are moved into three ExpandablePage groups (primary
    /// contact, contact address, other contact) hosted by one ExpandableTabControl.
    /// </summary>
    public class FGDCContactinfoPanel : UserControl
    {
        /// <summary>
        /// Raised with the element name of the field that gains focus, and with an empty name after
        /// each load.
        /// </summary>
        public event MetadataElementSelectedHanlder MetadataElementSelected;

        /// <summary>
        /// Record last handed to LoadContactInfoType or produced by SaveContactInfoType; it is
        /// replaced on save, not edited in place.
        /// </summary>
        private cntinfoType _contactInfoType;
        /// <summary>
        /// Working copy that the navigators and save steps act on; the lists it holds are the ones
        /// the navigators bind to and edit.
        /// </summary>
        private cntinfoBindType _cntInfoBindType;
        /// <summary>
        /// Created once with the control; CollectObjectToBindObject copies the loaded names into
        /// it, and the bind object's Item points at it in person mode.
        /// </summary>
        private cntperpBindType _person = new cntperpBindType();
        /// <summary>
        /// Organization-mode counterpart of _person, filled and reused the same way.
        /// </summary>
        private cntorgpBindType _organization = new cntorgpBindType();

        /// <summary>
        /// Which record the shared person and organization boxes currently show; the radio handlers
        /// read it to decide where to write the boxes before switching, and its default is Person
        /// because that member is 0.
        /// </summary>
        private ContactPrimary _contactPrimary;
        /// <summary>
        /// Summary text for the record: the person name in person mode or the organization name in
        /// organization mode, and empty when there is no primary contact.
        /// </summary>
        private string _displayValue;
        private System.ComponentModel.IContainer components;
        private RadioButton radioOrganizationPrimary;
        private RadioButton radioPersonPrimary;
        private Label labelPersonContact;
        private Label labelOrganizationContact;
        private Label labelPosition;
        private TextBox textBoxPerson;
        private TextBox textBoxOrganization;
        private TextBox textBoxPosition;
        private Label labelCity;
        private Label labelAddress;
        private Label labelAddressType;
        private Label labelCountry;
        private Label labelPostal;
        private Label labelStateProvince;
        private ComboBox comboBoxAddressType;
        private TextBox textBoxCountry;
        private TextBox textBoxPostal;
        private TextBox textBoxStateProvince;
        private TextBox textBoxCity;
        private Label labelVoiceTelephone;
        /// <summary>
        /// Separate popup window whose Position selects which cntaddr entry the address controls
        /// show; navigatorAddress then pages through the address lines of that one entry.
        /// </summary>
        private SimplePopupWindow navigatorFullAddress;
        /// <summary>
        /// Pages through the address lines of the entry selected by navigatorFullAddress and is
        /// bound to textBoxAddress.
        /// </summary>
        private PopupNavigator navigatorAddress;
        private TextBox textBoxVoiceTele;
        private Label labelEmail;
        private TextBox textBoxEmail;
        private Label labelFax;
        private TextBox textBoxFax;
        private Label labelTDDTTY;
        private TextBox textBoxTDDTTY;
        private PopupNavigator navigatorTDDTTY;
        private PopupNavigator navigatorFax;
        private TextBox textBoxContactInfo;
        private Label labelContactInfo;
        private TextBox textBoxHoursService;
        private Label labelHoursService;
        private TextBox textBoxAddress;
        private TableLayoutPanel tableLayoutPanel2;
        private TableLayoutPanel tableLayoutPanel3;
        private TableLayoutPanel tableLayoutPanel4;
        private TableLayoutPanel tableLayoutPanel5;
        private TableLayoutPanel tableLayoutPanel9;
        private Label labelSeperatorPrimaryContact;
        private PopupNavigator navigatorEmail;
        private PopupNavigator navigatorVoiceTele;
        private Panel GroupPrimaryContact;
        /// <summary>
        /// Holds the three ExpandablePage groups built in the constructor.
        /// </summary>
        private ExpandableTabControl _etcContainer;
        private Panel groupBoxContactAddress;
        private Panel groupBoxOtherContact;
        private TableLayoutPanel tableLayoutPanel1;
        #region Constructor

        public FGDCContactinfoPanel()
            : base()
        {
            // Creates every control before the constructor touches them; the group panels used
            // below exist only after this call.
            InitializeComponent();

            

            TabIndex = 0;
            TabStop = true;

            // Layout is suspended while the three pages are built and filled, then resumed once at
            // the end.
            this.SuspendLayout();


            //Contact information group
            ExpandablePage groupContactPrimary = new ExpandablePage();
            groupContactPrimary.TabIndex = 0;
            groupContactPrimary.TabStop = true;
            groupContactPrimary.Text = ResourceMgr.Instance.GetString("ContactInfo_Title_PrimaryContact");
            groupContactPrimary.Height = 172;
            // Adding the designer panel to the page reparents it, so it leaves this control's own
            // Controls collection and fills the page.
            GroupPrimaryContact.Dock = DockStyle.Fill;
            groupContactPrimary.Controls.Add(GroupPrimaryContact);

            //Contact address group
            ExpandablePage groupContactAddress = new ExpandablePage();
            groupContactAddress.TabIndex = 1;
            groupContactAddress.TabStop = true;
            groupContactAddress.Text = ResourceMgr.Instance.GetString("ContactInfo_Title_ContactAddress");
            groupContactAddress.Height = 197;
            groupBoxContactAddress.Dock = DockStyle.Fill;
            groupContactAddress.Controls.Add(groupBoxContactAddress);
            // Record-navigator tool button on the address page; moving the mouse over it raises
            // ToolButtonMouseMove, which opens the full-address popup.
            RecordNavigatorMenuStripItem menuStripItem = new RecordNavigatorMenuStripItem(groupContactAddress);
            groupContactAddress.AddToolButton(menuStripItem);
            groupContactAddress.ToolButtonMouseMove += new MouseEventHandler(contactAddressEP_ToolButtonMouseMove);

            //Other contact group
            ExpandablePage groupOtherContact = new ExpandablePage();
            groupOtherContact.TabIndex = 2;
            groupOtherContact.TabStop = true;
            groupOtherContact.Text = ResourceMgr.Instance.GetString("ContactInfo_Title_OtherContact");
            groupOtherContact.Height = 262;
            groupBoxOtherContact.Dock = DockStyle.Fill;
            groupOtherContact.Controls.Add(groupBoxOtherContact);

            // The pages are added in the order other contact, contact address, primary contact.
            _etcContainer.AddPage(groupOtherContact);
            _etcContainer.AddPage(groupContactAddress);
            _etcContainer.AddPage(groupContactPrimary);
            _etcContainer.Dock = DockStyle.Fill;
            _etcContainer.TabIndex = 0;
            _etcContainer.TabStop = true;

            this.ResumeLayout();


            // The combo box's Text is bound to addrtype, so the localized string of the chosen
            // item is the value that gets stored.
            comboBoxAddressType.Items.Add(ResourceMgr.Instance.GetString("ContactInfo_Mailing"));
            comboBoxAddressType.Items.Add(ResourceMgr.Instance.GetString("ContactInfo_Physical"));
            comboBoxAddressType.Items.Add(ResourceMgr.Instance.GetString("ContactInfo_MailingAndPhysical"));


            // full address navigator
            this.navigatorFullAddress.PositionChange += new EventHandler(this.navigatorFullAddress_PositionChange);
            this.navigatorFullAddress.DeletingItem += new EventHandler(this.navigatorFullAddress_DeletingItem);
            // Deleting an address line only affects the entry currently selected in the
            // full-address popup.
            this.navigatorAddress.DeletingItem += new EventHandler(this.navigatorAddress_DeletingItem);

            // general navigators
            this.navigatorVoiceTele.DeletingItem += new EventHandler(this.navigatorVoiceTele_DeletingItem);
            this.navigatorTDDTTY.DeletingItem += new EventHandler(this.navigatorTDDTTY_DeletingItem);
            this.navigatorFax.DeletingItem += new EventHandler(this.navigatorFax_DeletingItem);
            this.navigatorEmail.DeletingItem += new EventHandler(this.navigatorEmail_DeletingItem);

            // Enter handlers only report an element name, so focusing a field does not change any
            // data.
            textBoxPerson.Enter += new EventHandler(textBoxPerson_Enter);
            textBoxOrganization.Enter += new EventHandler(textBoxOrganization_Enter);
            textBoxPosition.Enter += new EventHandler(textBoxPosition_Enter);

            comboBoxAddressType.Enter += new EventHandler(comboBoxAddressType_Enter);
            textBoxAddress.Enter += new EventHandler(textBoxAddress_Enter);
            textBoxCity.Enter += new EventHandler(textBoxCity_Enter);
            textBoxStateProvince.Enter += new EventHandler(textBoxStateProvince_Enter);
            textBoxCountry.Enter += new EventHandler(textBoxCountry_Enter);
            textBoxPostal.Enter += new EventHandler(textBoxPostal_Enter);

            textBoxVoiceTele.Enter += new EventHandler(textBoxVoiceTele_Enter);
            textBoxTDDTTY.Enter += new EventHandler(textBoxTDDTTY_Enter);
            textBoxFax.Enter += new EventHandler(textBoxFax_Enter);
            textBoxEmail.Enter += new EventHandler(textBoxEmail_Enter);
            textBoxHoursService.Enter += new EventHandler(textBoxHoursService_Enter);
            textBoxContactInfo.Enter += new EventHandler(textBoxContactInfo_Enter);
        }

        #endregion

        /// <summary>
        /// Read-only; updated by LoadContactPrimary and SaveContactPrimary, and null until one of
        /// them has run.
        /// </summary>
        public string DisplayValue
        {
            get
            {
                return _displayValue;
            }
        }

        #region Control event handlers

        /// <summary>
        /// The element names passed by these handlers match field names of the bind objects:
        /// cntinst, hours, cntemail and so on for the contact, and addrtype, address, city, state,
        /// postal and country for an address entry.
        /// </summary>
        private void textBoxContactInfo_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("cntinst");
        }

        private void textBoxHoursService_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("hours");
        }

        private void textBoxEmail_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("cntemail");
        }

        private void textBoxFax_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("cntfax");
        }

        private void textBoxTDDTTY_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("cnttdd");
        }

        private void textBoxVoiceTele_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("cntvoice");
        }

        private void textBoxPostal_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("postal");
        }

        private void textBoxCountry_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("country");
        }

        private void textBoxStateProvince_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("state");
        }

        private void textBoxCity_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("city");
        }

        private void textBoxAddress_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("address");
        }

        private void comboBoxAddressType_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("addrtype");
        }

        private void textBoxPosition_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("cntpos");
        }

        private void textBoxOrganization_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("cntorg");
        }

        private void textBoxPerson_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("cntper");
        }
        #endregion

        #region Navigator Handler

        /// <summary>
        /// When the popup moves to an entry whose address list is empty, such as a newly added one,
        /// a blank FGDCString is added so textBoxAddress has a line to bind to, and RefreshValue
        /// makes navigatorAddress show it. Position is used directly as an index into cntaddr.
        /// </summary>
        private void navigatorFullAddress_PositionChange(object sender, EventArgs e)
        {
            if (_cntInfoBindType.cntaddr[navigatorFullAddress.Position].address.Count <= 0)
            {
                FGDCString address = new FGDCString();
                _cntInfoBindType.cntaddr[navigatorFullAddress.Position].address.Add(address);
                navigatorAddress.RefreshValue();
            }
        }

        /// <summary>
        /// Navigator delete method
        /// </summary>
        /// <param name="sender">The object of the PopupFormNavigator</param>
        /// <param name="e">EventArgs</param>
        private void navigatorEmail_DeletingItem(object sender, EventArgs e)
        {
            Helper.navigatorDeletingItem(navigatorEmail, textBoxEmail, _cntInfoBindType.cntemail);
        }

        /// <summary>
        /// Navigator delete method
        /// </summary>
        /// <param name="sender">The object of the PopupFormNavigator</param>
        /// <param name="e">EventArgs</param>
        private void navigatorFax_DeletingItem(object sender, EventArgs e)
        {
            Helper.navigatorDeletingItem(navigatorFax, textBoxFax, _cntInfoBindType.cntfax);
        }

        /// <summary>
        /// Navigator delete method
        /// </summary>
        /// <param name="sender">The object of the PopupFormNavigator</param>
        /// <param name="e">EventArgs</param>
        private void navigatorTDDTTY_DeletingItem(object sender, EventArgs e)
        {
            Helper.navigatorDeletingItem(navigatorTDDTTY, textBoxTDDTTY, _cntInfoBindType.cnttdd);
        }

        /// <summary>
        /// Navigator delete method
        /// </summary>
        /// <param name="sender">The object of the PopupFormNavigator</param>
        /// <param name="e">EventArgs</param>
        private void navigatorVoiceTele_DeletingItem(object sender, EventArgs e)
        {
            Helper.navigatorDeletingItem(navigatorVoiceTele, textBoxVoiceTele, _cntInfoBindType.cntvoice);
        }

        /// <summary>
        /// Navigator delete method
        /// </summary>
        /// <param name="sender">The object of the PopupFormNavigator</param>
        /// <param name="e">EventArgs</param>
        private void navigatorAddress_DeletingItem(object sender, EventArgs e)
        {
            // Uses the address list of the cntaddr entry at navigatorFullAddress.Position, the
            // same list navigatorAddress is bound to.
            Helper.navigatorDeletingItem(navigatorAddress, textBoxAddress, _cntInfoBindType.cntaddr[navigatorFullAddress.Position].address);
        }

        /// <summary>
        /// FullAddress navigator Delete method
        /// </summary>
        private void navigatorFullAddress_DeletingItem(object sender, EventArgs e)
        {
            // delete all the details
            if (_cntInfoBindType.cntaddr.Count > 1)
            {
                // With more than one entry the current entry is removed outright through the
                // popup.
                this.navigatorFullAddress.RemovesCurrent();
            }
            else
            {
                if (_cntInfoBindType.cntaddr[0].address.Count > 1)
                {
                    _cntInfoBindType.cntaddr[0].address.RemoveRange(1, _cntInfoBindType.cntaddr[0].address.Count - 1);
                }

                // The first line is kept with its content cleared, so navigatorAddress still has a
                // line to show after RefreshValue.
                _cntInfoBindType.cntaddr[0].address[0].Content = null;
                this.navigatorAddress.RefreshValue();

                _cntInfoBindType.cntaddr[0].addrtype = null;
                _cntInfoBindType.cntaddr[0].city = null;
                _cntInfoBindType.cntaddr[0].country = null;
                _cntInfoBindType.cntaddr[0].postal = null;
                _cntInfoBindType.cntaddr[0].state = null;

                // The bound boxes are cleared directly, in addition to the fields above, so the
                // screen matches the blanked entry.
                this.comboBoxAddressType.Text = string.Empty;
                this.textBoxCity.Text = string.Empty;
                this.textBoxCountry.Text = string.Empty;
                this.textBoxPostal.Text = string.Empty;
                this.textBoxStateProvince.Text = string.Empty;
            }
        }
        #endregion

        #region Custom control event handler

        /// <summary>
        /// Primary Choice changed method
        /// </summary>
        private void radioPersonPrimary_CheckedChanged(object sender, EventArgs e)
        {
            // Both modes share the person and organization text boxes, while each mode keeps its
            // own record. The boxes are written into the record of the mode being left, and then
            // the other record is shown. This handler runs whenever the button's Checked value
            // changes, in either direction, and does nothing when the button is being unchecked.
            if (!radioPersonPrimary.Checked)
            {
                return;
            }

            if (_contactPrimary == ContactPrimary.Organization)
            {
                _organization.cntper = textBoxPerson.Text;
                _organization.cntorg = textBoxOrganization.Text;
            }

            _contactPrimary = ContactPrimary.Person;

            textBoxPerson.Text = _person.cntper;
            textBoxOrganization.Text = _person.cntorg;
        }

        /// <summary>
        /// Primary Choice changed method
        /// </summary>
        private void radioOrganizationPrimary_CheckedChanged(object sender, EventArgs e)
        {
            // When the organization mode is chosen while person mode was showing, the boxes are
            // saved into _person first and then filled from _organization. An unchecking call does
            // nothing.
            if (!radioOrganizationPrimary.Checked)
            {
                return;
            }

            if (_contactPrimary == ContactPrimary.Person)
            {
                _person.cntper = textBoxPerson.Text;
                _person.cntorg = textBoxOrganization.Text;
            }

            _contactPrimary = ContactPrimary.Organization;

            textBoxPerson.Text = _organization.cntper;
            textBoxOrganization.Text = _organization.cntorg;
        }

        /// <summary>
        /// Address's ToolButton MouseMove event handler
        /// </summary>
        private void contactAddressEP_ToolButtonMouseMove(object sender, MouseEventArgs e)
        {
            // Only opens the popup when it is hidden, so repeated mouse moves over the button do
            // not reposition it.
            if (!this.navigatorFullAddress.Visible)
            {
                this.textBoxCity.Focus();
                this.textBoxAddress.Focus();
                Point objPoint = Cursor.Position;
                // Places the popup 10 pixels right of the cursor and 50 pixels above it, half
                // transparent, owned by the form that holds this control.
                this.navigatorFullAddress.Location = new Point(objPoint.X + 10, Cursor.Position.Y-50);
                this.navigatorFullAddress.Opacity = 0.5;
                this.navigatorFullAddress.Show(this.FindForm());
            }
        }

        /// <summary>
        /// Load the primary contact info
        /// </summary>
        private void LoadContactPrimary()
        {
            // A record with no Item opens in person mode with an empty display value. The boxes
            // show _person or _organization, which CollectObjectToBindObject has just filled and
            // which Item refers to.
            if (_cntInfoBindType.Item == null || (_cntInfoBindType.Item is cntperpBindType))
            {
                radioPersonPrimary.Checked = true;
                textBoxPerson.Text = _person.cntper;
                textBoxOrganization.Text = _person.cntorg;
                _contactPrimary = ContactPrimary.Person;
                _displayValue = _cntInfoBindType.Item == null ? string.Empty : ((cntperpBindType)_cntInfoBindType.Item).cntper;
            }
            else if (_cntInfoBindType.Item is cntorgpBindType)
            {
                radioOrganizationPrimary.Checked = true;
                textBoxPerson.Text = _organization.cntper;
                textBoxOrganization.Text = _organization.cntorg;
                _contactPrimary = ContactPrimary.Organization;
                _displayValue = ((cntorgpBindType)_cntInfoBindType.Item).cntorg;
            }

            // Position belongs to the record as a whole, so it is shown the same way in both
            // modes.
            textBoxPosition.Text = _cntInfoBindType.cntpos;
        }

        #endregion

        #region Sub methods

        /// <summary>
        /// transform from collection object to bind object
        /// </summary>
        /// <param name="CollectObject"></param>
        private cntinfoBindType CollectObjectToBindObject(cntinfoType CollectObject)
        {
            // The names are copied into the shared _person or _organization object rather than
            // into a new one, so the radio handlers and SaveContactPrimary work on the object that
            // Item refers to. Only the object matching the loaded Item is written. If Item is
            // neither type, bindObject.Item stays unset.
            cntinfoBindType bindObject = new cntinfoBindType();
            if (CollectObject.Item is cntperpType)
            {
                _person.cntper = ((cntperpType)CollectObject.Item).cntper;
                _person.cntorg = ((cntperpType)CollectObject.Item).cntorg;
                bindObject.Item = _person;
            }
            else if (CollectObject.Item is cntorgpType)
            {
                _organization.cntper = ((cntorgpType)CollectObject.Item).cntper;
                _organization.cntorg = ((cntorgpType)CollectObject.Item).cntorg;
                bindObject.Item = _organization;
            }

            // Repeated strings go through Helper.StringCollectionToList and address entries
            // through ArrayToList, which drops empty entries.
            bindObject.cntvoice = Helper.StringCollectionToList(CollectObject.cntvoice);
            bindObject.cntfax = Helper.StringCollectionToList(CollectObject.cntfax);
            bindObject.cntemail = Helper.StringCollectionToList(CollectObject.cntemail);
            bindObject.cnttdd = Helper.StringCollectionToList(CollectObject.cnttdd);
            bindObject.cntaddr = ArrayToList(CollectObject.cntaddr);
            bindObject.cntpos = CollectObject.cntpos;
            bindObject.hours = CollectObject.hours;
            bindObject.cntinst = CollectObject.cntinst;

            return bindObject;
        }

        /// <summary>
        /// trand form bind object to collection object method
        /// </summary>
        /// <param name="bindObject"></param>
        private cntinfoType BindObjectToCollectionObject(cntinfoBindType bindObject)
        {
            // The names come from _person or _organization, not from bindObject.Item. After
            // SaveContactPrimary, Item refers to one of those same objects. A new cntperpType or
            // cntorgpType is created each time, so the returned record does not share objects with
            // the bind copy.
            cntinfoType CollectObject = new cntinfoType();
            if (bindObject.Item is cntperpBindType)
            {
                CollectObject.Item = new cntperpType();
                ((cntperpType)CollectObject.Item).cntper = Helper.ValidateString(_person.cntper);              
                ((cntperpType)CollectObject.Item).cntorg = Helper.ValidateString(_person.cntorg);
            }
            else if (bindObject.Item is cntorgpBindType)
            {
                CollectObject.Item = new cntorgpType();
                ((cntorgpType)CollectObject.Item).cntper = Helper.ValidateString(_organization.cntper);
                ((cntorgpType)CollectObject.Item).cntorg = Helper.ValidateString(_organization.cntorg);
            }

            CollectObject.cntvoice = Helper.ListToStringCollection(bindObject.cntvoice);
            CollectObject.cntfax = Helper.ListToStringCollection(bindObject.cntfax);
            CollectObject.cntemail = Helper.ListToStringCollection(bindObject.cntemail);
            CollectObject.cnttdd = Helper.ListToStringCollection(bindObject.cnttdd);
            CollectObject.cntaddr = ListToArray(bindObject.cntaddr);
            // Single strings pass through Helper.ValidateString. SaveContactPrimary treats a null
            // result from that method as an empty value.
            CollectObject.cntpos = Helper.ValidateString(bindObject.cntpos);
            CollectObject.hours = Helper.ValidateString(bindObject.hours);
            CollectObject.cntinst = Helper.ValidateString(bindObject.cntinst);

            return CollectObject;
        }

        /// <summary>
        /// Array To List method, We ignore item if it is empty
        /// </summary>
        /// <param name="objs"></param>
        private List<cntaddrBindType> ArrayToList(cntaddrType[] objs)
        {
            // Builds a new bind entry for each array element that is non-null and has at least one
            // of its six fields set. Example: an array of null, an element with only city set, and
            // an element with every field null gives a one-item list. A null or empty array gives
            // an empty list, never null.
            List<cntaddrBindType> listObj = new List<cntaddrBindType>();

            if (objs != null && objs.Length > 0)
            {
                for (int i = 0; i < objs.Length; i++)
                {
                    if (objs[i] != null)
                    {
                        if (objs[i].addrtype != null
                            || objs[i].address != null
                            || objs[i].city != null
                            || objs[i].state != null
                            || objs[i].postal != null
                            || objs[i].country != null)
                        {
                            cntaddrBindType objTemp = new cntaddrBindType();
                            objTemp.addrtype = objs[i].addrtype;
                            objTemp.address = Helper.StringCollectionToList(objs[i].address);
                            objTemp.city = objs[i].city;
                            objTemp.state = objs[i].state;
                            objTemp.postal = objs[i].postal;
                            objTemp.country = objs[i].country;

                            listObj.Add(objTemp);
                        }
                    }
                }
            }

            return listObj;
        }

        /// <summary>
        /// List To Array method, , We ignore item if it is empty
        /// </summary>
        /// <param name="listObj"></param>
        private cntaddrType[] ListToArray(List<cntaddrBindType> listObj)
        {
            // A null or empty list gives null, so the address part is left out of the saved
            // record.
            if (listObj == null || listObj.Count <= 0)
            {
                return null;
            }

            // Entries that pass the test below are first copied into lstTemp, then copied again
            // into a fresh array of exactly lstTemp.Count elements.
            List<cntaddrType> lstTemp = new List<cntaddrType>();
            for (int i = 0; i < listObj.Count; i++)
            {
                if (listObj[i] != null)
                {
                    if (listObj[i].address.Count != 0 
                        || listObj[i].addrtype != string.Empty
                        || listObj[i].postal != string.Empty
                        || listObj[i].city != string.Empty
                        || listObj[i].country != string.Empty
                        || listObj[i].state != string.Empty)
                    {
                        cntaddrType objTemp = new cntaddrType();
                        objTemp.addrtype = listObj[i].addrtype;
                        objTemp.address = Helper.ListToStringCollection(listObj[i].address);
                        objTemp.city = listObj[i].city;
                        objTemp.state = listObj[i].state;
                        objTemp.postal = listObj[i].postal;
                        objTemp.country = listObj[i].country;

                        lstTemp.Add(objTemp);
                    }
                }
            }

            // If every entry was filtered out, null is returned instead of an empty array.
            if (lstTemp.Count <= 0)
            {
                return null;
            }

            cntaddrType[] objs = new cntaddrType[lstTemp.Count];
            for (int i = 0; i < lstTemp.Count; i++)
            {
                objs[i] = new cntaddrType();
                objs[i].address = lstTemp[i].address;
                objs[i].addrtype = lstTemp[i].addrtype;
                objs[i].city = lstTemp[i].city;
                objs[i].country = lstTemp[i].country;
                objs[i].postal = lstTemp[i].postal;
                objs[i].state = lstTemp[i].state;
            }

            return objs;
        }

        /// <summary>
        /// Bind the full address
        /// </summary>
        private void BindFullAddress()
        {
            // Runs its body only while the popup has no data source, so the mappings are added
            // once. An empty or missing cntaddr list gets one blank entry, so the popup always has
            // a current entry to show.
            if (navigatorFullAddress.BindingDataSource == null)
            {
                if (_cntInfoBindType.cntaddr == null || _cntInfoBindType.cntaddr.Count <= 0)
                {
                    _cntInfoBindType.cntaddr = new List<cntaddrBindType>();
                    cntaddrBindType objaddress = new cntaddrBindType();
                    _cntInfoBindType.cntaddr.Add(objaddress);
                }

                navigatorFullAddress.BindingDataSource = _cntInfoBindType.cntaddr;
                // Each mapping ties a control property to a field of the entry at the popup's
                // current position.
                navigatorFullAddress.AddBindMapping(this.comboBoxAddressType, "Text", "addrtype");
                navigatorFullAddress.AddBindMapping(this.textBoxCity, "Text", "city");
                navigatorFullAddress.AddBindMapping(this.textBoxStateProvince, "Text", "state");
                navigatorFullAddress.AddBindMapping(this.textBoxPostal, "Text", "postal");
                navigatorFullAddress.AddBindMapping(this.textBoxCountry, "Text", "country");

                // This mapping gives navigatorAddress the current entry's address list as its data
                // source whenever the popup's position changes.
                navigatorFullAddress.AddBindMapping(this.navigatorAddress, "BindingDataSource", "address");
                BindAddress();
            }
        }

        /// <summary>
        /// Bind the address
        /// </summary>
        private void BindAddress()
        {
            // Gives every entry at least one address line before binding, so moving between
            // entries never lands on an empty line list.
            foreach (cntaddrBindType item in _cntInfoBindType.cntaddr)
            {
                if (item.address.Count == 0)
                {
                    item.address.Add(new FGDCString());
                }
            }

            // The first binding uses the entry at the popup's current position. Later entries are
            // handed over through the BindingDataSource mapping above.
            navigatorAddress.BindingDataSource = _cntInfoBindType.cntaddr[navigatorFullAddress.Position].address;
            navigatorAddress.AddBindMapping(this.textBoxAddress, "Text", "Content");
        }

        /// <summary>
        /// Bind the general arrays(the array of the VoiceTelephone, TDDTTY, Fax, Email)
        /// </summary>
        private void BindGeneral()
        {
            // Each of the four lists is bound once, while its navigator has no data source. An
            // empty list is first seeded with one blank FGDCString, so its text box has a line to
            // edit, and the box's Text is then mapped to the line's Content.
            if (navigatorVoiceTele.BindingDataSource == null)
            {
                if (_cntInfoBindType.cntvoice.Count <= 0)
                {
                    _cntInfoBindType.cntvoice.Add(new FGDCString());
                }

                navigatorVoiceTele.BindingDataSource = _cntInfoBindType.cntvoice;
                navigatorVoiceTele.AddBindMapping(this.textBoxVoiceTele, "Text", "Content");
            }

            if (navigatorTDDTTY.BindingDataSource == null)
            {
                if (_cntInfoBindType.cnttdd.Count <= 0)
                {
                    _cntInfoBindType.cnttdd.Add(new FGDCString());
                }

                navigatorTDDTTY.BindingDataSource = _cntInfoBindType.cnttdd;
                navigatorTDDTTY.AddBindMapping(this.textBoxTDDTTY, "Text", "Content");
            }

            if (navigatorFax.BindingDataSource == null)
            {
                if (_cntInfoBindType.cntfax.Count <= 0)
                {
                    _cntInfoBindType.cntfax.Add(new FGDCString());
                }

                navigatorFax.BindingDataSource = _cntInfoBindType.cntfax;
                navigatorFax.AddBindMapping(this.textBoxFax, "Text", "Content");
            }

            if (navigatorEmail.BindingDataSource == null)
            {
                if (_cntInfoBindType.cntemail.Count <= 0)
                {
                    _cntInfoBindType.cntemail.Add(new FGDCString());
                }

                navigatorEmail.BindingDataSource = _cntInfoBindType.cntemail;
                navigatorEmail.AddBindMapping(this.textBoxEmail, "Text", "Content");
            }
        }

        /// <summary>
        /// Load the data to the Address's control
        /// </summary>
        private void LoadAddress()
        {
            // Address loading is just the one-time binding. After that, the bound controls show
            // the data.
            BindFullAddress();
        }

        /// <summary>
        /// Load the data to the General controls
        /// </summary>
        private void LoadGeneral()
        {
            BindGeneral();

            // Hours and contact instructions are single values, so they are set directly rather
            // than through a navigator.
            textBoxHoursService.Text = _cntInfoBindType.hours;
            textBoxContactInfo.Text = _cntInfoBindType.cntinst;
        }

        /// <summary>
        /// Save the Primary contact
        /// </summary>
        private void SaveContactPrimary()
        {
            // The radio state decides which record receives the boxes. If both names are empty
            // after validation, Item and DisplayValue are cleared. Example: in person mode with
            // only an organization name typed, Item becomes _person and DisplayValue takes
            // _person.cntper.
            if (radioPersonPrimary.Checked == true)
            {
                // Guards keep a record to write into even if the field has been set to null.
                if (_person == null)
                {
                    _person = new cntperpBindType();
                }

                _person.cntper = Helper.ValidateString(textBoxPerson.Text);
                _person.cntorg = Helper.ValidateString(textBoxOrganization.Text);

                if (_person.cntorg == null && _person.cntper == null)
                {
                    _cntInfoBindType.Item = null;
                    _displayValue = string.Empty;
                }
                else
                {
                    _cntInfoBindType.Item = _person;
                    _displayValue = _person.cntper;
                }
            }
            else
            {
                if (_organization == null)
                {
                    _organization = new cntorgpBindType();
                }

                _organization.cntper = Helper.ValidateString(textBoxPerson.Text);
                _organization.cntorg = Helper.ValidateString(textBoxOrganization.Text);

                if (_organization.cntorg == null && _organization.cntper == null)
                {
                    _cntInfoBindType.Item = null;
                    _displayValue = string.Empty;
                }
                else
                {
                    _cntInfoBindType.Item = _organization;
                    _displayValue = _organization.cntorg;
                }
            }

            // Position is saved in either mode.
            _cntInfoBindType.cntpos = Helper.ValidateString(textBoxPosition.Text);
        }

        /// <summary>
        /// Save the Address
        /// </summary>
        private void SaveAddress()
        {
            // Takes back the list the popup edits, including entries added or removed in the
            // popup.
            _cntInfoBindType.cntaddr = (List<cntaddrBindType>)this.navigatorFullAddress.BindingDataSource;

            if (_cntInfoBindType.cntaddr.Count == 1 && _cntInfoBindType.cntaddr[0] == null)
            {
                _cntInfoBindType.cntaddr = null;
            }
        }

        /// <summary>
        /// Save the General
        /// </summary>
        private void SaveGeneral()
        {
            // Each navigator's bound list is passed to Helper.ValidateNavigator.
            // SaveContactInfoType compares each result with null to decide whether the record is
            // empty.
            _cntInfoBindType.cntvoice = Helper.ValidateNavigator(this.navigatorVoiceTele.BindingDataSource);
            _cntInfoBindType.cnttdd = Helper.ValidateNavigator(this.navigatorTDDTTY.BindingDataSource);
            _cntInfoBindType.cntfax = Helper.ValidateNavigator(this.navigatorFax.BindingDataSource);
            _cntInfoBindType.cntemail = Helper.ValidateNavigator(this.navigatorEmail.BindingDataSource);
            _cntInfoBindType.hours = Helper.ValidateString(textBoxHoursService.Text);
            _cntInfoBindType.cntinst = Helper.ValidateString(textBoxContactInfo.Text);
        }

        #endregion

        #region Interface implement

        /// <summary>
        /// Load the Contact Information controls
        /// </summary>
        /// <param name="contactInfoType"></param>
        public void LoadContactInfoType(cntinfoType contactInfoType)
        {
            // A null record is replaced by a new empty cntinfoType, and the form opens in person
            // mode with blank bound controls. Otherwise the primary contact, the addresses and the
            // other fields are loaded in turn.
            _contactInfoType = contactInfoType;
            if (_contactInfoType == null)
            {
                _contactInfoType = new cntinfoType();
                _cntInfoBindType = CollectObjectToBindObject(_contactInfoType);
                radioPersonPrimary.Checked = true;
                BindFullAddress();
                BindGeneral();
            }
            else
            {
                _cntInfoBindType = CollectObjectToBindObject(_contactInfoType);
                LoadContactPrimary();
                LoadAddress();
                LoadGeneral();
            }
            
           // Listeners get an empty element name after each load.
           FireMetadataElementSelected(string.Empty);
        }

        /// <summary>
        /// Save the Contact Information controls
        /// </summary>
        /// <returns>Contact Information type</returns>
        public cntinfoType SaveContactInfoType()
        {
            // The three save steps must run before the emptiness test, because they rewrite the
            // parts of _cntInfoBindType that the test reads.
            SaveContactPrimary();
            SaveAddress();
            SaveGeneral();

            // When the primary contact, the address list, the four repeated lists, the hours and
            // the instructions are all null, the result is null rather than an empty record.
            if (_cntInfoBindType.Item == null
                && _cntInfoBindType.cntaddr == null
                && _cntInfoBindType.cntvoice == null
                && _cntInfoBindType.cnttdd == null
                && _cntInfoBindType.cntfax == null
                && _cntInfoBindType.cntemail == null
                && _cntInfoBindType.hours == null
                && _cntInfoBindType.cntinst == null)
            {
                _contactInfoType = null;
            }
            else
            {
                _contactInfoType = BindObjectToCollectionObject(_cntInfoBindType);
            }
           
            return _contactInfoType;
        }

        /// <summary>
        /// Raises the event only when there are subscribers.
        /// </summary>
        private void FireMetadataElementSelected(string elementName)
        {
            if (MetadataElementSelected != null)
            {
                MetadataElementSelected(this, new MetadataElementSelectedEventArgs(elementName));
            }
        }

        #endregion

        #region Private

        /// <summary>
        /// Which of the two shared-box records is on screen. Person is 0, so it is the default
        /// value of _contactPrimary.
        /// </summary>
        enum ContactPrimary
        {
            Person = 0,
            Organization
        }

        #endregion

        /// <summary>
        /// navigatorFullAddress is a separate popup window that is never added to Controls.
        /// Disposing the child controls in the base class does not reach it, so it is disposed
        /// here.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            if (disposing && (navigatorFullAddress != null))
            {
                navigatorFullAddress.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FGDCContactinfoPanel));
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this.radioOrganizationPrimary = new System.Windows.Forms.RadioButton();
            this.radioPersonPrimary = new System.Windows.Forms.RadioButton();
            this.tableLayoutPanel4 = new System.Windows.Forms.TableLayoutPanel();
            this.labelPersonContact = new System.Windows.Forms.Label();
            this.labelOrganizationContact = new System.Windows.Forms.Label();
            this.labelPosition = new System.Windows.Forms.Label();
            this.textBoxPosition = new System.Windows.Forms.TextBox();
            this.textBoxPerson = new System.Windows.Forms.TextBox();
            this.textBoxOrganization = new System.Windows.Forms.TextBox();
            this.tableLayoutPanel9 = new System.Windows.Forms.TableLayoutPanel();
            this.labelSeperatorPrimaryContact = new System.Windows.Forms.Label();
            this.textBoxContactInfo = new System.Windows.Forms.TextBox();
            this.labelContactInfo = new System.Windows.Forms.Label();
            this.textBoxHoursService = new System.Windows.Forms.TextBox();
            this.labelHoursService = new System.Windows.Forms.Label();
            this.labelEmail = new System.Windows.Forms.Label();
            this.textBoxEmail = new System.Windows.Forms.TextBox();
            this.labelFax = new System.Windows.Forms.Label();
            this.textBoxFax = new System.Windows.Forms.TextBox();
            this.labelTDDTTY = new System.Windows.Forms.Label();
            this.textBoxTDDTTY = new System.Windows.Forms.TextBox();
            this.labelVoiceTelephone = new System.Windows.Forms.Label();
            this.textBoxVoiceTele = new System.Windows.Forms.TextBox();
            this.textBoxCountry = new System.Windows.Forms.TextBox();
            this.textBoxPostal = new System.Windows.Forms.TextBox();
            this.textBoxStateProvince = new System.Windows.Forms.TextBox();
            this.textBoxCity = new System.Windows.Forms.TextBox();
            this.comboBoxAddressType = new System.Windows.Forms.ComboBox();
            this.labelCountry = new System.Windows.Forms.Label();
            this.labelPostal = new System.Windows.Forms.Label();
            this.labelStateProvince = new System.Windows.Forms.Label();
            this.labelCity = new System.Windows.Forms.Label();
            this.labelAddress = new System.Windows.Forms.Label();
            this.labelAddressType = new System.Windows.Forms.Label();
            this.textBoxAddress = new System.Windows.Forms.TextBox();
            this.tableLayoutPanel5 = new System.Windows.Forms.TableLayoutPanel();
            this.navigatorAddress = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
            this.navigatorFullAddress = new Autodesk.Map.Metadata.Common.UI.SimplePopupWindow();
            this.navigatorVoiceTele = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
            this.navigatorFax = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
            this.navigatorEmail = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
            this.navigatorTDDTTY = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
            this.GroupPrimaryContact = new System.Windows.Forms.Panel();
            this._etcContainer = new Autodesk.Map.Metadata.Common.UI.ExpandableTabControl();
            this.groupBoxContactAddress = new System.Windows.Forms.Panel();
            this.groupBoxOtherContact = new System.Windows.Forms.Panel();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel2.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            this.tableLayoutPanel4.SuspendLayout();
            this.tableLayoutPanel9.SuspendLayout();
            this.tableLayoutPanel5.SuspendLayout();
            this.GroupPrimaryContact.SuspendLayout();
            this.groupBoxContactAddress.SuspendLayout();
            this.groupBoxOtherContact.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.tableLayoutPanel3, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.tableLayoutPanel4, 0, 2);
            this.tableLayoutPanel2.Controls.Add(this.tableLayoutPanel9, 0, 1);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // tableLayoutPanel3
            // 
            resources.ApplyResources(this.tableLayoutPanel3, "tableLayoutPanel3");
            this.tableLayoutPanel3.Controls.Add(this.radioOrganizationPrimary, 1, 1);
            this.tableLayoutPanel3.Controls.Add(this.radioPersonPrimary, 1, 0);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            this.tableLayoutPanel3.TabStop = true;
            // 
            // radioOrganizationPrimary
            // 
            resources.ApplyResources(this.radioOrganizationPrimary, "radioOrganizationPrimary");
            this.radioOrganizationPrimary.Name = "radioOrganizationPrimary";
            this.radioOrganizationPrimary.TabStop = true;
            this.radioOrganizationPrimary.UseVisualStyleBackColor = true;
            this.radioOrganizationPrimary.CheckedChanged += new System.EventHandler(this.radioOrganizationPrimary_CheckedChanged);
            // 
            // radioPersonPrimary
            // 
            resources.ApplyResources(this.radioPersonPrimary, "radioPersonPrimary");
            this.radioPersonPrimary.Checked = true;
            this.radioPersonPrimary.Name = "radioPersonPrimary";
            this.radioPersonPrimary.TabStop = true;
            this.radioPersonPrimary.UseCompatibleTextRendering = true;
            this.radioPersonPrimary.UseVisualStyleBackColor = true;
            this.radioPersonPrimary.CheckedChanged += new System.EventHandler(this.radioPersonPrimary_CheckedChanged);
            // 
            // tableLayoutPanel4
            // 
            resources.ApplyResources(this.tableLayoutPanel4, "tableLayoutPanel4");
            this.tableLayoutPanel4.Controls.Add(this.labelPersonContact, 1, 1);
            this.tableLayoutPanel4.Controls.Add(this.labelOrganizationContact, 1, 2);
            this.tableLayoutPanel4.Controls.Add(this.labelPosition, 1, 3);
            this.tableLayoutPanel4.Controls.Add(this.textBoxPosition, 2, 3);
            this.tableLayoutPanel4.Controls.Add(this.textBoxPerson, 2, 1);
            this.tableLayoutPanel4.Controls.Add(this.textBoxOrganization, 2, 2);
            this.tableLayoutPanel4.Name = "tableLayoutPanel4";
            this.tableLayoutPanel4.TabStop = true;
            // 
            // labelPersonContact
            // 
            resources.ApplyResources(this.labelPersonContact, "labelPersonContact");
            this.labelPersonContact.Name = "labelPersonContact";
            // 
            // labelOrganizationContact
            // 
            resources.ApplyResources(this.labelOrganizationContact, "labelOrganizationContact");
            this.labelOrganizationContact.Name = "labelOrganizationContact";
            // 
            // labelPosition
            // 
            resources.ApplyResources(this.labelPosition, "labelPosition");
            this.labelPosition.Name = "labelPosition";
            // 
            // textBoxPosition
            // 
            resources.ApplyResources(this.textBoxPosition, "textBoxPosition");
            this.textBoxPosition.Name = "textBoxPosition";
            // 
            // textBoxPerson
            // 
            resources.ApplyResources(this.textBoxPerson, "textBoxPerson");
            this.textBoxPerson.Name = "textBoxPerson";
            // 
            // textBoxOrganization
            // 
            resources.ApplyResources(this.textBoxOrganization, "textBoxOrganization");
            this.textBoxOrganization.Name = "textBoxOrganization";
            // 
            // tableLayoutPanel9
            // 
            resources.ApplyResources(this.tableLayoutPanel9, "tableLayoutPanel9");
            this.tableLayoutPanel9.Controls.Add(this.labelSeperatorPrimaryContact, 1, 0);
            this.tableLayoutPanel9.Name = "tableLayoutPanel9";
            // 
            // labelSeperatorPrimaryContact
            // 
            resources.ApplyResources(this.labelSeperatorPrimaryContact, "labelSeperatorPrimaryContact");
            this.labelSeperatorPrimaryContact.BackColor = System.Drawing.SystemColors.ControlDark;
            this.labelSeperatorPrimaryContact.Name = "labelSeperatorPrimaryContact";
            // 
            // textBoxContactInfo
            // 
            resources.ApplyResources(this.textBoxContactInfo, "textBoxContactInfo");
            this.textBoxContactInfo.AcceptsReturn = true;
            this.textBoxContactInfo.Name = "textBoxContactInfo";
            // 
            // labelContactInfo
            // 
            resources.ApplyResources(this.labelContactInfo, "labelContactInfo");
            this.labelContactInfo.Name = "labelContactInfo";
            // 
            // textBoxHoursService
            // 
            resources.ApplyResources(this.textBoxHoursService, "textBoxHoursService");
            this.textBoxHoursService.AcceptsReturn = true;
            this.textBoxHoursService.Name = "textBoxHoursService";
            // 
            // labelHoursService
            // 
            resources.ApplyResources(this.labelHoursService, "labelHoursService");
            this.labelHoursService.Name = "labelHoursService";
            // 
            // labelEmail
            // 
            resources.ApplyResources(this.labelEmail, "labelEmail");
            this.labelEmail.Name = "labelEmail";
            // 
            // textBoxEmail
            // 
            resources.ApplyResources(this.textBoxEmail, "textBoxEmail");
            this.textBoxEmail.Name = "textBoxEmail";
            // 
            // labelFax
            // 
            resources.ApplyResources(this.labelFax, "labelFax");
            this.labelFax.Name = "labelFax";
            // 
            // textBoxFax
            // 
            resources.ApplyResources(this.textBoxFax, "textBoxFax");
            this.textBoxFax.Name = "textBoxFax";
            // 
            // labelTDDTTY
            // 
            resources.ApplyResources(this.labelTDDTTY, "labelTDDTTY");
            this.labelTDDTTY.Name = "labelTDDTTY";
            // 
            // textBoxTDDTTY
            // 
            resources.ApplyResources(this.textBoxTDDTTY, "textBoxTDDTTY");
            this.textBoxTDDTTY.Name = "textBoxTDDTTY";
            // 
            // labelVoiceTelephone
            // 
            resources.ApplyResources(this.labelVoiceTelephone, "labelVoiceTelephone");
            this.labelVoiceTelephone.Name = "labelVoiceTelephone";
            // 
            // textBoxVoiceTele
            // 
            resources.ApplyResources(this.textBoxVoiceTele, "textBoxVoiceTele");
            this.textBoxVoiceTele.Name = "textBoxVoiceTele";
            // 
            // textBoxCountry
            // 
            resources.ApplyResources(this.textBoxCountry, "textBoxCountry");
            this.textBoxCountry.Name = "textBoxCountry";
            // 
            // textBoxPostal
            // 
            resources.ApplyResources(this.textBoxPostal, "textBoxPostal");
            this.textBoxPostal.Name = "textBoxPostal";
            // 
            // textBoxStateProvince
            // 
            resources.ApplyResources(this.textBoxStateProvince, "textBoxStateProvince");
            this.textBoxStateProvince.Name = "textBoxStateProvince";
            // 
            // textBoxCity
            // 
            resources.ApplyResources(this.textBoxCity, "textBoxCity");
            this.textBoxCity.Name = "textBoxCity";
            // 
            // comboBoxAddressType
            // 
            resources.ApplyResources(this.comboBoxAddressType, "comboBoxAddressType");
            this.comboBoxAddressType.FormattingEnabled = true;
            this.comboBoxAddressType.Name = "comboBoxAddressType";
            // 
            // labelCountry
            // 
            resources.ApplyResources(this.labelCountry, "labelCountry");
            this.labelCountry.Name = "labelCountry";
            // 
            // labelPostal
            // 
            resources.ApplyResources(this.labelPostal, "labelPostal");
            this.labelPostal.Name = "labelPostal";
            // 
            // labelStateProvince
            // 
            resources.ApplyResources(this.labelStateProvince, "labelStateProvince");
            this.labelStateProvince.Name = "labelStateProvince";
            // 
            // labelCity
            // 
            resources.ApplyResources(this.labelCity, "labelCity");
            this.labelCity.Name = "labelCity";
            // 
            // labelAddress
            // 
            resources.ApplyResources(this.labelAddress, "labelAddress");
            this.labelAddress.ForeColor = System.Drawing.SystemColors.ControlText;
            this.labelAddress.Name = "labelAddress";
            // 
            // labelAddressType
            // 
            resources.ApplyResources(this.labelAddressType, "labelAddressType");
            this.labelAddressType.ForeColor = System.Drawing.SystemColors.ControlText;
            this.labelAddressType.Name = "labelAddressType";
            // 
            // textBoxAddress
            // 
            resources.ApplyResources(this.textBoxAddress, "textBoxAddress");
            this.textBoxAddress.Name = "textBoxAddress";
            // 
            // tableLayoutPanel5
            // 
            resources.ApplyResources(this.tableLayoutPanel5, "tableLayoutPanel5");
            this.tableLayoutPanel5.Controls.Add(this.textBoxPostal, 2, 5);
            this.tableLayoutPanel5.Controls.Add(this.labelAddressType, 1, 1);
            this.tableLayoutPanel5.Controls.Add(this.comboBoxAddressType, 2, 1);
            this.tableLayoutPanel5.Controls.Add(this.labelPostal, 1, 5);
            this.tableLayoutPanel5.Controls.Add(this.labelAddress, 1, 2);
            this.tableLayoutPanel5.Controls.Add(this.textBoxAddress, 2, 2);
            this.tableLayoutPanel5.Controls.Add(this.labelCity, 1, 3);
            this.tableLayoutPanel5.Controls.Add(this.textBoxStateProvince, 2, 4);
            this.tableLayoutPanel5.Controls.Add(this.textBoxCity, 2, 3);
            this.tableLayoutPanel5.Controls.Add(this.labelCountry, 1, 6);
            this.tableLayoutPanel5.Controls.Add(this.labelStateProvince, 1, 4);
            this.tableLayoutPanel5.Controls.Add(this.textBoxCountry, 2, 6);
            this.tableLayoutPanel5.Controls.Add(this.navigatorAddress, 3, 2);
            this.tableLayoutPanel5.Name = "tableLayoutPanel5";
            this.tableLayoutPanel5.TabStop = true;
            // 
            // navigatorAddress
            // 
            this.navigatorAddress.BindingDataSource = null;
            this.navigatorAddress.DeleteEnabled = false;
            resources.ApplyResources(this.navigatorAddress, "navigatorAddress");
            this.navigatorAddress.Name = "navigatorAddress";
            this.navigatorAddress.Position = -1;
            this.navigatorAddress.TabStop = false;
            // 
            // navigatorFullAddress
            // 
            this.navigatorFullAddress.BackColor = System.Drawing.SystemColors.Window;
            this.navigatorFullAddress.BindingDataSource = null;
            resources.ApplyResources(this.navigatorFullAddress, "navigatorFullAddress");
            this.navigatorFullAddress.ControlBox = false;
            this.navigatorFullAddress.DeleteEnabled = false;
            this.navigatorFullAddress.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.navigatorFullAddress.MaximizeBox = false;
            this.navigatorFullAddress.MinimizeBox = false;
            this.navigatorFullAddress.Name = "navigatorFullAddress";
            this.navigatorFullAddress.Position = -1;
            this.navigatorFullAddress.ShowIcon = false;
            this.navigatorFullAddress.ShowInTaskbar = false;
            this.navigatorFullAddress.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.navigatorFullAddress.TabStop = false;
            this.navigatorFullAddress.TopMost = true;
            // 
            // navigatorVoiceTele
            // 
            this.navigatorVoiceTele.BindingDataSource = null;
            this.navigatorVoiceTele.DeleteEnabled = false;
            resources.ApplyResources(this.navigatorVoiceTele, "navigatorVoiceTele");
            this.navigatorVoiceTele.Name = "navigatorVoiceTele";
            this.navigatorVoiceTele.Position = -1;
            this.navigatorVoiceTele.TabStop = false;
            // 
            // navigatorFax
            // 
            this.navigatorFax.BindingDataSource = null;
            this.navigatorFax.DeleteEnabled = false;
            resources.ApplyResources(this.navigatorFax, "navigatorFax");
            this.navigatorFax.Name = "navigatorFax";
            this.navigatorFax.Position = -1;
            this.navigatorFax.TabStop = false;
            // 
            // navigatorEmail
            // 
            this.navigatorEmail.BindingDataSource = null;
            this.navigatorEmail.DeleteEnabled = false;
            resources.ApplyResources(this.navigatorEmail, "navigatorEmail");
            this.navigatorEmail.Name = "navigatorEmail";
            this.navigatorEmail.Position = -1;
            this.navigatorEmail.TabStop = false;
            // 
            // navigatorTDDTTY
            // 
            this.navigatorTDDTTY.BindingDataSource = null;
            this.navigatorTDDTTY.DeleteEnabled = false;
            resources.ApplyResources(this.navigatorTDDTTY, "navigatorTDDTTY");
            this.navigatorTDDTTY.Name = "navigatorTDDTTY";
            this.navigatorTDDTTY.Position = -1;
            this.navigatorTDDTTY.TabStop = false;
            // 
            // GroupPrimaryContact
            // 
            this.GroupPrimaryContact.Controls.Add(this.tableLayoutPanel2);
            resources.ApplyResources(this.GroupPrimaryContact, "GroupPrimaryContact");
            this.GroupPrimaryContact.Name = "GroupPrimaryContact";
            // 
            // _etcContainer
            // 
            resources.ApplyResources(this._etcContainer, "_etcContainer");
            this._etcContainer.BackColor = System.Drawing.SystemColors.HotTrack;
            this._etcContainer.Name = "_etcContainer";
            this._etcContainer.TabStop = false;
            // 
            // groupBoxContactAddress
            // 
            this.groupBoxContactAddress.Controls.Add(this.tableLayoutPanel5);
            resources.ApplyResources(this.groupBoxContactAddress, "groupBoxContactAddress");
            this.groupBoxContactAddress.Name = "groupBoxContactAddress";
            // 
            // groupBoxOtherContact
            // 
            this.groupBoxOtherContact.Controls.Add(this.tableLayoutPanel1);
            resources.ApplyResources(this.groupBoxOtherContact, "groupBoxOtherContact");
            this.groupBoxOtherContact.Name = "groupBoxOtherContact";
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.textBoxContactInfo, 2, 6);
            this.tableLayoutPanel1.Controls.Add(this.navigatorEmail, 3, 4);
            this.tableLayoutPanel1.Controls.Add(this.labelContactInfo, 1, 6);
            this.tableLayoutPanel1.Controls.Add(this.labelHoursService, 1, 5);
            this.tableLayoutPanel1.Controls.Add(this.textBoxHoursService, 2, 5);
            this.tableLayoutPanel1.Controls.Add(this.navigatorFax, 3, 3);
            this.tableLayoutPanel1.Controls.Add(this.navigatorVoiceTele, 3, 1);
            this.tableLayoutPanel1.Controls.Add(this.textBoxEmail, 2, 4);
            this.tableLayoutPanel1.Controls.Add(this.navigatorTDDTTY, 3, 2);
            this.tableLayoutPanel1.Controls.Add(this.textBoxVoiceTele, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.textBoxFax, 2, 3);
            this.tableLayoutPanel1.Controls.Add(this.labelVoiceTelephone, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.textBoxTDDTTY, 2, 2);
            this.tableLayoutPanel1.Controls.Add(this.labelTDDTTY, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.labelEmail, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.labelFax, 1, 3);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // FGDCContactinfoPanel
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.Add(this.groupBoxOtherContact);
            this.Controls.Add(this.groupBoxContactAddress);
            this.Controls.Add(this._etcContainer);
            this.Controls.Add(this.GroupPrimaryContact);
            this.Name = "FGDCContactinfoPanel";
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel3.ResumeLayout(false);
            this.tableLayoutPanel3.PerformLayout();
            this.tableLayoutPanel4.ResumeLayout(false);
            this.tableLayoutPanel4.PerformLayout();
            this.tableLayoutPanel9.ResumeLayout(false);
            this.tableLayoutPanel5.ResumeLayout(false);
            this.tableLayoutPanel5.PerformLayout();
            this.GroupPrimaryContact.ResumeLayout(false);
            this.groupBoxContactAddress.ResumeLayout(false);
            this.groupBoxOtherContact.ResumeLayout(false);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
