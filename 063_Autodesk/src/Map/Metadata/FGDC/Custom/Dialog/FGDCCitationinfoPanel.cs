/*
 * Edits one FGDC citation record through a set of grouped controls. LoadCitationInfoType copies a
 * citeinfoType into the text boxes and combo boxes and binds its origin and online-link lists to
 * two PopupNavigators. SaveCitationInfoType writes the controls back into that same record object
 * and returns it; if nothing was loaded, it creates a new record. The larger-work citation is
 * edited in a nested FGDCCitationinfoEditor, and its result is kept in _largerWorkType, which both
 * EditEnd and Save attach under lworkcit. Whenever an input gets focus, MetadataElementSelected is
 * raised with that field's element key; each load raises it with an empty key.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;

using Autodesk.Map.Metadata.Common.UI;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
	public partial class FGDCCitationinfoPanel : UserControl
	{
		#region event

		/// <summary>
		/// Raised with a short element key such as "title" or "pubdate" when an input is entered,
		/// and with an empty string at the end of every load.
		/// </summary>
		public event MetadataElementSelectedHanlder MetadataElementSelected;

		#endregion

		#region construction

		/// <summary>
		/// After the designer builds the controls, wraps each of the four designer panels in an
		/// ExpandablePage, hosts the pages in _etcContainer, fills the combo boxes and wires the
		/// event handlers.
		/// </summary>
		public FGDCCitationinfoPanel()
		{
			InitializeComponent();
			//to display groupbox in OrderIn3Tabs
			this.TabIndex = 0;
			this.TabStop = true;

			//initialize the layout
			this.SuspendLayout();

            //General Information
            ExpandablePage pGeneralInformation = new ExpandablePage();
            // Each page gets a 2-pixel top padding and a fixed height: 343 for general, 81 for
            // series, 81 for publication and 54 for larger work. The group panel is docked Fill so
            // it takes up the whole page.
            pGeneralInformation.Padding = new System.Windows.Forms.Padding(0, 2, 0, 0);
            pGeneralInformation.TabIndex = 0;
            pGeneralInformation.TabStop = true;
            pGeneralInformation.Text = ResourceMgr.Instance.GetString("CitationInfor_Title_GeneralInfo");
            pGeneralInformation.Height = 343;
            _groupGeneralInfomation.Dock = DockStyle.Fill;
            pGeneralInformation.Controls.Add(_groupGeneralInfomation);

            //Series Information
            ExpandablePage pSeriesInformation = new ExpandablePage();
            pSeriesInformation.Padding = new System.Windows.Forms.Padding(0, 2, 0, 0);
            pSeriesInformation.TabIndex = 1;
            pSeriesInformation.TabStop = true;
            pSeriesInformation.Text = ResourceMgr.Instance.GetString("CitationInfor_Title_SeriesInfo");
            pSeriesInformation.Height = 81;
            _groupSeriesInformation.Dock = DockStyle.Fill;
            pSeriesInformation.Controls.Add(_groupSeriesInformation);

            //Publication Information
            ExpandablePage pPublicationInformation = new ExpandablePage();
            pPublicationInformation.Padding = new System.Windows.Forms.Padding(0, 2, 0, 0);
            pPublicationInformation.TabIndex = 2;
            pPublicationInformation.TabStop = true;
            pPublicationInformation.Text = ResourceMgr.Instance.GetString("CitationInfor_Title_PublicationInfo");
            pPublicationInformation.Height = 81;
            _groupPublicationInformation.Dock = DockStyle.Fill;
            pPublicationInformation.Controls.Add(_groupPublicationInformation);

            //Large Work Citation
            ExpandablePage pLargeWorkCitation = new ExpandablePage();
            pLargeWorkCitation.Padding = new System.Windows.Forms.Padding(0, 2, 0, 0);
            pLargeWorkCitation.TabIndex = 3;
            pLargeWorkCitation.TabStop = true;
            pLargeWorkCitation.Text = ResourceMgr.Instance.GetString("CitationInfor_Title_LargeWorkCition");
            pLargeWorkCitation.Height = 54;
            _groupLargeWorkCitation.Dock = DockStyle.Fill;
            pLargeWorkCitation.Controls.Add(_groupLargeWorkCitation);


            // Pages are added in the reverse of their TabIndex values (3, 2, 1, 0); keep this
            // order in mind when adding a page.
            _etcContainer.AddPage(pLargeWorkCitation);
            _etcContainer.AddPage(pPublicationInformation);
            _etcContainer.AddPage(pSeriesInformation);
            _etcContainer.AddPage(pGeneralInformation);
			_etcContainer.Dock = DockStyle.Fill;
			_etcContainer.TabIndex = 0;
			_etcContainer.TabStop = true;
			// Layout was suspended before the pages were created and is resumed only after all
			// four pages are added.
			this.ResumeLayout();


            // The combo boxes keep the default editable style, so a user can pick one of these
            // presets or type another value. Save reads Text either way.
            comboBoxPubDate.Items.Add(ResourceMgr.Instance.GetString("CitationInfo_Unknown"));
            comboBoxPubDate.Items.Add(ResourceMgr.Instance.GetString("CitationInfo_UnpublishedMaterial"));

            // Publication time offers a single "unknown" preset.
            comboBoxPubTime.Items.Add(ResourceMgr.Instance.GetString("CitationInfo_Unknown"));

            // Seventeen geospatial form names are loaded from resources. Because Save stores the
            // combo's Text, the resource string shown is the value written to geoform.
            string[] items = new string[] { ResourceMgr.Instance.GetString("CitationInfo_Atlas"),
                                            ResourceMgr.Instance.GetString("CitationInfo_Audio"),
                                            ResourceMgr.Instance.GetString("CitationInfo_Diagram"),
                                            ResourceMgr.Instance.GetString("CitationInfo_Document"),
                                            ResourceMgr.Instance.GetString("CitationInfo_Globe"),
                                            ResourceMgr.Instance.GetString("CitationInfo_Map"),
                                            ResourceMgr.Instance.GetString("CitationInfo_Model"),
                                            ResourceMgr.Instance.GetString("CitationInfo_MultimediaPresentation"),
                                            ResourceMgr.Instance.GetString("CitationInfo_Profile"),
                                            ResourceMgr.Instance.GetString("CitationInfo_RasterDigitalData"),
                                            ResourceMgr.Instance.GetString("CitationInfo_RemoteSensingImage"),
                                            ResourceMgr.Instance.GetString("CitationInfo_Section"),
                                            ResourceMgr.Instance.GetString("CitationInfo_SpreadSheet"),
                                            ResourceMgr.Instance.GetString("CitationInfo_TabularDigitalData"),
                                            ResourceMgr.Instance.GetString("CitationInfo_VectorDigitalData"),
                                            ResourceMgr.Instance.GetString("CitationInfo_Video"),
                                            ResourceMgr.Instance.GetString("CitationInfo_View")};
            // AddRange inserts the names in array order; no sorting is set here.
            comboBoxGeospatil.Items.AddRange(items);


            // The delete handlers pass the current backing list to Helper together with the
            // navigator and its text box.
            navigatorOriginator.DeletingItem += new EventHandler(navigatorOriginator_DeletingItem);
            navigatorOnlineLink.DeletingItem += new EventHandler(navigatorOnlineLink_DeletingItem);
            buttonLargerWorkCitation.Click += new EventHandler(buttonLargerWorkCitation_Click);

            // Each input maps to one FGDC element key through its own Enter handler. A control
            // with no handler here raises no selection event.
            textBoxTitle.Enter += new EventHandler(textBoxTitle_Enter);
            textBoxOriginator.Enter += new EventHandler(textBoxOriginator_Enter);
            comboBoxPubDate.Enter += new EventHandler(comboBoxPubDate_Enter);
            comboBoxPubTime.Enter += new EventHandler(comboBoxPubTime_Enter);
            textBoxEdition.Enter += new EventHandler(textBoxEdition_Enter);
            comboBoxGeospatil.Enter += new EventHandler(comboBoxGeospatil_Enter);
            textBoxOtherDetails.Enter += new EventHandler(textBoxOtherDetails_Enter);
            textBoxOnlineLink.Enter += new EventHandler(textBoxOnlineLink_Enter);
            textBoxSeriesName.Enter += new EventHandler(textBoxSeriesName_Enter);
            textBoxIssueIdentification.Enter += new EventHandler(textBoxIssueIdentification_Enter);
            textBoxPublisher.Enter += new EventHandler(textBoxPublisher_Enter);
            textBoxPubPlace.Enter += new EventHandler(textBoxPubPlace_Enter);
            textBoxLagerWorkCitation.Enter += new EventHandler(textBoxLagerWorkCitation_Enter);
		}

		#endregion

		#region properities

		/// <summary>
		/// Reads and writes only the text box. It does not touch _largerWorkType, so text set
		/// through this property is not written by SaveCitationInfoType.
		/// </summary>
		public string LargerWorkDisplayValue
		{
			get { return textBoxLagerWorkCitation.Text; }
			set { textBoxLagerWorkCitation.Text = value; }
		}

		/// <summary>
		/// Set to the title by LoadCitationInfoType. Set by SaveCitationInfoType to the title text,
		/// or to null when the title box is empty.
		/// </summary>
		private string _displayValue;
		public string DisplayValue
		{
			get { return _displayValue; }
		}

		#endregion

		#region event handlers

		void textBoxLagerWorkCitation_Enter(object sender, EventArgs e)
		{
			FireMetadataElementSelected("lworkcit");
		}

		void textBoxPublisher_Enter(object sender, EventArgs e)
		{
			FireMetadataElementSelected("publish");
		}

		void textBoxIssueIdentification_Enter(object sender, EventArgs e)
		{
			FireMetadataElementSelected("issue");
		}

		void textBoxSeriesName_Enter(object sender, EventArgs e)
		{
			FireMetadataElementSelected("sername");
		}

		void textBoxOnlineLink_Enter(object sender, EventArgs e)
		{
			FireMetadataElementSelected("onlink");
		}

		void textBoxOtherDetails_Enter(object sender, EventArgs e)
		{
			FireMetadataElementSelected("othercit");
		}

		void comboBoxGeospatil_Enter(object sender, EventArgs e)
		{
			FireMetadataElementSelected("geoform");
		}

		void textBoxEdition_Enter(object sender, EventArgs e)
		{
			FireMetadataElementSelected("edition");
		}

		void comboBoxPubTime_Enter(object sender, EventArgs e)
		{
			FireMetadataElementSelected("pubtime");
		}

		void comboBoxPubDate_Enter(object sender, EventArgs e)
		{
			FireMetadataElementSelected("pubdate");
		}

		void textBoxPubPlace_Enter(object sender, EventArgs e)
		{
			FireMetadataElementSelected("pubplace");
		}

		void textBoxOriginator_Enter(object sender, EventArgs e)
		{
			FireMetadataElementSelected("origin");
		}


		void textBoxTitle_Enter(object sender, EventArgs e)
		{
			FireMetadataElementSelected("title");
		}

		/// <summary>
		/// _origin is the same list that BindOrganization bound to navigatorOriginator, so Helper
		/// receives the navigator's own data.
		/// </summary>
		void navigatorOriginator_DeletingItem(object sender, EventArgs e)
		{
			Helper.navigatorDeletingItem(navigatorOriginator, textBoxOriginator, this._origin);
		}


		/// <summary>
		/// Same pattern as the originator handler, using the online-link list bound by
		/// BindOnlineLink.
		/// </summary>
		void navigatorOnlineLink_DeletingItem(object sender, EventArgs e)
		{
			Helper.navigatorDeletingItem(navigatorOnlineLink, textBoxOnlineLink, this._onlink);
		}

		/// <summary>
		/// Kept in a field so the EditEnd handler can read ValueChanged and ReturnValue from the
		/// editor that raised it.
		/// </summary>
		private FGDCCitationinfoEditor _lagerWorkEditor;

		/// <summary>
		/// Each click builds a fresh editor on the current larger-work record. If none exists, an
		/// empty citeinfoType is created first, so the editor always receives an object.
		/// </summary>
		void buttonLargerWorkCitation_Click(object sender, EventArgs e)
		{
            if (_largerWorkType == null)
            {
                _largerWorkType = new citeinfoType();
            }
			_lagerWorkEditor = new FGDCCitationinfoEditor(_largerWorkType);
			_lagerWorkEditor.EditEnd += new EventHandler(_lagerWorkEditor_EditEnd);

			// Passes this panel's Location, which is in its parent's coordinates, as the editor's
			// start point.
			_lagerWorkEditor.StartEdit(this.Location);
		}

		void _lagerWorkEditor_EditEnd(object sender, EventArgs e)
		{
			// Nothing changes unless the editor reports a change. A cancelled or unchanged edit
			// leaves the record and the text box as they were.
			if (_lagerWorkEditor != null && _lagerWorkEditor.ValueChanged)
			{
                // A non-citeinfoType or null return value becomes null, and that takes the else
                // branch, which removes the larger-work citation from the record.
                _largerWorkType = _lagerWorkEditor.ReturnValue as citeinfoType;
                if (_largerWorkType != null)
                {
                    // An existing lworkcit wrapper is reused; only its citeinfo is replaced.
                    if (_citeInfoType.lworkcit == null)
                    {
                        _citeInfoType.lworkcit = new lworkcitType();
                    }
                    _citeInfoType.lworkcit.citeinfo = _largerWorkType;

                    if (_largerWorkType != null)
                    {
                        textBoxLagerWorkCitation.Text = _largerWorkType.title;
                    }
                }
                else
                {
                    _citeInfoType.lworkcit = null;
                    textBoxLagerWorkCitation.Text = string.Empty;
                }
			}               
		}

		#endregion

		#region private methods

		/// <summary>
		/// Ensures _origin exists and holds at least one element, then binds it. For example, a
		/// record with no origins yields a one-element list holding an empty FGDCString, so the
		/// navigator shows one blank entry.
		/// </summary>
		void BindOrganization()
		{
            // The current list is bound on every call; the text box mapping is added only on the
            // first call. Save reads from the bound list.
            if (_origin == null)
            {
                _origin = new List<FGDCString>();
            }
            // Read before the data source is assigned below; after the first bind it is no longer
            // null, so later loads skip AddBindMapping.
            bool firstBind = navigatorOriginator.BindingDataSource == null;
            {
                //FGDC element origin is NonEmptyStringList, 
                //so add a default empty FGDCString if there is no one.
                if (_origin.Count <= 0)
                {
                    FGDCString FGDCStr = new FGDCString();
                    _origin.Add(FGDCStr);
                }
                navigatorOriginator.BindingDataSource = _origin;
                if (firstBind)
                {
                    navigatorOriginator.AddBindMapping(textBoxOriginator, "Text", "Content");
                }
            }
		}


		/// <summary>
		/// Same steps as BindOrganization, applied to the online-link list, its navigator and
		/// textBoxOnlineLink.
		/// </summary>
		void BindOnlineLink()
		{
            if (_onlink == null)
            {
                _onlink = new List<FGDCString>();
            }
            bool firstBind = navigatorOnlineLink.BindingDataSource == null;
            {
                //FGDC element onlineResource is NonEmptyStringList, 
                //so add a default empty FGDCString if there is no one.
                if (_onlink.Count <= 0)
                {
                    FGDCString FGDCStr = new FGDCString();
                    _onlink.Add(FGDCStr);
                }
                navigatorOnlineLink.BindingDataSource = _onlink;
                if (firstBind)
                {
                    navigatorOnlineLink.AddBindMapping(textBoxOnlineLink, "Text", "Content");
                }
            }
		}

		/// <summary>
		/// Does nothing when there are no subscribers.
		/// </summary>
		void FireMetadataElementSelected(string elementName)
		{
			if (MetadataElementSelected != null)
			{
				MetadataElementSelected(this,
					new MetadataElementSelectedEventArgs(elementName));

			}
		}

		/// <summary>
		/// load a CitationType to the controls.
		/// </summary>
		/// <param name="citeInfoType"></param>
		private citeinfoType _citeInfoType;
		/// <summary>
		/// Backing lists for the two navigators. Each load replaces them with lists converted from
		/// the record, and Save reads them back from the navigators' data sources.
		/// </summary>
		private List<FGDCString> _origin;
		private List<FGDCString> _onlink;
		/// <summary>
		/// With a null record nothing is cleared. When the series, publication or larger work
		/// part is absent, those controls are cleared.
		/// </summary>
		public void LoadCitationInfoType(citeinfoType citeInfoType)
		{
			// Only the reference is stored, so a later Save writes into the caller's record
			// object.
			_citeInfoType = citeInfoType;
			if (_citeInfoType != null)
			{
				// General info
				textBoxTitle.Text = _citeInfoType.title;
				comboBoxPubDate.Text = _citeInfoType.pubdate;
				comboBoxPubTime.Text = _citeInfoType.pubtime;
				textBoxEdition.Text = _citeInfoType.edition;
				comboBoxGeospatil.Text = _citeInfoType.geoform;
                // With a null record these assignments are skipped, and the lists from the
                // previous load stay bound.
                _onlink = Helper.StringCollectionToList(_citeInfoType.onlink);
                _origin = Helper.StringCollectionToList(_citeInfoType.origin);
				//Series info
				textBoxSeriesName.Text = string.Empty;
				textBoxIssueIdentification.Text = string.Empty;
				if (_citeInfoType.serinfo != null)
				{
					textBoxSeriesName.Text = _citeInfoType.serinfo.sername;
					textBoxIssueIdentification.Text = _citeInfoType.serinfo.issue;
				}
				//Publication info
				textBoxPubPlace.Text = string.Empty;
				textBoxPublisher.Text = string.Empty;
				if (_citeInfoType.pubinfo != null)
				{
					textBoxPubPlace.Text = _citeInfoType.pubinfo.pubplace;
					textBoxPublisher.Text = _citeInfoType.pubinfo.publish;
				}
				textBoxOtherDetails.Text = _citeInfoType.othercit;

				_displayValue = _citeInfoType.title;

				//Large Work Citation
				textBoxLagerWorkCitation.Text = string.Empty;
				// Reset so that a larger work from an earlier record is not saved into this one.
				_largerWorkType = null;
				if (_citeInfoType.lworkcit != null)
				{
                    if (_citeInfoType.lworkcit.citeinfo != null)
                    {
                        // A larger work with a null title leaves the text box empty, but it is
                        // still kept in _largerWorkType and saved.
                        if (_citeInfoType.lworkcit.citeinfo.title != null)
                        {
                            textBoxLagerWorkCitation.Text = _citeInfoType.lworkcit.citeinfo.title;
                        }
                        _largerWorkType = _citeInfoType.lworkcit.citeinfo;
                    }
				}
			}
			BindOrganization();
			BindOnlineLink();

			// The empty key is raised after every load, including a load with a null record.
			FireMetadataElementSelected(string.Empty);
		}

        /// <summary>
        /// The citation that Save attaches under lworkcit. It is set by load, by the editor's
        /// EditEnd and, as an empty record, by the button click.
        /// </summary>
        private citeinfoType _largerWorkType;
		/// <summary>
		/// return a CitationType that can be saved as metadata.
		/// </summary>
		/// <returns></returns>
		public citeinfoType SaveCitationInfoType()
		{
			//in order to save a null origin, if there is no title, set _displayValue null.
			if (this.textBoxTitle.Text == string.Empty)
			{
				_displayValue = null;
			}

            // Created only when nothing was loaded. The new object is kept, so later saves return
            // the same instance.
            if (_citeInfoType == null)
            {
                _citeInfoType = new citeinfoType();
            }
          

			//General Information
			_citeInfoType.title = Helper.ValidateString(textBoxTitle.Text);
			// For example, a title of "Roads" gives "Roads", and an empty title gives null.
			_displayValue = textBoxTitle.Text == string.Empty ? null : textBoxTitle.Text;
			_citeInfoType.pubdate = Helper.ValidateString(comboBoxPubDate.Text);
			_citeInfoType.pubtime = Helper.ValidateString(comboBoxPubTime.Text);
			_citeInfoType.edition = Helper.ValidateString(textBoxEdition.Text);
			_citeInfoType.geoform = Helper.ValidateString(comboBoxGeospatil.Text);
			//Series Information
			if (textBoxSeriesName.Text != string.Empty ||
				 textBoxIssueIdentification.Text != string.Empty)
			{
                _citeInfoType.serinfo = new serinfoType();
				_citeInfoType.serinfo.sername = Helper.ValidateString(textBoxSeriesName.Text);
				_citeInfoType.serinfo.issue = Helper.ValidateString(textBoxIssueIdentification.Text);
			}
			else
			{
				_citeInfoType.serinfo = null;
			}
			//Publication Information
			if (textBoxPubPlace.Text != string.Empty ||
				 textBoxPublisher.Text != string.Empty)
			{
                _citeInfoType.pubinfo = new pubinfoType();
                _citeInfoType.pubinfo.pubplace = Helper.ValidateString(textBoxPubPlace.Text);
                _citeInfoType.pubinfo.publish = Helper.ValidateString(textBoxPublisher.Text);
			}
			else
			{
				_citeInfoType.pubinfo = null;
			}
			_citeInfoType.othercit = Helper.ValidateString(textBoxOtherDetails.Text);
            // Reads the lists back from the navigators, because deletes and edits act on the bound
            // data source. The casts rely on the Bind methods having assigned List<FGDCString>
            // instances.
            _origin = (List<FGDCString>)this.navigatorOriginator.BindingDataSource;
            _onlink = (List<FGDCString>)this.navigatorOnlineLink.BindingDataSource;
            _citeInfoType.origin = Helper.ListToStringCollection(_origin);
            _citeInfoType.onlink = Helper.ListToStringCollection(_onlink);
			//Large Work Citation
			if (_largerWorkType != null)
			{
                if (_citeInfoType.lworkcit == null)
                {
                    _citeInfoType.lworkcit = new lworkcitType();
                }
                _citeInfoType.lworkcit.citeinfo = _largerWorkType;
			}
			else
			{
				_citeInfoType.lworkcit = null;
			}
			// Returns the instance that was loaded or created here, not a copy.
			return _citeInfoType;
		}
		#endregion
	}
}
