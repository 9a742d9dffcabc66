/*
 * Edits a standard order process record through a control that has two modes: one free-text
 * non-digital description, or a list of digital forms. LoadStandardOrderProcessType deserializes
 * the incoming value into a stdorderType. It copies the order text into the text boxes and
 * converts each digital form into a tree of bind objects: digital form, then online and offline
 * options, then computer contacts, with string lists at the leaves. It pads every empty list with
 * one blank entry and then binds a chain of PopupNavigators to that tree. The event handlers
 * locate the current node by reading the navigator positions as a chain of indexes: digital form,
 * then online transfer, then computer contact, or offline transfer. SaveStandardOrderProcessType
 * turns the tree back into schema objects, drops empty parts and serializes the result into the
 * same value object. Entering any field raises MetadataElementSelected with that field's element
 * name.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;

using Autodesk.Gis.Map.UI;
using Autodesk.Gis.Map.UI.Components;
using Autodesk.Map.Metadata.Common.UI;



namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    public partial class FGDCStandardOrderProcessPanel : UserControl
    {
        #region Fields

        /// <summary>
        /// The value handed to LoadStandardOrderProcessType. Save writes DisplayValue and EditValue
        /// back into this same object and returns it, so Load must run before Save.
        /// </summary>
        private DataGridViewCustomEditingValue _editValue;
        /// <summary>
        /// The deserialized record. Save fills it in, creates one if Load found nothing, and sets
        /// it back to null when every part ends up empty.
        /// </summary>
        private stdorderType _stdorderType;
        /// <summary>
        /// The editable digital forms, used as the data source of navigatorDigitalForm. After Load
        /// it holds at least one entry. Every handler indexes it with
        /// navigatorDigitalForm.Position.
        /// </summary>
        List<digformBindType> _digformBindTypes;

       
        #endregion


        #region Constructors

        /// <summary>
        /// Only arranges controls, wires events and fills the fixed pick lists. No data is bound
        /// until LoadStandardOrderProcessType runs.
        /// </summary>
        public FGDCStandardOrderProcessPanel()
        {
            InitializeComponent();

            // Both mode panels share _mainPanel and both fill it. The two form-kind radio handlers
            // show one and hide the other; neither panel is removed.
            _mainPanel.Controls.Add(_mainPanelNonDigital);
            _mainPanel.Controls.Add(_mainPanelDigital);
            
            _mainPanelNonDigital.Dock = DockStyle.Fill;
            _mainPanelDigital.Dock = DockStyle.Fill;

            TabIndex = 0;
            TabStop = true;

            // Layout is suspended while the expandable pages are built and resized, so the
            // container lays out once at ResumeLayout instead of after each change.
            SuspendLayout();

            // Create GeneralInfo Expander
            ExpandablePage gp = new ExpandablePage();
            gp.TabIndex = 0;
            gp.TabStop = true;
            gp.Text = ResourceMgr.Instance.GetString("StandardOrderProcess_Title_General");
            // The general page gets a fixed height. Its docked content gets only this much room
            // inside the page.
            gp.Height = 140;
            _groupGeneralInfo.Dock = DockStyle.Fill;
            gp.Controls.Add(_groupGeneralInfo);

            // Create StandardOrderProcess Expander
            ExpandablePage sp = new ExpandablePage();
            sp.TabIndex = 1;
            sp.TabStop = true;
            sp.Text = ResourceMgr.Instance.GetString("StandardOrderProcess_Title_StandardOrderProcess");
            // This page is much taller because it holds the mode radios and the whole digital form
            // editor.
            sp.Height = 491;
            _groupStandardOrderProcess.Dock = DockStyle.Fill;
            sp.Controls.Add(_groupStandardOrderProcess);

            // Add Expander to ExpandableTabControl
            _etcContainer.AddPage(sp);
            // The standard order process page is added before the general info page. Any on-screen
            // order that results depends on ExpandableTabControl.AddPage.
            _etcContainer.AddPage(gp);
            _etcContainer.Dock = DockStyle.Fill;
            _etcContainer.TabIndex = 0;
            _etcContainer.TabStop = true;

            ResumeLayout();

            
            // The tab control fills Panel2 of splitContainerDigital, under the type header row
            // that sits in Panel1.
            tabControlDigitalForm.Dock = DockStyle.Fill;

            // Register the Popup Navigator event
            this.navigatorDigitalForm.DeletingItem += new EventHandler(this.navigatorDigitalForm_DeletingItem);
            // Only the digital form and computer contact navigators handle PositionChange. They
            // copy the kind stored in the newly current item into the matching radio buttons.
            this.navigatorDigitalForm.PositionChange += new EventHandler(this.navigatorDigitalForm_PositionChange);
            this.navigatorOnlineTransfer.DeletingItem += new EventHandler(this.navigatorOnlineTransfer_DeletingItem);
            this.navigatorOfflineTransfer.DeletingItem += new EventHandler(this.navigatorOfflineTransfer_DeletingItem);
            this.navigatorComputerContact.DeletingItem += new EventHandler(this.navigatorComputerContact_DeletingItem);
            this.navigatorComputerContact.PositionChange += new EventHandler(this.navigatorComputerContact_PositionChange);
            this.navigatorDialupFileName.DeletingItem += new EventHandler(this.navigatorDialupFileName_DeletingItem);
            this.navigatorDialupTelephone.DeletingItem += new EventHandler(this.navigatorDialupTelephone_DeletingItem);
            this.navigatorRecordingFormat.DeletingItem += new EventHandler(this.navigatorRecordingFormat_DeletingItem);
            this.navigatorRecordingDensity.DeletingItem += new EventHandler(this.navigatorRecordingDensity_DeletingItem);
            // Every string-list navigator gets a DeletingItem handler that passes its own list, at
            // the current nested position, to Helper.navigatorDeletingItem.
            this.navigatorNetworkResourceName.DeletingItem+=new EventHandler(navigatorNetworkResourceName_DeletingItem);
           
            // Each Enter handler reports the element name of the field that got focus, so a
            // listener can show help for that element.
            this.textBoxOrderingInstructions.Enter += new System.EventHandler(this.textBoxOrderingInstructions_Enter);
            this.textBoxFees.Enter += new System.EventHandler(this.textBoxFees_Enter);
            this.textBoxTurnaround.Enter += new System.EventHandler(this.textBoxTurnaround_Enter);
            this.textBoxNondigitalForm.Enter += new System.EventHandler(this.textBoxNondigitalForm_Enter);
            this.comboBoxFormatName.Enter += new System.EventHandler(this.comboBoxFormatName_Enter);
            this.textBoxSpecification.Enter += new System.EventHandler(this.textBoxSpecification_Enter);
            this.textBoxFormatVersion.Enter += new System.EventHandler(this.textBoxFormatVersion_Enter);
            this.textBoxTransferSize.Enter += new System.EventHandler(this.textBoxTransferSize_Enter);
            this.textBoxInformationContact.Enter += new System.EventHandler(this.textBoxInformationContact_Enter);
            this.textBoxFileDecompressionTechnique.Enter += new System.EventHandler(this.textBoxFileDecompressionTechnique_Enter);
            this.textBoxAccessInstructions.Enter+=new System.EventHandler(this.textBoxAccessInstructions_Enter);
            this.textBoxOnlineComputerOperatingSystem.Enter+=new System.EventHandler(this.textBoxOnlineComputerOperatingSystem_Enter);
            this.textBoxNetworkResourceName.Enter+=new System.EventHandler(this.textBoxNetworkResourceName_Enter);
            this.textBoxLowestBPS.Enter+=new System.EventHandler(this.textBoxLowestBPS_Enter);
            this.textBoxHighestBPS.Enter+=new System.EventHandler(this.textBoxHighestBPS_Enter);
            this.comboBoxDateBits.Enter+=new System.EventHandler(this.comboBoxDateBits_Enter);
            this.comboBoxStopBits.Enter+=new System.EventHandler(this.comboBoxStopBits_Enter);
            this.comboBoxParity.Enter+=new System.EventHandler(this.comboBoxParity_Enter);
            this.comboBoxCompression.Enter+=new System.EventHandler(this.comboBoxCompression_Enter);
            this.textBoxDialupFileName.Enter += new System.EventHandler(this.textBoxDialupFileName_Enter);
            this.textBoxDialupTelephone.Enter+=new System.EventHandler(this.textBoxDialupTelephone_Enter);
            this.comboBoxOfflineMedia.Enter+=new System.EventHandler(this.comboBoxOfflineMedia_Enter);
            
            this.textBoxRecordingDensity.Enter+=new System.EventHandler(this.textBoxRecordingDensity_Enter);
            this.textBoxRecordingDensityUnits.Enter+=new System.EventHandler(this.textBoxRecordingDensityUnits_Enter);
            this.textBoxRecordingFormat.Enter+=new System.EventHandler(this.textBoxRecordingFormat_Enter);
            this.textBoxCompatibilityInformation.Enter+=new System.EventHandler(this.textBoxCompatibilityInformation_Enter);

            // Format names are added as plain codes and are not localized. The combo is bound on
            // its Text property, so the text shown is the value that gets stored.
            string[] formatNameCollec = { "ARCE", "ARCG", "ASCII", "BIL", "BIP", "BSQ", "CDF", "CFF", "COORD", 
                    "DEM", "DFAD", "DGN", "DIGEST", "DLG", "DTED", "DWG", "DX90", "DXF", "ERDAS", "GRASS", 
                    "HDF", "IGDS", "IGES", "MOSS", "netCDF", "NITF", "RPF", "RVC", "RVF", "SDTS", "SIF", "SLF", "TIFF", 
                    "TGRLN", "VPF"};
            this.comboBoxFormatName.Items.AddRange(formatNameCollec);

            // Offline media names come from resources, so the text stored in offmedia is the
            // localized string the user picked or typed.
            string[] offmediaCollec = { ResourceMgr.Instance.GetString("CDROM"), 
                    ResourceMgr.Instance.GetString("inchfloppydisk312"), 
                    ResourceMgr.Instance.GetString("inchfloppydisk514"), 
                    ResourceMgr.Instance.GetString("tracktape9"), 
                    ResourceMgr.Instance.GetString("mmcartridgetape4"), 
                    ResourceMgr.Instance.GetString("mmcartridgetape8"), 
                    ResourceMgr.Instance.GetString("inchcartridgetape14") };
           // Added to comboBoxOfflineMedia, whose Text is bound to offmedia in BindOffline.
           this.comboBoxOfflineMedia.Items.AddRange(offmediaCollec);

            string[] numdataCollec = { "7", "8" };
            // The "DateBits" combo is bound to numdata in BindComputerContact, so these two
            // choices fill that field.
            this.comboBoxDateBits.Items.AddRange(numdataCollec);

            string[] numstopCollec = { "1", "2" };
            // Bound to numstop in BindComputerContact.
            this.comboBoxStopBits.Items.AddRange(numstopCollec);

            string[] parityCollec = { ResourceMgr.Instance.GetString("StandardOrderProcess_None"), 
                ResourceMgr.Instance.GetString("StandardOrderProcess_Odd"), 
                ResourceMgr.Instance.GetString("StandardOrderProcess_Even"), 
                ResourceMgr.Instance.GetString("StandardOrderProcess_Mark"), 
                ResourceMgr.Instance.GetString("StandardOrderProcess_Space") };
            // Parity names are localized too, so a saved parity value is the resource text and not
            // a fixed code.
            this.comboBoxParity.Items.AddRange(parityCollec);

            string[] compressCollec = { "V.32", "V.32bis" , "V.42" , "V.42bis" };
            // Bound to compress. These entries are plain strings, added as they stand.
            this.comboBoxCompression.Items.AddRange(compressCollec);

            // Each of these three group boxes holds a navigator, which is shifted right so it sits
            // after the box caption. Each box is handled exactly once, because the helper changes
            // the caption.
            LocateNavigatorOnGroupBox(this.groupBoxOnlineCollection,this.navigatorOnlineTransfer);
            LocateNavigatorOnGroupBox(this.groupBoxComputerContact,this.navigatorComputerContact);
            LocateNavigatorOnGroupBox(this.groupBoxOfflineCollection,this.navigatorOfflineTransfer);
           
        }


        /// <summary>
        /// Pads the group box caption with spaces and measures the padded caption in the box's own
        /// font. It then places the navigator 6 pixels past that width. The caption is changed for
        /// good, so a second call on the same box would pad it again and push the navigator further
        /// right.
        /// </summary>
        private void LocateNavigatorOnGroupBox(GroupBox groupBox, PopupNavigator navigator)
        {
            // CreateGraphics gives a Graphics object that must be disposed; that happens as soon
            // as the measurement is taken.
            System.Drawing.Graphics graphics = groupBox.CreateGraphics();
            groupBox.Text = groupBox.Text + "            ";
            // The measurement includes the added spaces, so the navigator lands past the padded
            // caption and not at the end of the visible words.
            System.Drawing.SizeF sizef = graphics.MeasureString(groupBox.Text, groupBox.Font);
            graphics.Dispose();
            // The cast drops the fraction before the offset is added: a measured width of 120.7
            // gives Left = 120 + 6 = 126.
            navigator.Left = (int)sizef.Width + 6;
        }

        #endregion

        /// <summary>
        /// Raises MetadataElementSelected only when a handler is attached. Load passes an empty
        /// name to clear any earlier selection.
        /// </summary>
        private void FireMetadataElementSelected(string elementName)
        {
            if (MetadataElementSelected != null)
            {
                MetadataElementSelected(this, new MetadataElementSelectedEventArgs(elementName));
            }
        }

        private void textBoxCompatibilityInformation_Enter(object sender, EventArgs e)
        {
            // Each of these handlers passes one fixed element name; only the format version
            // handler chooses between two.
            FireMetadataElementSelected("compat");
        }

        private void textBoxRecordingFormat_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("recfmt");
        }

        private void textBoxRecordingDensityUnits_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("recdenu");
        }

        private void textBoxRecordingDensity_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("recden");
        }

        private void comboBoxOfflineMedia_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("offmedia");
        }

        private void textBoxDialupTelephone_Enter(object sender, EventArgs e)
        {
            // Dial-up fields report their own names even though they share a panel with the
            // network field.
            FireMetadataElementSelected("dialtel");
        }

        private void textBoxDialupFileName_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("dialfile");
        }

        private void comboBoxCompression_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("compress");
        }

        private void comboBoxParity_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("parity");
        }

        private void comboBoxStopBits_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("numstop");
        }

        private void comboBoxDateBits_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("numdata");
        }

        private void textBoxHighestBPS_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("highbps");
        }

        private void textBoxLowestBPS_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("lowbps");
        }

        private void textBoxNetworkResourceName_Enter(object sender, EventArgs e)
        {
            // The network field is in panelNetwork, which Load moves into panel3 next to the
            // dial-up panel.
            FireMetadataElementSelected("networkr");
        }

        private void textBoxOnlineComputerOperatingSystem_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("oncomp");
        }

        private void textBoxAccessInstructions_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("accinstr");
        }

        private void textBoxFileDecompressionTechnique_Enter(object sender, EventArgs e)
        {
            
            // The fixed names used by these handlers match the element names that the bind objects
            // and schema types use.
            FireMetadataElementSelected("filedec");
        }

        private void textBoxInformationContact_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("formcont");
        }

        private void textBoxTransferSize_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("transize");
        }

        private void textBoxFormatVersion_Enter(object sender, EventArgs e)
        {
            // The element name follows the radio state, in the same way SaveDigitalType picks
            // ItemElementName. If neither radio is checked, "formvern" is reported.
            if (this.radioButtonDate.Checked)
            {
                 FireMetadataElementSelected("formverd");
            }
            else
            {
                 FireMetadataElementSelected("formvern");
            }
        }

        private void textBoxSpecification_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("formspec");
        }

        private void comboBoxFormatName_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("formname");
        }

        private void textBoxNondigitalForm_Enter(object sender, EventArgs e)
        {
            // The non-digital text box reports "nondig". On save its text becomes the only entry
            // in Items.
            FireMetadataElementSelected("nondig");
        }

        private void textBoxTurnaround_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("turnarnd");
        }

        private void textBoxFees_Enter(object sender, EventArgs e)
        {
            FireMetadataElementSelected("fees");
        }

        private void textBoxOrderingInstructions_Enter(object sender, EventArgs e)
        {
            // Ordering, fees and turnaround are the three general fields; Save writes them into
            // the record directly.
            FireMetadataElementSelected("ordering");
        }

        #region Bind Data

        #region Bind to Regets
        /// <summary>
        /// The list passed here is the current computer's networkr, found through the chain of
        /// digital form, online transfer and computer contact positions. All three positions must
        /// be valid indexes, which the padding in Load provides.
        /// </summary>
        private void navigatorNetworkResourceName_DeletingItem(object sender, EventArgs e)
        {
            Helper.navigatorDeletingItem(this.navigatorNetworkResourceName, this.textBoxNetworkResourceName, _digformBindTypes[navigatorDigitalForm.Position].onItems[this.navigatorOnlineTransfer.Position].computer[this.navigatorComputerContact.Position].networkr);
        }

        private void navigatorRecordingDensity_DeletingItem(object sender, EventArgs e)
        {
            // Hands the current offline option's recden list, found through the digital form and
            // offline transfer positions, to the shared deletion helper.
            Helper.navigatorDeletingItem(this.navigatorRecordingDensity, this.textBoxRecordingDensity, _digformBindTypes[this.navigatorDigitalForm.Position].offItems[this.navigatorOfflineTransfer.Position].recden);
        }

        private void navigatorRecordingFormat_DeletingItem(object sender, EventArgs e)
        {
            // The same pattern for the recfmt list of the current offline option.
            Helper.navigatorDeletingItem(this.navigatorRecordingFormat, this.textBoxRecordingFormat, _digformBindTypes[this.navigatorDigitalForm.Position].offItems[this.navigatorOfflineTransfer.Position].recfmt);
        }

        private void navigatorDialupTelephone_DeletingItem(object sender, EventArgs e)
        {
            // Dial-up telephone numbers live on the current computer contact, so the index chain
            // goes three levels deep.
            Helper.navigatorDeletingItem(this.navigatorDialupTelephone, this.textBoxDialupTelephone, _digformBindTypes[this.navigatorDigitalForm.Position].onItems[this.navigatorOnlineTransfer.Position].computer[this.navigatorComputerContact.Position].dialtel);
        }

        private void navigatorDialupFileName_DeletingItem(object sender, EventArgs e)
        {
            // Dial-up file names follow the same three-level path as the telephone list.
            Helper.navigatorDeletingItem(this.navigatorDialupFileName, this.textBoxDialupFileName, _digformBindTypes[this.navigatorDigitalForm.Position].onItems[this.navigatorOnlineTransfer.Position].computer[this.navigatorComputerContact.Position].dialfile);
        }
        #endregion

        #region Bind to Lists
        /// <summary>
        /// Deleting from a list with more than one contact removes the current one. The last
        /// contact is never removed; it is blanked in place instead. For example, with two
        /// contacts, one is left; with one, its fields become empty, its kind becomes network and
        /// each string list holds one empty entry.
        /// </summary>
        private void navigatorComputerContact_DeletingItem(object sender, EventArgs e)
        {
            List<computerBindType> items = _digformBindTypes[navigatorDigitalForm.Position].onItems[navigatorOnlineTransfer.Position].computer;
            if (items.Count > 1)
            {
                this.navigatorComputerContact.RemovesCurrent();
            }
            else
            {
                computerBindType item = items[0];
                item.compress = string.Empty;
                // The reset contact falls back to the network kind.
                item.ComputerItemType = computerBindType.ComputerType.network;
                // Each string list is cleared and given one blank entry, because the child
                // navigators bound to these lists expect a current item.
                item.dialfile.Clear();
                item.dialfile.Add(new FGDCString(string.Empty));
                item.dialtel.Clear();
                item.dialtel.Add(new FGDCString(string.Empty));
                item.highbps= string.Empty;
                item.lowbps = string.Empty;
                item.networkr.Clear();
                item.networkr.Add(new FGDCString(string.Empty));
                item.numdata = string.Empty;
                item.numstop = string.Empty;
                item.parity = string.Empty;
                // The lists are the same objects, only emptied and refilled, so each navigator
                // that shows them is refreshed to redraw from the new contents.
                navigatorComputerContact.RefreshValue();
                navigatorDialupFileName.RefreshValue();
                navigatorDialupTelephone.RefreshValue();
                navigatorNetworkResourceName.RefreshValue();
            }
        }

        /// <summary>
        /// Follows the same rule as the contact handler: remove while others remain, otherwise
        /// blank the only offline option, keeping one empty recden and one empty recfmt entry.
        /// </summary>
        private void navigatorOfflineTransfer_DeletingItem(object sender, EventArgs e)
        {
            List<offoptnBindType> items = _digformBindTypes[navigatorDigitalForm.Position].offItems;
            if (items.Count > 1)
            {
                this.navigatorOfflineTransfer.RemovesCurrent();
            }
            else
            {
                offoptnBindType item = items[0];
                item.compat = string.Empty;
                item.offmedia = string.Empty;
                item.recden.Clear();
                item.recden.Add(new FGDCString(string.Empty));
                item.recdenu = string.Empty;
                item.recfmt.Clear();
                item.recfmt.Add(new FGDCString(string.Empty));
                // The offline navigator and the two recording navigators under it are refreshed so
                // their boxes show the blanked values.
                this.navigatorOfflineTransfer.RefreshValue();
                navigatorRecordingDensity.RefreshValue();
                navigatorRecordingFormat.RefreshValue();
            }
        }

        /// <summary>
        /// Removes the current online option, or blanks the last one. Blanking replaces its
        /// computer list with a single new contact.
        /// </summary>
        private void navigatorOnlineTransfer_DeletingItem(object sender, EventArgs e)
        {
            List<onlinoptBindType> items = _digformBindTypes[navigatorDigitalForm.Position].onItems;
            if (items.Count > 1)
            {
                navigatorOnlineTransfer.RemovesCurrent();
            }
            else
            {
                onlinoptBindType item = items[0];
                item.accinstr = string.Empty;
                item.computer.Clear();
                item.computer.Add(new computerBindType());
                item.oncomp = string.Empty;
                // The contact and its three string-list navigators are refreshed as well, because
                // the computer list behind them was rebuilt.
                this.navigatorOnlineTransfer.RefreshValue();
                navigatorComputerContact.RefreshValue();
                navigatorDialupFileName.RefreshValue();
                navigatorDialupTelephone.RefreshValue();
                navigatorNetworkResourceName.RefreshValue();
            }
            
        }

      
        #endregion

        /// <summary>
        /// The last digital form is reset instead of removed: its text fields become empty, its
        /// version kind becomes Date, and it gets a single new online option and a single new
        /// offline option.
        /// </summary>
        private void navigatorDigitalForm_DeletingItem(object sender, EventArgs e)
        {
            if (_digformBindTypes.Count > 1)
            {
                this.navigatorDigitalForm.RemovesCurrent();
            }
            else
            {
                digformBindType digformItem = _digformBindTypes[0];
                digformItem.DigFormItemType = digformBindType.CheckedItemType.Date;
                digformItem.filedec = string.Empty;
                digformItem.formcont = string.Empty;
                digformItem.formname = string.Empty;
                digformItem.formspec = string.Empty;
                digformItem.Item = string.Empty;
                digformItem.offItems.Clear();
                digformItem.offItems.Add(new offoptnBindType());
                digformItem.onItems.Clear();
                digformItem.onItems.Add(new onlinoptBindType());
                digformItem.transize = string.Empty;

                // The reset touches every level of the tree, so all nine navigators are refreshed,
                // from the digital form down to the recording lists.
                navigatorDigitalForm.RefreshValue();
                navigatorOnlineTransfer.RefreshValue();
                navigatorComputerContact.RefreshValue();
                navigatorDialupFileName.RefreshValue();
                navigatorDialupTelephone.RefreshValue();
                navigatorNetworkResourceName.RefreshValue();
                navigatorOfflineTransfer.RefreshValue();
                navigatorRecordingDensity.RefreshValue();
                navigatorRecordingFormat.RefreshValue();
            }
        }

        /// <summary>
        /// Copies the version kind stored in the newly current form into the radio buttons. Setting
        /// Checked raises the radio handler, which writes the same kind back into that form. A kind
        /// other than Date or Number leaves the radios as they are.
        /// </summary>
        private void navigatorDigitalForm_PositionChange(object sender, EventArgs e)
        {
            if (_digformBindTypes[navigatorDigitalForm.Position].DigFormItemType == digformBindType.CheckedItemType.Date)
            {
                this.radioButtonDate.Checked = true;
            }
            if (_digformBindTypes[navigatorDigitalForm.Position].DigFormItemType == digformBindType.CheckedItemType.Number)
            {
                this.radioButtonNumber.Checked = true;
            }
           
        }

        /// <summary>
        /// Selects the radio for the current contact's kind. Its CheckedChanged handler then shows
        /// the network panel or the dial-up panel.
        /// </summary>
        private void navigatorComputerContact_PositionChange(object sender,EventArgs e)
        {
            computerBindType computerItem = _digformBindTypes[navigatorDigitalForm.Position].onItems[navigatorOnlineTransfer.Position].computer[navigatorComputerContact.Position];
            if (computerItem.ComputerItemType == computerBindType.ComputerType.network)
            {
                this.radioButtonNetworkAddress.Checked=true;
            }
            if (computerItem.ComputerItemType == computerBindType.ComputerType.dialinst)
            {
                this.radioButtonDialupInstructions.Checked=true;
            }
        }

        /// <summary>
        /// Turns schema contacts into bind contacts. A dialinstType item is copied field by field.
        /// A string[] item becomes a network contact. Null entries and other item types are
        /// skipped. Null or empty input gives an empty list, never null.
        /// </summary>
        private List<computerBindType> ComputerArrayToList(computerType[] objs)
        {
            List<computerBindType> ret = new List<computerBindType>();
            if ((objs == null) || (objs.Length <= 0))
                return ret;

            for (int i = 0; i < objs.Length; i++)
            {
                computerBindType item = new computerBindType();
                if ((objs[i] != null) && (objs[i].Item is dialinstType))
                {
                    item.ComputerItemType = computerBindType.ComputerType.dialinst;
                    item.lowbps = ((dialinstType)(objs[i].Item)).lowbps;
                    item.highbps = ((dialinstType)(objs[i].Item)).highbps;
                    item.numdata = ((dialinstType)(objs[i].Item)).numdata;
                    item.numstop = ((dialinstType)(objs[i].Item)).numstop;
                    item.compress = ((dialinstType)(objs[i].Item)).compress;
                    item.dialfile = Helper.StringCollectionToList(((dialinstType)(objs[i].Item)).dialfile);
                    item.dialtel = Helper.StringCollectionToList(((dialinstType)(objs[i].Item)).dialtel);
                    item.parity = ((dialinstType)(objs[i].Item)).parity;

                    // A dial-up contact is kept only if at least one field has content, so a
                    // dial-in block that is empty throughout is dropped on load.
                    if (((item.lowbps != "") && (item.lowbps != null)) ||
                        ((item.highbps != null) && (item.highbps != "")) ||
                        ((item.numdata != null) && (item.numdata != "")) ||
                        ((item.numstop != null) && (item.numstop != "")) ||
                        ((item.compress != null) && (item.compress != "")) ||
                        ((item.dialfile != null) && (item.dialfile.Count > 0)) ||
                        ((item.dialtel != null) && (item.dialtel.Count > 0)) ||
                        ((item.parity != null) && (item.parity != "")))
                        ret.Add(item);
                }
                else if ((objs[i] != null) && (objs[i].Item is string[]))
                {
                    item.ComputerItemType = computerBindType.ComputerType.network;
                    item.networkr = Helper.StringCollectionToList((string[])(objs[i].Item));
                    // A network contact is kept only if its converted address list has entries.
                    // For example, input of an all-empty dialinst followed by string[] {"a"}
                    // yields one network contact.
                    if ((item.networkr != null) && (item.networkr.Count > 0))
                        ret.Add(item);
                }
            }

            return ret;
        }

        /// <summary>
        /// The reverse of ComputerArrayToList. It returns null for null or empty input, and also
        /// when no contact survives, so an empty computer element is left out.
        /// </summary>
        private computerType[] ListToComputerArray(List<computerBindType> list)
        {
            if ((list == null) || (list.Count <= 0))
                return null;

            List<computerType> ret = new List<computerType>();
            for (int i = 0; i < list.Count; i++)
            {
                computerType item = new computerType();
                if (list[i].ComputerItemType == computerBindType.ComputerType.network)
                {
                    // This reads networkr.Count without a null check; the lists are non-null
                    // because Load and the delete handlers always give them at least one entry.
                    if (list[i].networkr.Count > 0)
                    {
                        item.Item = Helper.ListToStringCollection(list[i].networkr);
                        // A network contact whose list converts to null is dropped.
                        if (item.Item != null)
                            ret.Add(item);
                    }
                }
                else
                {
                    // Dial-up contacts are written with no emptiness check; whatever remains empty
                    // is left for Helper.RemoveEmptyElement to strip after serialization.
                    dialinstType dialInst = new dialinstType();
                    dialInst.compress = list[i].compress;
                    dialInst.highbps = list[i].highbps;
                    dialInst.lowbps = list[i].lowbps;
                    dialInst.numdata = list[i].numdata;
                    dialInst.numstop = list[i].numstop;
                    dialInst.parity = list[i].parity;
                    dialInst.dialfile = Helper.ListToStringCollection(list[i].dialfile);
                    dialInst.dialtel = Helper.ListToStringCollection(list[i].dialtel);
                    item.Item = dialInst;
                    ret.Add(item);
                }
            }
            if (ret.Count <= 0)
                return null;

            // Copies the kept contacts into an array of exactly their count.
            computerType[] retValue = new computerType[ret.Count];
            for (int i = 0; i < ret.Count; i++)
                retValue[i] = ret[i];
            
            return retValue;
        }

        /// <summary>
        /// digtopt is a mixed array holding online and offline options. This method takes only the
        /// onlinoptType entries and keeps each one that has access instructions, a computer
        /// description or at least one contact.
        /// </summary>
        private List<onlinoptBindType> OnlineArrayToList(object[] objs)
        {
            List<onlinoptBindType> ret = new List<onlinoptBindType>();
            if ((objs == null) || (objs.Length <= 0))
                return ret;

            for (int i = 0; i < objs.Length; i++)
            {
                onlinoptBindType item = new onlinoptBindType();
                if (objs[i] is onlinoptType)
                {
                    item.accinstr = ((onlinoptType)(objs[i])).accinstr;
                    item.oncomp = ((onlinoptType)(objs[i])).oncomp;
                    item.computer = ComputerArrayToList(((onlinoptType)(objs[i])).computer);
                    if ((item.accinstr != null && item.accinstr != "") ||
                        (item.oncomp != null && item.oncomp != "") ||
                        (item.computer != null && item.computer.Count > 0))
                    {
                        ret.Add(item);
                    }
                }   
            }

            return ret;
        }

        /// <summary>
        /// Builds the mixed digtopt array with every online option first and every offline option
        /// after it, whatever order they were loaded in. It returns null only when both lists are
        /// empty or null, or when nothing was added.
        /// </summary>
        private object[] ListToOptArray(List<onlinoptBindType> onlineOptions, List<offoptnBindType> offlineOptions)
        {
            if ((onlineOptions == null) || (onlineOptions.Count <= 0))
            {
                if ((offlineOptions == null) || (offlineOptions.Count <= 0))
                    return null;
            }

            List<object> ret = new List<object>();
            if ((onlineOptions != null) && (onlineOptions.Count > 0))
            {
                for (int i = 0; i < onlineOptions.Count; i++)
                {
                    onlinoptType item = new onlinoptType();
                    item.accinstr = onlineOptions[i].accinstr;
                    item.oncomp = onlineOptions[i].oncomp;
                    // The online entry's computer array may be null here when it has no contacts
                    // left.
                    item.computer = ListToComputerArray(onlineOptions[i].computer);
                    ret.Add(item);
                }
            }

            if ((offlineOptions != null) && (offlineOptions.Count > 0))
            {
                for (int i = 0; i < offlineOptions.Count; i++)
                {
                    offoptnType item = new offoptnType();
                    item.compat = offlineOptions[i].compat;
                    item.offmedia = offlineOptions[i].offmedia;

                    // Offline options always get a new reccap. It is removed again below when it
                    // holds nothing.
                    item.reccap = new reccapType();
                    item.reccap.recdenu = offlineOptions[i].recdenu;
                    item.recfmt = Helper.ListToStringCollection(offlineOptions[i].recfmt);
                    // The density entries are copied into a fresh list before conversion, and the
                    // same FGDCString objects are passed on.
                    List<FGDCString> recdenValues = new List<FGDCString>();
                    for (int j = 0; j < offlineOptions[i].recden.Count; j++)
                    {
                        recdenValues.Add(offlineOptions[i].recden[j]);
                    }
                    item.reccap.recden = Helper.ListToStringCollection(recdenValues);
                    // reccap is dropped only when the densities convert to null and the units are
                    // empty. Units alone, with no densities, keep it.
                    if (item.reccap.recden == null)
                    {
                        if (item.reccap.recdenu == null || (item.reccap.recdenu == ""))
                            item.reccap = null;
                    }
                    ret.Add(item);
                }
            }

            if (ret.Count <= 0)
                return null;

            object[] retValue = new object[ret.Count];
            for (int i = 0; i < ret.Count; i++)
                retValue[i] = ret[i];

            return retValue;
        }

        /// <summary>
        /// Takes only the offoptnType entries of the mixed array. Unlike online options, every one
        /// is kept even when empty, and its recden list is never null, though it may have no
        /// entries.
        /// </summary>
        private List<offoptnBindType> OfflineArrayToList(object[] objs)
        {
            List<offoptnBindType> ret = new List<offoptnBindType>();
            if ((objs == null) || (objs.Length <= 0))
                return ret;

            for (int i = 0; i < objs.Length; i++)
            {
                offoptnBindType item = new offoptnBindType();
                if (objs[i] is offoptnType)
                {
                    item.compat = ((offoptnType)objs[i]).compat;
                    item.offmedia = ((offoptnType)objs[i]).offmedia;
                    item.recfmt = Helper.StringCollectionToList(((offoptnType)objs[i]).recfmt);
                   
                    List<FGDCString> list=new List<FGDCString>();
                    // recdenu is read whenever reccap is present, even when it has units but no
                    // density list.
                    if (((offoptnType)objs[i]).reccap != null)
                    {

                        if (((offoptnType)objs[i]).reccap.recden != null)
                        {
                            for (int j = 0; j < ((offoptnType)objs[i]).reccap.recden.Length; j++)
                            {
                                // Each raw density string is wrapped in an FGDCString so the
                                // navigator can bind its Content.
                                FGDCString str = new FGDCString();
                                str.Content = ((offoptnType)objs[i]).reccap.recden[j];
                                list.Add(str);
                            }
                        }
                        
                        item.recdenu = ((offoptnType)objs[i]).reccap.recdenu;
                    }
                    item.recden = list;
                    ret.Add(item);
                }
            }

            return ret;
        }

        /// <summary>
        /// Builds one bind form from a schema digform. A missing digtinfo leaves the format fields
        /// and the version kind as a new digformBindType has them. A missing digtopt leaves the
        /// option lists as constructed, and Load pads them afterwards.
        /// </summary>
        private digformBindType LoadDigitalType(digformType digform)
        {
            digformBindType digformItem = new digformBindType();

            // Format Information
            // 1. Format Name, Specification, Information Content, Decompression Technique, Transfer Size
            if (digform.digtinfo != null)
            {
                digformItem.formname = digform.digtinfo.formname;
                digformItem.formspec = digform.digtinfo.formspec;
                digformItem.formcont = digform.digtinfo.formcont;
                digformItem.filedec = digform.digtinfo.filedec;
                digformItem.transize = digform.digtinfo.transize;

                // 2. Decide the Format Version kind from the element name
                digformItem.Item = digform.digtinfo.Item;
                // Only formvern means a number; any other element name, such as formverd, is
                // treated as a date.
                bool isDate = (digform.digtinfo.ItemElementName == ItemChoiceType2.formvern) ? false : true;
                if (!isDate)
                {
                    digformItem.DigFormItemType = digformBindType.CheckedItemType.Number;
                }
                else
                {
                    digformItem.DigFormItemType = digformBindType.CheckedItemType.Date;
                }
            }

            // For online option and offline option
            if (digform.digtopt != null)
            {
                // Both converters read the same digtopt array, and each picks out its own option
                // type.
                digformItem.onItems = OnlineArrayToList(digform.digtopt);
                digformItem.offItems = OfflineArrayToList(digform.digtopt);
            }
           
            return digformItem;
        }

        /// <summary>
        /// Turns one bind form back into a schema digform. Options are converted first, because an
        /// empty result there is part of the test for dropping the whole form.
        /// </summary>
        private digformType SaveDigitalType(digformBindType digformBind)
        {
            object[] opt = ListToOptArray(digformBind.onItems, digformBind.offItems);
            // The form is skipped only when every field is null and there are no options. Empty
            // strings count as present, so a blanked form is still written and later cleaned by
            // Helper.RemoveEmptyElement.
            if ((digformBind.formname == null) && (digformBind.formspec == null) && (digformBind.formcont == null) &&
                (digformBind.Item == null) && (digformBind.transize == null) && (digformBind.filedec == null) && (opt == null))
                return null;

            digformType digform = new digformType();

            digform.digtinfo = new digtinfoType();
            digform.digtinfo.formname = digformBind.formname;
            digform.digtinfo.formspec = digformBind.formspec;
            digform.digtinfo.formcont = digformBind.formcont;
            // Under the XmlSerializer Specified-flag convention, setting transizeSpecified asks
            // for transize to be written whenever the form is saved.
            digform.digtinfo.transizeSpecified = true;
            digform.digtinfo.Item = digformBind.Item;
            digform.digtinfo.transize = digformBind.transize;
            digform.digtinfo.filedec = digformBind.filedec;
            // The choice of element name mirrors LoadDigitalType: Date writes formverd, anything
            // else writes formvern. This way the version text goes back under the kind the user
            // chose.
            if (digformBind.DigFormItemType == digformBindType.CheckedItemType.Date)
            {
                digform.digtinfo.ItemElementName = ItemChoiceType2.formverd;
            }
            else
            {
                digform.digtinfo.ItemElementName = ItemChoiceType2.formvern;
            }

            digform.digtopt = opt;

            return digform;
        }

        #region BindMetatata
        private void BindNetwork()
        {
            // Binds the network navigator to the current contact's address list and shows each
            // entry's Content in the text box.
            this.navigatorNetworkResourceName.BindingDataSource = _digformBindTypes[navigatorDigitalForm.Position].onItems[navigatorOnlineTransfer.Position].computer[navigatorComputerContact.Position].networkr;
            this.navigatorNetworkResourceName.AddBindMapping(this.textBoxNetworkResourceName, "Text", "Content");
        }

        private void BindDialFileTele()
        {
            // Both dial-up navigators bind to lists of the same current contact, which is found
            // through the full chain of navigator positions.
            computerBindType cb = _digformBindTypes[navigatorDigitalForm.Position].onItems[navigatorOnlineTransfer.Position].computer[navigatorComputerContact.Position];

            navigatorDialupFileName.BindingDataSource = cb.dialfile;
            navigatorDialupFileName.AddBindMapping(textBoxDialupFileName, "Text", "Content");
            navigatorDialupTelephone.BindingDataSource = cb.dialtel;
            navigatorDialupTelephone.AddBindMapping(textBoxDialupTelephone, "Text", "Content");
        }

        /// <summary>
        /// Binds the contacts of the current online option. Plain fields map to the dial-up boxes
        /// and combos. The three list fields map onto the BindingDataSource of the child
        /// navigators, so those children follow the current contact.
        /// </summary>
        private void BindComputerContact()
        {
            this.navigatorComputerContact.BindingDataSource = _digformBindTypes[navigatorDigitalForm.Position].onItems[navigatorOnlineTransfer.Position].computer;

            this.navigatorComputerContact.AddBindMapping(this.navigatorNetworkResourceName, "BindingDataSource", "networkr");
            this.navigatorComputerContact.AddBindMapping(this.textBoxLowestBPS, "Text", "lowbps");
            this.navigatorComputerContact.AddBindMapping(this.textBoxHighestBPS, "Text", "highbps");
            this.navigatorComputerContact.AddBindMapping(this.comboBoxDateBits, "Text", "numdata");
            this.navigatorComputerContact.AddBindMapping(this.comboBoxStopBits, "Text", "numstop");
            this.navigatorComputerContact.AddBindMapping(this.comboBoxParity, "Text", "parity");
            this.navigatorComputerContact.AddBindMapping(this.comboBoxCompression, "Text", "compress");
            this.navigatorComputerContact.AddBindMapping(this.navigatorDialupFileName, "BindingDataSource", "dialfile");
            this.navigatorComputerContact.AddBindMapping(this.navigatorDialupTelephone, "BindingDataSource", "dialtel");
            
            // The child navigators still need their own text mappings, so they are bound here to
            // the lists at the current positions.
            BindNetwork();
            BindDialFileTele();
        }

        /// <summary>
        /// Binds the online options of the current digital form, feeding each option's contact list
        /// to the contact navigator, and then binds the contact level beneath it.
        /// </summary>
        private void BindOnline()
        {
            this.navigatorOnlineTransfer.BindingDataSource = _digformBindTypes[navigatorDigitalForm.Position].onItems;
            this.navigatorOnlineTransfer.AddBindMapping(this.navigatorComputerContact, "BindingDataSource", "computer");
            this.navigatorOnlineTransfer.AddBindMapping(this.textBoxAccessInstructions, "Text", "accinstr");
            this.navigatorOnlineTransfer.AddBindMapping(this.textBoxOnlineComputerOperatingSystem, "Text", "oncomp");

            BindComputerContact();
        }

        private void BindRecording()
        {
            // Reads the current offline option through the digital form and offline transfer
            // positions; both must be valid indexes at this point.
            offoptnBindType item = _digformBindTypes[navigatorDigitalForm.Position].offItems[navigatorOfflineTransfer.Position];
            navigatorRecordingDensity.BindingDataSource = item.recden;
            this.navigatorRecordingDensity.AddBindMapping(this.textBoxRecordingDensity, "Text", "Content");
            this.navigatorRecordingFormat.BindingDataSource = item.recfmt;
            this.navigatorRecordingFormat.AddBindMapping(this.textBoxRecordingFormat, "Text", "Content");
           
        }

        /// <summary>
        /// Binds the offline options of the current digital form. The recording lists are fed to
        /// child navigators through BindingDataSource mappings, and the remaining fields go to the
        /// text boxes and the media combo.
        /// </summary>
        private void BindOffline()
        {
            this.navigatorOfflineTransfer.BindingDataSource = _digformBindTypes[navigatorDigitalForm.Position].offItems;
            this.navigatorOfflineTransfer.AddBindMapping(this.comboBoxOfflineMedia, "Text", "offmedia");
            
            this.navigatorOfflineTransfer.AddBindMapping(this.navigatorRecordingFormat, "BindingDataSource", "recfmt");
            this.navigatorOfflineTransfer.AddBindMapping(this.textBoxRecordingDensityUnits, "Text", "recdenu");
            this.navigatorOfflineTransfer.AddBindMapping(this.navigatorRecordingDensity, "BindingDataSource", "recden");

            this.navigatorOfflineTransfer.AddBindMapping(this.textBoxCompatibilityInformation, "Text", "compat"); 
            BindRecording();
        }

        /// <summary>
        /// Binds the root of the tree and then each level below it. The lower Bind methods index by
        /// the parent navigators' positions, so the parents must be bound first.
        /// </summary>
        private void BindDigitalForm()
        {
            this.navigatorDigitalForm.BindingDataSource = _digformBindTypes;
            this.navigatorDigitalForm.AddBindMapping(this.comboBoxFormatName, "Text", "formname");
            this.navigatorDigitalForm.AddBindMapping(this.textBoxSpecification, "Text", "formspec");
            this.navigatorDigitalForm.AddBindMapping(this.textBoxTransferSize, "Text", "transize");
            this.navigatorDigitalForm.AddBindMapping(this.textBoxInformationContact, "Text", "formcont");
            this.navigatorDigitalForm.AddBindMapping(this.textBoxFileDecompressionTechnique, "Text", "filedec");
            this.navigatorDigitalForm.AddBindMapping(this.navigatorOnlineTransfer, "BindingDataSource", "onItems");
            this.navigatorDigitalForm.AddBindMapping(this.navigatorOfflineTransfer, "BindingDataSource", "offItems");
            // The version text is bound to Item, whether it holds a date or a number; the kind
            // itself is kept in DigFormItemType.
            this.navigatorDigitalForm.AddBindMapping(this.textBoxFormatVersion, "Text", "Item");
            
            BindOnline();
            BindOffline();
        }
        #endregion
        #endregion

        #region Event Handlers

        #region NondigitalForm and DigitalForm
        /// <summary>
        /// The two form-kind radios share tableLayoutPanel2, so WinForms unchecks one when the
        /// other is checked. Each handler acts only when its own button turns on.
        /// </summary>
        private void radioButtonNondigitalForm_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonNondigitalForm.Checked)
            {
                _mainPanelNonDigital.BringToFront();
                _mainPanelNonDigital.Visible = true;
                _mainPanelDigital.Visible = false;
            }
        }

        private void radioButtonDigitalForm_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonDigitalForm.Checked)
            {
                _mainPanelDigital.BringToFront();
                _mainPanelNonDigital.Visible = false;
                _mainPanelDigital.Visible = true;
            }
        }
        #endregion

        #region Network and DialupInstructions
        /// <summary>
        /// Records the network kind on the current contact and shows the network panel. Both panels
        /// live in panel3 after Load.
        /// </summary>
        private void radioButtonNetworkAddress_CheckedChanged(object sender, EventArgs e)
        {
            if (this.radioButtonNetworkAddress.Checked)
            {
                this._digformBindTypes[navigatorDigitalForm.Position].onItems[navigatorOnlineTransfer.Position].computer[navigatorComputerContact.Position].ComputerItemType = computerBindType.ComputerType.network;
                panelNetwork.BringToFront();
                panelDialupInstruction.Visible = false;
                panelNetwork.Visible = true;
            }
        }

        /// <summary>
        /// The dial-up counterpart: it records dialinst on the current contact and shows the
        /// dial-up panel.
        /// </summary>
        private void radioButtonDialupInstructions_CheckedChanged(object sender, EventArgs e)
        {
            if (this.radioButtonDialupInstructions.Checked)
            {
                this._digformBindTypes[navigatorDigitalForm.Position].onItems[navigatorOnlineTransfer.Position].computer[navigatorComputerContact.Position].ComputerItemType = computerBindType.ComputerType.dialinst;
                panelDialupInstruction.BringToFront();
                panelNetwork.Visible = false;
                panelDialupInstruction.Visible = true;
            }
        }
        #endregion

        #region FormatVersion
        /// <summary>
        /// The Date and Number radios sit in different panels (panel4 and panel2), so WinForms does
        /// not treat them as a group. Each handler therefore unchecks the other radio itself, after
        /// storing the kind on the current form.
        /// </summary>
        private void radioButtonNumber_CheckedChanged(object sender, EventArgs e)
        {
            if (this.radioButtonNumber.Checked)
            {
                this._digformBindTypes[navigatorDigitalForm.Position].DigFormItemType = digformBindType.CheckedItemType.Number;

                this.radioButtonDate.Checked = false;
            }
        }

        /// <summary>
        /// Unchecking Number here raises its handler, which does nothing because it only acts on a
        /// checked button.
        /// </summary>
        private void radioButtonDate_CheckedChanged(object sender, EventArgs e)
        {
            if (this.radioButtonDate.Checked)
            {
                this._digformBindTypes[navigatorDigitalForm.Position].DigFormItemType = digformBindType.CheckedItemType.Date;
                this.radioButtonNumber.Checked = false;
            }
        }
        #endregion

        /// <summary>
        /// Entry point for editing. It deserializes the value and fills the general fields and the
        /// mode. It then builds the digital form tree, pads every empty list so each navigator has
        /// a current item, binds the navigators and clears the selected element.
        /// </summary>
        public void LoadStandardOrderProcessType(DataGridViewCustomEditingValue editValue)
        {
            _editValue = editValue;
            _stdorderType = (stdorderType)Helper.Deserialize(editValue, typeof(stdorderType));

            // Load network and dialupinstruction panel
            this.panel3.Controls.Add(panelNetwork);
            // The network and dial-up panels are moved from the control's top level into panel3
            // and both fill it; the contact radios decide which one shows.
            this.panelNetwork.Dock = DockStyle.Fill;
            this.panel3.Controls.Add(panelDialupInstruction);
            this.panelDialupInstruction.Dock = DockStyle.Fill;

            // Non-digital is the default mode; finding any digital form below switches to digital.
            radioButtonNondigitalForm.Checked = true;

            _digformBindTypes = new List<digformBindType>();
            if (_stdorderType != null)
            {
                textBoxOrderingInstructions.Text = _stdorderType.ordering;
                textBoxFees.Text = _stdorderType.fees;
                textBoxTurnaround.Text = _stdorderType.turnarnd;

                if (_stdorderType.Items != null && _stdorderType.Items.Length > 0)
                {
                    for (int i = 0; i < _stdorderType.Items.Length; i++)
                    {
                        if (_stdorderType.Items[i] is String)
                        {
                            // A string item fills the non-digital box. If several are present, the
                            // last one wins.
                            textBoxNondigitalForm.Text = (String)_stdorderType.Items[i];
                        }
                        else if (_stdorderType.Items[i] is digformType)
                        {
                            digformBindType digformBind = LoadDigitalType((digformType)_stdorderType.Items[i]);
                            radioButtonDigitalForm.Checked = true;
                            // LoadDigitalType always returns a new object, so each digital item
                            // found adds one form.
                            if (digformBind != null)
                            {
                                _digformBindTypes.Add(digformBind);
                            }
                        }
                    }
                }
            }
            // With no digital forms, a single blank form is added so the root navigator has an
            // item. The padding loop below runs only for loaded forms.
            if (_digformBindTypes.Count == 0)
            {
                _digformBindTypes.Add(new digformBindType());
            }
            else
            {
                for (int i = 0; i < _digformBindTypes.Count; i++)
                {
                    // Each loaded form gets at least one offline option, and each offline option
                    // gets at least one density and one format entry.
                    if ((_digformBindTypes[i].offItems == null) || (_digformBindTypes[i].offItems.Count == 0))
                    {
                        _digformBindTypes[i].offItems = new List<offoptnBindType>();
                        _digformBindTypes[i].offItems.Add(new offoptnBindType());
                    }
                    else
                    {
                        for (int j = 0; j < _digformBindTypes[i].offItems.Count; j++)
                        {
                            if ((_digformBindTypes[i].offItems[j].recden == null) || (_digformBindTypes[i].offItems[j].recden.Count == 0))
                            {
                                _digformBindTypes[i].offItems[j].recden = new List<FGDCString>();
                                _digformBindTypes[i].offItems[j].recden.Add(new FGDCString(string.Empty));
                            }

                            if ((_digformBindTypes[i].offItems[j].recfmt == null) || (_digformBindTypes[i].offItems[j].recfmt.Count == 0))
                            {
                                _digformBindTypes[i].offItems[j].recfmt = new List<FGDCString>();
                                _digformBindTypes[i].offItems[j].recfmt.Add(new FGDCString(string.Empty));
                            }
                        }
                    }

                    // Each loaded form gets at least one online option. Each online option gets at
                    // least one contact, and each contact gets one entry in each of its three
                    // string lists. This padding is what makes the nested index chains in the
                    // handlers valid.
                    if ((_digformBindTypes[i].onItems == null) || (_digformBindTypes[i].onItems.Count == 0))
                    {
                        _digformBindTypes[i].onItems = new List<onlinoptBindType>();
                        _digformBindTypes[i].onItems.Add(new onlinoptBindType());
                    }
                    else
                    {
                        for (int j = 0; j < _digformBindTypes[i].onItems.Count; j++)
                        {
                            if ((_digformBindTypes[i].onItems[j].computer == null) || (_digformBindTypes[i].onItems[j].computer.Count == 0))
                            {
                                _digformBindTypes[i].onItems[j].computer = new List<computerBindType>();
                                _digformBindTypes[i].onItems[j].computer.Add(new computerBindType());
                            }
                            else
                            {
                                for (int k = 0; k < _digformBindTypes[i].onItems[j].computer.Count; k++)
                                {
                                    if ((_digformBindTypes[i].onItems[j].computer[k].dialfile == null) || (_digformBindTypes[i].onItems[j].computer[k].dialfile.Count == 0))
                                    {
                                        _digformBindTypes[i].onItems[j].computer[k].dialfile = new List<FGDCString>();
                                        _digformBindTypes[i].onItems[j].computer[k].dialfile.Add(new FGDCString(string.Empty));
                                    }

                                    if ((_digformBindTypes[i].onItems[j].computer[k].dialtel == null) || (_digformBindTypes[i].onItems[j].computer[k].dialtel.Count == 0))
                                    {
                                        _digformBindTypes[i].onItems[j].computer[k].dialtel = new List<FGDCString>();
                                        _digformBindTypes[i].onItems[j].computer[k].dialtel.Add(new FGDCString(string.Empty));
                                    }

                                    if ((_digformBindTypes[i].onItems[j].computer[k].networkr == null) || (_digformBindTypes[i].onItems[j].computer[k].networkr.Count == 0))
                                    {
                                        _digformBindTypes[i].onItems[j].computer[k].networkr = new List<FGDCString>();
                                        _digformBindTypes[i].onItems[j].computer[k].networkr.Add(new FGDCString(string.Empty));
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Binding waits until the padding is done, because the Bind methods index the lists at
            // the navigator positions.
            BindDigitalForm();
            // An empty element name tells listeners that no field is selected yet.
            FireMetadataElementSelected("");
        }

        /// <summary>
        /// Saves the standard order process.
        /// </summary>
        public DataGridViewCustomEditingValue  SaveStandardOrderProcessType()
        {
            // A new record is created when Load found none.
            if (_stdorderType == null)
            {
                _stdorderType = new stdorderType();
            }

            // These three values are compared against null at the end to decide whether anything
            // is left to save.
            _stdorderType.ordering = Helper.ValidateString(textBoxOrderingInstructions.Text);
            _stdorderType.fees = Helper.ValidateString(textBoxFees.Text);
            _stdorderType.turnarnd = Helper.ValidateString(textBoxTurnaround.Text);
            List<object> itemList = new List<object>();
            // Only the mode that is showing is saved. In non-digital mode, any digital forms are
            // dropped, and in digital mode, any non-digital text is dropped.
            if (radioButtonNondigitalForm.Checked)
            {
                _editValue.DisplayValue = ResourceMgr.Instance.GetString("NonDigital");
                // An empty non-digital text gives no items at all, rather than an empty string
                // item.
                if (textBoxNondigitalForm.Text == "")
                {
                    _stdorderType.Items = null;
                }
                else
                {
                    _stdorderType.Items = new object[1];
                    _stdorderType.Items[0] = textBoxNondigitalForm.Text;
                }
            }
            else
            {
                _editValue.DisplayValue = ResourceMgr.Instance.GetString("Digital");
                // The list is read back from the navigator's data source, so items added or
                // removed through the navigator are included. The cast requires that source to be
                // a List<digformBindType>.
                _digformBindTypes = (List<digformBindType>)navigatorDigitalForm.BindingDataSource;
                if (_digformBindTypes.Count > 0)
                {
                    for (int i = 0; i < _digformBindTypes.Count; i++)
                    {
                        // Forms for which SaveDigitalType returns null (no text fields and no
                        // options) are skipped.
                        object item=SaveDigitalType(_digformBindTypes[i]);
                        if (item != null)
                        {
                            itemList.Add(item);
                        }
                    }
                }
                // Items is set to null rather than to an empty array when no form survived, which
                // the emptiness check below depends on.
                if (itemList.Count > 0)
                {
                    _stdorderType.Items = new object[itemList.Count];
                    for (int i = 0; i < itemList.Count; i++)
                    {
                        _stdorderType.Items[i] = itemList[i];
                    }
                }
                else
                {
                    _stdorderType.Items = null;
                }
            }
            // When the three general fields and Items are all null, the record is discarded and
            // EditValue is set to null.
            if (_stdorderType.ordering ==null && _stdorderType.turnarnd==null && _stdorderType.fees==null && _stdorderType.Items==null)
            {
                _stdorderType = null;
                _editValue.EditValue = null;
            }
            else
            {
                // Serializes into _editValue, then replaces EditValue with a copy that
                // Helper.RemoveEmptyElement has stripped of empty elements.
                Helper.Serialize(_editValue, _stdorderType,typeof(stdorderType));
            _editValue.EditValue = Helper.RemoveEmptyElement(_editValue.EditValue as XmlElement);
            }
            // The display text is cleared when nothing was saved, or when the XML holds only
            // whitespace text. For example, a digital form whose fields are all blank shows as
            // empty instead of the "Digital" label.
            if (_editValue.EditValue == null ||
                (_editValue.EditValue as XmlElement).InnerText.Trim() == string.Empty)
            {
                _editValue.DisplayValue = string.Empty;
            }
            // Returns the same object passed to Load, updated in place.
            return _editValue;
        }
       
        #endregion

    }
}
