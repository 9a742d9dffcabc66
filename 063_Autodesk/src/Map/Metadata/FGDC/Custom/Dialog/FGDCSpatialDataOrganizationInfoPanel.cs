#region NameSpaces...

using System;
using System.Xml;
using System.Windows.Forms;
using System.Collections.Generic;

using Autodesk.Map.Metadata.Common;
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.FGDC.Custom.Schema;

#endregion

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    /// <summary>
    /// The User Control of Spatial Data Organization Info Panel of FGDC
    /// </summary>
    public partial class FGDCSpatialDataOrganizationInfoPanel : UserControl
    {
        #region Private members...

        private MetadataElementSelectedHanlder _metadataElementSelected;

        private DataGridViewCustomEditingValue _editValue;
        /// <summary>
        /// This holds the element being edited. SelectedIndexChanged writes the direct method into
        /// it, and the save methods fill its Item.
        /// </summary>
        private spdoinfoType _spdoinfoType;
        private ptvctinfType _ptvctinfType;
        private rastinfoType _rasterinfoType;

        /// <summary>
        /// Once bound, this list is the SDTS navigator's data source. Its entries are copies of the
        /// loaded terms.
        /// </summary>
        private List<sdtstermType> _sdtsterms;

        /// <summary>
        /// Once bound, this list is the VPF navigator's data source. Its entries are copies of the
        /// loaded info entries.
        /// </summary>
        private List<vpfinfoType> _vpfinfos;

        #endregion
        
        /// <summary>
        /// Metadata element hanlder
        /// </summary>
        public event MetadataElementSelectedHanlder MetadataElementSelected
        {
            // Handlers are stored in a private delegate so that only this panel can raise the
            // event.
            add { _metadataElementSelected += value; }
            remove { _metadataElementSelected -= value; }
        }
        
        #region Constructor...
        
        /// <summary>
        /// Initialize a new instance of the <see cref="FGDCSpatialDataOrganizationInfoPanel"/> class.
        /// </summary>
        public FGDCSpatialDataOrganizationInfoPanel()
        {
            // All control fields are created by InitializeComponent, so it must run before they
            // are used below.
            InitializeComponent( );

            // Both groups fill the same panel, so the one brought to the front is the one seen.
            // Load and the method combo switch between them this way.
            _dataObjectPanel.Controls.Add( groupBoxPointVectorInfo );
            _dataObjectPanel.Controls.Add( groupBoxRasterInfo );
            groupBoxPointVectorInfo.Dock = DockStyle.Fill;
            groupBoxRasterInfo.Dock = DockStyle.Fill;

            // The SDTS and VPF panels share one docked area, and the radio buttons bring the
            // chosen one to the front.
            _vectorObjectPanel.Controls.Add( panelSDTS );
            _vectorObjectPanel.Controls.Add( panelVPF );
            panelSDTS.Dock = DockStyle.Fill;
            panelVPF.Dock = DockStyle.Fill;

            TabIndex = 0;
            TabStop = true;

            //
            // Add the panel for displaying FGDC Spatial Data Organization Info
            //

            this.SuspendLayout( );

            // The whole editing area sits on one expandable page, with a fixed height of 257.
            ExpandablePage page = new ExpandablePage( );
            page.TabIndex = 0;
            page.TabStop = true;
            page.Text = ResourceMgr.Instance.GetString( "SpatialDataOrg_Title_SpatialDataOrg" );
            page.Height = 257;
            _groupSpatialDataOrganization.Dock = DockStyle.Fill;
            page.Controls.Add( _groupSpatialDataOrganization );

            _etcContainer.AddPage( page );
            _etcContainer.Dock = DockStyle.Fill;
            _etcContainer.TabIndex = 0;
            _etcContainer.TabStop = true;

            this.ResumeLayout( );

            // These three literals are both the shown text and the keys that the load and
            // selection-change code compare against. Renaming or translating them means changing
            // every comparison too.
            comboBoxDirectSpatialReferenceMethod.Items.Add( "Point" );
            comboBoxDirectSpatialReferenceMethod.Items.Add( "Vector" );
            comboBoxDirectSpatialReferenceMethod.Items.Add( "Raster" );

            //For Point Vector Spatial Type
            string[] SDTS = new string[]{ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_Point"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_EntityPoint"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_LabelPoint"),
						ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_AreaPoint"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_NodePlanarGraph"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_NodeNetwork"),
						ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_String"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_Link"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_CompleteChain"),
						ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_AreaChain"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_NetworkchainPlanarGraph"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_NetworkchainNonplanarGraph"),
						ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_CirculararcThreePointCenter"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_Ellipticalarc"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_UniformBspline"),
						ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_PiecewiseBezier"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_RingWithMixedComposition"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_RingComposedOfStrings"),
						ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_RingComposedOfChains"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_RingComposedOfArcs"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_GTPolygonComposedOfRings"),
						ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_GTPolygonComposedOfChains"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_UniversePolygonComposedOfRings"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_UniversePolygonComposedOfChains"),
						ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_VoidPolygonComposedOfRings"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_VoidPolygonComposedOfChains")};

            // These combos are not drop-down lists, so the user may type free text. Their Text is
            // bound to the schema field, so whatever text is shown is what gets saved.
            comboBoxSDTSPointVectorType.Items.AddRange( SDTS );

            //For VPF Vector Spatial Type
            string[] VPF = new string[] { ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_Node"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_Edge"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_Face"),
                                          ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_Text") };

            comboBoxVPFPointVectorType.Items.AddRange( VPF );

            //For RasterObjectType
            string[] Raster = new string[] { ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_Point"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_Pixel"),
                                             ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_GridCell"), ResourceMgr.Instance.GetString("SpatialDataOrganizationInfo_Voxel") };
            comboBoxRasterObjectType.Items.AddRange( Raster );

            navigatorSDTSTerms.DeletingItem += new EventHandler( navigatorSDTSTerms_DeletingItem );
            navigatorVPFTerms.DeletingItem += new EventHandler( navigatorVPFTerms_DeletingItem );

            //
            // Register control event.
            //
            textBoxIndirectSpatialReference.Enter += new EventHandler( textBoxIndirectSpatialReference_Enter );
            comboBoxDirectSpatialReferenceMethod.Enter += new EventHandler( comboBoxDirectSpatialReferenceMethod_Enter );

            //SDTS Terms
            comboBoxSDTSPointVectorType.Enter += new EventHandler( comboBoxSDTSPointVectorType_Enter );
            textBoxSDTSPointVectorCount.Enter += new EventHandler( textBoxSDTSPointVectorCount_Enter );

            //VPF Terms
            comboBoxVPFPointVectorType.Enter += new EventHandler( comboBoxVPFPointVectorType_Enter );
            textBoxVPFPointVectorCount.Enter += new EventHandler( textBoxVPFPointVectorCount_Enter );
            textBoxVPFTopologyLevel.Enter += new EventHandler( textBoxVPFTopologyLevel_Enter );

            //Raster
            comboBoxRasterObjectType.Enter += new EventHandler( comboBoxRasterObjectType_Enter );
            textBoxRowCount.Enter += new EventHandler( textBoxRowCount_Enter );
            textBoxColumnCount.Enter += new EventHandler( textBoxColumnCount_Enter );
            textBoxVerticalCount.Enter += new EventHandler( textBoxVerticalCount_Enter );
        }

        #endregion

        #region Control Events
        /// <summary>
        /// Handles the Enter event of the textBoxVerticalCount control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void textBoxVerticalCount_Enter( object sender, EventArgs e )
        {
            // Each name passed on is the schema field that the control edits. Both point-vector
            // count boxes report "ptvctcnt".
            FireMetadataElementSelected( "vrtcount" );
        }

        /// <summary>
        /// Handles the Enter event of the textBoxColumnCount control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void textBoxColumnCount_Enter( object sender, EventArgs e )
        {
            FireMetadataElementSelected( "colcount" );
        }

        /// <summary>
        /// Handles the Enter event of the textBoxRowCount control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void textBoxRowCount_Enter( object sender, EventArgs e )
        {
            FireMetadataElementSelected( "rowcount" );
        }

        /// <summary>
        /// Handles the Enter event of the comboBoxRasterObjectType control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void comboBoxRasterObjectType_Enter( object sender, EventArgs e )
        {
            FireMetadataElementSelected( "rasttype" );
        }

        /// <summary>
        /// Handles the Enter event of the textBoxVPFTopologyLevel control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void textBoxVPFTopologyLevel_Enter( object sender, EventArgs e )
        {
            FireMetadataElementSelected( "vpflevel" );
        }

        /// <summary>
        /// Handles the Enter event of the textBoxVPFPointVectorCount control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void textBoxVPFPointVectorCount_Enter( object sender, EventArgs e )
        {
            FireMetadataElementSelected( "ptvctcnt" );
        }

        /// <summary>
        /// Handles the Enter event of the comboBoxVPFPointVectorType control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void comboBoxVPFPointVectorType_Enter( object sender, EventArgs e )
        {
            FireMetadataElementSelected( "vpftype" );
        }

        /// <summary>
        /// Handles the Enter event of the comboBoxSDTSPointVectorType control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void comboBoxSDTSPointVectorType_Enter( object sender, EventArgs e )
        {
            FireMetadataElementSelected( "sdtstype" );
        }

        /// <summary>
        /// Handles the Enter event of the textBoxSDTSPointVectorCount control.
        /// </summary>
        ///  <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void textBoxSDTSPointVectorCount_Enter( object sender, EventArgs e )
        {
            // This reports the same field name as the VPF count box.
            FireMetadataElementSelected( "ptvctcnt" );
        }

        /// <summary>
        /// Handles the Enter event of the comboBoxDirectSpatialReferenceMethod control.
        /// </summary>
        ///  <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void comboBoxDirectSpatialReferenceMethod_Enter( object sender, EventArgs e )
        {
            FireMetadataElementSelected( "direct" );
        }

        /// <summary>
        /// Handles the Enter event of the textBoxIndirectSpatialReference control.
        /// </summary>
        ///  <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void textBoxIndirectSpatialReference_Enter( object sender, EventArgs e )
        {
            FireMetadataElementSelected( "indspref" );
        }

        /// <summary>
        /// Handles the DeletingItem event of the navigatorVPFTerms control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void navigatorVPFTerms_DeletingItem( object sender,  EventArgs e )
        {
            // At least one record always stays in the navigator. With a single record left, its
            // fields and the shown text are cleared instead. ListToArray later drops that blank
            // record, so nothing is written for it.
            if ( _vpfinfos.Count > 1 )
            {
                navigatorVPFTerms.RemovesCurrent( );
            }

            else
            {
                _vpfinfos [ 0 ].vpftype = null;
                _vpfinfos [ 0 ].ptvctcnt = null;

                comboBoxVPFPointVectorType.Text = string.Empty;
                textBoxVPFPointVectorCount.Text = string.Empty;
            }
        }

        /// <summary>
        /// Handles the DeletingItem event of the navigatorSDTSTerms control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void navigatorSDTSTerms_DeletingItem( object sender, EventArgs e )
        {
            // At least one record always stays in the navigator. With a single record left, its
            // fields and the shown text are cleared instead. ListToArray later drops that blank
            // record, so nothing is written for it.
            if ( _sdtsterms.Count > 1 )
            {
                navigatorSDTSTerms.RemovesCurrent( );
            }

            else
            {
                _sdtsterms [ 0 ].sdtstype = null;
                _sdtsterms [ 0 ].ptvctcnt = null;

                comboBoxSDTSPointVectorType.Text = string.Empty;
                textBoxSDTSPointVectorCount.Text = string.Empty;
            } 
        }

        #endregion

        #region Help methods

        /// <summary>
        /// Convert Array to List of type sdtstermType
        /// </summary>
        /// <param name="sdtstermTypes">Instance of object</param>
        /// <returns>List of sdtstermType</returns>
        private List<sdtstermType> ArrayToList( object [ ] sdtstermTypes )
        {
            List<sdtstermType> tempList = new List<sdtstermType>( );
            if ( sdtstermTypes == null || sdtstermTypes.Length <= 0 )
            {
                return tempList;
            }

            for ( int i = 0 ; i < sdtstermTypes.Length ; i ++ )
            {
                // Every element must be an sdtstermType, since the cast throws otherwise. Entries
                // with both fields null or empty are skipped. For example, [{"x", null}, {null,
                // ""}] gives a one-entry list.
                if ( ( ( ( sdtstermType )sdtstermTypes [ i ] ).ptvctcnt != string.Empty ) && ( ( ( sdtstermType )sdtstermTypes [ i ] ).ptvctcnt != null ) 
                     || ( ( ( sdtstermType )sdtstermTypes [ i ] ).sdtstype != string.Empty ) && ( ( ( sdtstermType )sdtstermTypes [ i ] ).sdtstype != null ) )
                {
                    // The entry is copied, so navigator edits change the list and not the
                    // deserialized array.
                    sdtstermType sdtsterm = new sdtstermType( );
                    sdtsterm.sdtstype = ( ( sdtstermType )sdtstermTypes [ i ] ).sdtstype;
                    sdtsterm.ptvctcnt = ( ( sdtstermType )sdtstermTypes [ i ] ).ptvctcnt;

                    tempList.Add( sdtsterm );
                }
            }

            return tempList;
        }

        /// <summary>
        /// Convert Array to List of type vpfinfoType
        /// </summary>
        /// <param name="vpfinfoTypes">Instance of object</param>
        /// <returns>List of vpfinfoType</returns>
        private List<vpfinfoType> ArrayToList( vpfinfoType [ ] vpfinfoTypes )
        {
            List<vpfinfoType> tempList = new List<vpfinfoType>( );
            if ( vpfinfoTypes == null || vpfinfoTypes.Length <= 0 )
            {
                return tempList;
            }

            for ( int i = 0 ; i < vpfinfoTypes.Length ; i ++ )
            {
                // Entries with both fields null or empty are skipped, and kept entries are copied
                // into new objects.
                if ( ( ( vpfinfoTypes [ i ].ptvctcnt != string.Empty ) && ( vpfinfoTypes [ i ].ptvctcnt != null ) ) ||
                            ( ( vpfinfoTypes [ i ].vpftype != string.Empty ) && ( vpfinfoTypes [ i ].vpftype != null ) ) )
                {
                    vpfinfoType vpfinfo = new vpfinfoType( );
                    vpfinfo.ptvctcnt = vpfinfoTypes [ i ].ptvctcnt;
                    vpfinfo.vpftype = vpfinfoTypes [ i ].vpftype;

                    tempList.Add( vpfinfo );
                }
            }

            return tempList;
        }

        /// <summary>
        /// Convert List to Array of type vpfinfoType
        /// </summary>
        /// <param name="list">List</param>
        /// <returns>Array of vpfinfoType</returns>
        private vpfinfoType [ ] ListToArray( List<vpfinfoType> list )
        {
            // Null rather than an empty array is returned when nothing is left.
            // SavePointVectorInfo treats a null result as "no point-vector data".
            if ( list == null || list.Count <= 0 )
            {
                return null;
            }

            List<vpfinfoType> tempList = new List<vpfinfoType>( );
            for ( int i = 0 ; i < list.Count ; i ++ )
            {
                // The first pass drops records where both fields are blank, such as the
                // placeholder added by binding or cleared by delete. The second pass builds the
                // output array.
                if ( ( list [ i ].vpftype != null && list [ i ].vpftype != string.Empty ) || 
                        ( list [ i ].ptvctcnt != null && list [ i ].ptvctcnt != string.Empty ) )
                {
                    vpfinfoType vpfinfo = new vpfinfoType( ); 
                    vpfinfo.ptvctcnt = list [ i ].ptvctcnt;
                    vpfinfo.vpftype = list [ i ].vpftype;

                    tempList.Add( vpfinfo );
                }    
            }

            //
            // Copy list to array
            //
            vpfinfoType [ ] vpfinfos = null;
            if ( tempList.Count > 0 )
            {
                vpfinfos = new vpfinfoType [ tempList.Count ] ;
                for ( int i = 0; i < vpfinfos.Length ; i ++ )
                {
                    if ( tempList [ i ] != null )
                    {
                        vpfinfos [ i ] = new vpfinfoType( );
                        // Values pass through Helper.ValidateString before they reach the schema
                        // object.
                        vpfinfos [ i ].ptvctcnt = Helper.ValidateString( tempList [ i ].ptvctcnt );
                        vpfinfos [ i ].vpftype = Helper.ValidateString( tempList [ i ].vpftype );
                    }
                }
            }    

            return vpfinfos;
        }

        /// <summary>
        /// Convert List to Array of type sdtstermType
        /// </summary>
        /// <param name="list">List</param>
        /// <returns>Array of sdtstermType</returns>
        private sdtstermType [ ] ListToArray( List<sdtstermType> list )
        {
            // Null rather than an empty array is returned when nothing is left.
            // SavePointVectorInfo treats a null result as "no point-vector data".
            if ( list == null || list.Count <= 0 )
            {
                return null;
            }

            List<sdtstermType> tempList = new List<sdtstermType>( );
            for ( int i = 0; i < list.Count ; i ++ )
            {
                // The first pass drops records where both fields are blank, such as the
                // placeholder added by binding or cleared by delete. The second pass builds the
                // output array.
                if ( ( list [ i ].sdtstype != null && list [ i ].sdtstype != string.Empty ) || 
                        ( list [ i ].ptvctcnt != null && list [ i ].ptvctcnt != string.Empty ) )
                {
                    sdtstermType sdtsterm = new sdtstermType( );
                    sdtsterm.ptvctcnt = list [ i ].ptvctcnt;
                    sdtsterm.sdtstype = list [ i ].sdtstype;

                    tempList.Add( sdtsterm );
                }    
            }

            //
            // Copy list to array
            //
            sdtstermType [ ] sdtsterms = null;
            if ( tempList.Count > 0 )
            {
                sdtsterms = new sdtstermType [ tempList.Count ] ;
                for ( int i = 0; i < sdtsterms.Length ; i ++ )
                {
                    if ( tempList [ i ] != null )
                    {
                        sdtsterms [ i ] = new sdtstermType( );
                        sdtsterms [ i ].ptvctcnt = Helper.ValidateString( tempList [ i ].ptvctcnt );
                        sdtsterms [ i ].sdtstype = Helper.ValidateString( tempList [ i ].sdtstype );
                    }
                }
            }

            return sdtsterms;
        }

        /// <summary>
        /// Bind SDTS Terms
        /// </summary>
        private void BindSDTSTerms()
        {
            if ( navigatorSDTSTerms.BindingDataSource == null )
            {
                if ( _sdtsterms == null )
                {
                    _sdtsterms = new List<sdtstermType>( );
                }

                if ( _sdtsterms.Count <= 0 )
                {
                    sdtstermType sdtsterm = new sdtstermType( );
                    _sdtsterms.Add( sdtsterm );
                }

                // The property names given here must match the schema fields. The navigator needs
                // at least one record, which is why an empty record is added above.
                navigatorSDTSTerms.BindingDataSource = _sdtsterms;
                navigatorSDTSTerms.AddBindMapping( comboBoxSDTSPointVectorType, "Text", "sdtstype" );
                navigatorSDTSTerms.AddBindMapping( textBoxSDTSPointVectorCount, "Text", "ptvctcnt" );
            }
        }

        /// <summary>
        /// Bind VPF Terms
        /// </summary>
        private void BindVPFTerms()
        {
            if ( navigatorVPFTerms.BindingDataSource == null )
            {
                if ( _vpfinfos == null )
                {
                    _vpfinfos = new List<vpfinfoType>( );
                }

                if ( _vpfinfos.Count <= 0 )
                {
                    vpfinfoType vpfinfo = new vpfinfoType( );
                    _vpfinfos.Add( vpfinfo );
                }

                // The property names given here must match the schema fields. The navigator needs
                // at least one record, which is why an empty record is added above.
                navigatorVPFTerms.BindingDataSource = _vpfinfos;
                navigatorVPFTerms.AddBindMapping( comboBoxVPFPointVectorType, "Text", "vpftype" );
                navigatorVPFTerms.AddBindMapping( textBoxVPFPointVectorCount, "Text", "ptvctcnt" );
            }
        }

        /// <summary>
        /// Load Point or Vector Info
        /// </summary>
        private void LoadPointVectorInfo()
        {
            groupBoxPointVectorInfo.BringToFront( );

            // With no item loaded, the panel starts on SDTS terms and the VPF topology level is
            // disabled.
            if ( _spdoinfoType == null || _spdoinfoType.Item == null )
            {
                // Setting Checked also raises CheckedChanged, which enables the SDTS panel and
                // disables the VPF panel.
                radioButtonSDTSTerms.Checked = true;
                textBoxVPFTopologyLevel.Enabled = false;
                panelSDTS.BringToFront( );

                return;
            }

            // When direct is Point or Vector, Item must hold a ptvctinfType; this cast throws for
            // any other type.
            _ptvctinfType = ( ptvctinfType )_spdoinfoType.Item;

            // A point-vector element without items gets one empty SDTS term. The SDTS branch below
            // then loads an empty list, and BindSDTSTerms gives it one blank record to edit.
            if ( _ptvctinfType == null || _ptvctinfType.Items == null )
            {
                _ptvctinfType = new ptvctinfType( );
                sdtstermType sdtsterm = new sdtstermType( );
                _ptvctinfType.Items = new object[ 1 ];
                _ptvctinfType.Items [ 0 ] = sdtsterm;
                sdtsterm.ptvctcnt = string.Empty;
                sdtsterm.sdtstype = string.Empty;
            }

            // VPF data is read only from the first item. It holds both the vpfinfo entries and the
            // topology level.
            if ( _ptvctinfType.Items.Length > 0 && _ptvctinfType.Items [ 0 ] is vpftermType )
            {
                radioButtonVPFTerms.Checked = true;
                textBoxVPFTopologyLevel.Enabled = true;
                panelVPF.BringToFront( );

                // A null vpfinfo array loads as an empty list, and BindVPFTerms then adds one
                // blank record.
                _vpfinfos = ArrayToList(  (( vpftermType )_ptvctinfType.Items [ 0 ]).vpfinfo ); 
                textBoxVPFTopologyLevel.Text = ( ( vpftermType )_ptvctinfType.Items [ 0 ] ).vpflevel;
            }

            else
            {
                radioButtonSDTSTerms.Checked = true;
                textBoxVPFTopologyLevel.Enabled = false;
                panelSDTS.BringToFront( );

                // ArrayToList casts every element to sdtstermType, but only the first element is
                // checked here.
                if ( _ptvctinfType.Items != null && _ptvctinfType.Items.Length > 0 && _ptvctinfType.Items [ 0 ] is sdtstermType )
                {
                    _sdtsterms = ArrayToList( _ptvctinfType.Items );
                }
            }
        }

        /// <summary>
        /// Load Raster Info
        /// </summary>
        private void LoadRasterInfo()
        {
            groupBoxRasterInfo.BringToFront( );

            // For raster, Item must hold a rastinfoType; the cast throws for any other type. A
            // null Item leaves the raster controls as they were.
            _rasterinfoType = ( rastinfoType ) _spdoinfoType.Item; 
            if ( _rasterinfoType != null )
            {
                comboBoxRasterObjectType.Text = _rasterinfoType.rasttype;
                textBoxVerticalCount.Text = _rasterinfoType.vrtcount;
                textBoxRowCount.Text = _rasterinfoType.rowcount;
                textBoxColumnCount.Text = _rasterinfoType.colcount;
            }
        }

        #endregion
        
        #region Events implementation
        /// <summary>
        /// Combos the box direct spatial reference method_ selected index changed.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void comboBoxDirectSpatialReferenceMethod_SelectedIndexChanged( object sender, EventArgs e )
        {
            // SelectedItem is compared with the untranslated literals added in the constructor.
            // Changing the method writes direct into _spdoinfoType at once, and
            // SaveSpatialDataOrganizationInfoType later picks the raster or point-vector save path
            // from that value.
            if ( comboBoxDirectSpatialReferenceMethod.SelectedItem.Equals( "Raster" ) )
            {
                groupBoxRasterInfo.BringToFront( );
                groupBoxRasterInfo.Visible = true;
                groupBoxPointVectorInfo.Visible = false;

                _spdoinfoType.direct = directType.Raster;
            }
            else
            {
                groupBoxPointVectorInfo.BringToFront( );
                groupBoxRasterInfo.Visible = false;
                groupBoxPointVectorInfo.Visible = true;

                if ( comboBoxDirectSpatialReferenceMethod.SelectedItem.Equals( "Point" ) )
                {
                    _spdoinfoType.direct = directType.Point;
                }

                else if ( comboBoxDirectSpatialReferenceMethod.SelectedItem.Equals( "Vector" ) )
                {
                    _spdoinfoType.direct = directType.Vector;
                }
            }
        }

        /// <summary>
        /// Radio button SDTS Terms selected Changed.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void radioButtonSDTSTerms_CheckedChanged( object sender, EventArgs e )
        {
            // Only the newly checked button acts. The handler for the button being unchecked does
            // nothing.
            if (radioButtonSDTSTerms.Checked)
            {
                panelSDTS.BringToFront( );
                panelSDTS.Enabled = true;
                panelVPF.Enabled = false;
                textBoxVPFTopologyLevel.Enabled = false;
            }
        }

        /// <summary>
        /// Radio button VPF Terms selected Changed.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void radioButtonVPFTerms_CheckedChanged( object sender, EventArgs e )
        {
            if ( radioButtonVPFTerms.Checked )
            {
                panelVPF.BringToFront( );
                panelSDTS.Enabled = false;
                panelVPF.Enabled = true;
                textBoxVPFTopologyLevel.Enabled = true;
            }
        }

        /// <summary>
        /// Save the Point or Vector Info.
        /// </summary>
        private void SavePointVectorInfo()
        {
            // An existing element is reused only when it has items. Otherwise a fresh one is
            // created, and Items is replaced below in either case.
            if ( _ptvctinfType == null || _ptvctinfType.Items == null || _ptvctinfType.Items.Length <= 0 )
            {
                _ptvctinfType = new ptvctinfType( );
            }

            // Only the standard whose radio button is checked gets written. The other standard's
            // list is not saved.
            if ( radioButtonSDTSTerms.Checked )
            {
                // ListToArray returns null when every term is blank. For example, a list holding
                // one cleared record gives null, so Item below becomes null.
                _ptvctinfType.Items = ListToArray( _sdtsterms );
            }

            else if ( radioButtonVPFTerms.Checked )
            {
                // Items is declared as object[] but gets a vpftermType[] here. Storing a
                // vpftermType in slot 0 fits that array.
                _ptvctinfType.Items = new vpftermType [ 1 ];
                vpfinfoType [ ] vpfinfos = ListToArray( _vpfinfos );
                // A VPF term is written only when at least one non-blank entry is left or a
                // topology level was typed. Otherwise Items becomes null and the point-vector
                // element is dropped from Item.
                if ( vpfinfos != null || textBoxVPFTopologyLevel.Text != string.Empty )
                {
                    _ptvctinfType.Items [ 0 ] = new vpftermType( );
                    (( vpftermType )_ptvctinfType.Items [ 0 ]).vpfinfo = vpfinfos;
                    ( ( vpftermType )_ptvctinfType.Items [ 0 ] ).vpflevel = Helper.ValidateString( textBoxVPFTopologyLevel.Text );
                }

                else
                {
                    _ptvctinfType.Items = null;
                }
            }

            if ( _ptvctinfType.Items == null )
            {
                _spdoinfoType.Item = null;
            }
            
            else
            {
                _spdoinfoType.Item = _ptvctinfType;
            }
        }

        /// <summary>
        /// Save the Raster Info.
        /// </summary>
        private void SaveRasterInfo()
        {
            if ( _spdoinfoType == null )
            {
                _spdoinfoType = new spdoinfoType( );
            }

            if ( _rasterinfoType == null )
            {
                _rasterinfoType = new rastinfoType( );  
            }

            _rasterinfoType.rasttype = Helper.ValidateString( comboBoxRasterObjectType.Text );
            _rasterinfoType.vrtcount = Helper.ValidateString( textBoxVerticalCount.Text );
            _rasterinfoType.rowcount = Helper.ValidateString( textBoxRowCount.Text );
            _rasterinfoType.colcount = Helper.ValidateString( textBoxColumnCount.Text );
            // If all four raster values come back null from ValidateString, Item is cleared so no
            // empty raster element is written.
            if ( _rasterinfoType.rasttype == null && _rasterinfoType.vrtcount == null 
                    && _rasterinfoType.rowcount == null && _rasterinfoType.colcount == null )
            {
                _spdoinfoType.Item = null;
            }

            else
            {
                _spdoinfoType.Item = _rasterinfoType;
            }
        }
        
        /// <summary>
        /// Notifies the system that a metadata element has been selected.
        /// </summary>
        /// <param name="elementName">The name of the element.</param>
        private void FireMetadataElementSelected( string elementName )
        {
            // The delegate stays null until a handler is added, so the call is skipped when nobody
            // listens.
            if ( _metadataElementSelected != null )
            {
                _metadataElementSelected( this,
                                          new MetadataElementSelectedEventArgs( elementName ) );
            }
        }

        /// <summary>
        /// Loeading the SpatialDataOrganizationInfoType
        /// </summary>
        /// <param name="editValue">The edit value</param>
        public void LoadSpatialDataOrganizationInfoType( DataGridViewCustomEditingValue editValue )
        {
            _editValue = editValue;
            // Helper.Deserialize may give null. In that case the panel starts on the first method
            // and on SDTS terms.
            _spdoinfoType = ( spdoinfoType )Helper.Deserialize( editValue, typeof(spdoinfoType) );
            if ( _spdoinfoType != null )
            {
                //
                // Indirect Spatial Reference
                //
                textBoxIndirectSpatialReference.Text = _spdoinfoType.indspref;

                //
                // Direct Spatial Reference
                //
                if ( _spdoinfoType.direct == directType.Point )
                {
                    LoadPointVectorInfo( );
                    // LoadPointVectorInfo runs before the combo is set. Setting SelectedItem
                    // raises SelectedIndexChanged, which brings the matching group to the front
                    // and writes the same direct value back.
                    comboBoxDirectSpatialReferenceMethod.SelectedItem = "Point";
                }

                else if ( _spdoinfoType.direct == directType.Vector )
                {
                    LoadPointVectorInfo( );
                    comboBoxDirectSpatialReferenceMethod.SelectedItem = "Vector";
                }

                else if ( _spdoinfoType.direct == directType.Raster )
                {
                    LoadRasterInfo( );
                    comboBoxDirectSpatialReferenceMethod.SelectedItem = "Raster";
                }
            }

            else
            {
                _spdoinfoType = new spdoinfoType( );
                comboBoxDirectSpatialReferenceMethod.SelectedIndex = 0;
                radioButtonSDTSTerms.Checked = true;
            }

            // Binding comes after loading so that lists filled by ArrayToList become the navigator
            // sources. A navigator that already has a source is left alone, so only the first call
            // here binds.
            BindSDTSTerms( );
            BindVPFTerms( );

            //
            // Focus on no element.
            //
            FireMetadataElementSelected( string.Empty );
        }

        /// <summary>
        /// Saving the SpatialDataOrganizationInfoType.
        /// </summary>
        /// <returns>The DataGridViewCustomEditingValue of type spdoinfoType</returns>
        public DataGridViewCustomEditingValue SaveSpatialDataOrganizationInfoType()
        {
            _spdoinfoType.indspref = Helper.ValidateString( textBoxIndirectSpatialReference.Text );
            if ( _spdoinfoType.direct == directType.Point )
            {
                // DisplayValue is the same untranslated method name used by the combo.
                _editValue.DisplayValue = "Point";
                SavePointVectorInfo( );
            }

            else if ( _spdoinfoType.direct == directType.Vector )
            {
                _editValue.DisplayValue = "Vector";
                SavePointVectorInfo( );
            }

            else if ( _spdoinfoType.direct == directType.Raster )
            {
                _editValue.DisplayValue = "Raster";
                SaveRasterInfo( );
            }

            //
            // Update the edit value
            //
            if ( _spdoinfoType.Item == null && _spdoinfoType.indspref == null )
            {
                _spdoinfoType = null;
                _editValue.EditValue = null;
            }

            else
            {
                Helper.Serialize( _editValue, _spdoinfoType, typeof(spdoinfoType) );
                _editValue.EditValue = Helper.RemoveEmptyElement( _editValue.EditValue as XmlElement );
            }
           
            return _editValue;
        }

        #endregion
    }
}
