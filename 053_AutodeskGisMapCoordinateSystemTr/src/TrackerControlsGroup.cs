/*
 * Manages one tracker group in a coordinate tracker palette: a searchable coordinate system picker
 * plus a small grid of text boxes that show the cursor position in the chosen system and accept
 * typed coordinates back. A chosen code is either a dictionary coordinate system, handled through
 * a pair of transforms to and from the drawing's system, or one of three MGRS variants, handled
 * through an MGRS converter built on the drawing's ellipsoid. UpdateContent is the central step:
 * it resets the state, refilters the search lists, rebuilds the grid for the chosen code and then
 * calls UpdateTransform. The grid's controls, the transforms and the group type are shared by the
 * conversion methods and the UI event handlers.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Windows;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.EditorInput;

using OSGeo.MapGuide;
using Cs = Autodesk.AutoCAD.DatabaseServices.CoordinateSystem3d;

namespace Autodesk.Gis.Map.CoordinateSystem.Tracker
{
    /// <summary>
    /// Holds the controls and conversion state for one tracker group; the parent TrackerWindow
    /// supplies the drawing's coordinate system, the factory, the options and the shared search
    /// data.
    /// </summary>
    public class TrackerControlsGroup
    {
		/// <summary>
		/// Digits used when formatting DMS angles, unless m_bUseQuadatorAngularPrecision switches
		/// to -1.
		/// </summary>
		private const int knAngularPrecision = 6;
		/// <summary>
		/// Digits used for linear distances, unless m_bUseQuadatorLinearPrecision switches to -1
		/// (it starts true, so -1 is passed).
		/// </summary>
		private const int knLinearPrecision = 12;
		/// <summary>
		/// About 57.2958; the AutoCAD angle converters work in radians while the coordinate values
		/// here are in degrees.
		/// </summary>
		private const double kdDegreesPerRadian = 180.0 / System.Math.PI ;
		private bool m_bUseQuadatorAngularPrecision = false;
		private bool m_bUseQuadatorLinearPrecision = true;

        private Expander					m_csTrackerGroup = null;

        private CsComboBox 					m_controlCsCode = null;
		private ListView					m_listviewRecentCs = null;
        private ListView 					m_listviewSearchCs = null;
		private ListView					m_listviewLastUsedSearchCs = null;
		private ListView 					m_listviewSearchCategories = null;
		private Label 						m_labelResults = null;
		private TextBox						m_textboxSearchCs = null;
		private ItemsControl 				m_itemsControlHighlightRectangles = null;
        private Border						m_borderCsDescription = null;
		private TextBlock 					m_controlCsDescription = null;
		private Label 						m_labelX = null;
		private Label 						m_labelY = null;
		private Label 						m_labelZ = null;
		private TextBox 					m_controlX = null;
		private TextBox 					m_controlY = null;
		private TextBox 					m_controlZ = null;
		private Button 						m_btnDigitize = null;
		private Button 						m_btnOptions = null;
		private Button 						m_btnAddTrackerGroup = null;
		private Button 						m_btnRemoveTrackerGroup = null;
        private Grid                        m_gridXYZ = null;

        /// <summary>
        /// The chosen dictionary coordinate system; null for MGRS or when none could be created.
        /// </summary>
        private MgCoordinateSystem m_cs = null;
        /// <summary>
        /// Drawing-to-tracker and tracker-to-drawing transforms; both are set together for
        /// dictionary groups and cleared for MGRS or on any failure.
        /// </summary>
        private MgCoordinateSystemTransform m_transformDwgToTracker = null;
        private MgCoordinateSystemTransform m_transformTrackerToDwg = null;
        /// <summary>
        /// MGRS converter, set only for the three MGRS group types.
        /// </summary>
        private MgCoordinateSystemMgrs m_mgrs = null;
        /// <summary>
        /// Decides which conversion path the Transform methods take; None means neither path
        /// applies and the coordinate boxes get cleared.
        /// </summary>
        private TrackerGroupCsType m_groupCsType = TrackerGroupCsType.None;

		private TrackerWindow m_parentTrackerWindow = null;

		/// <summary>
		/// Current search results, categories and category map shown in the list views; null until
		/// the first UpdateContent, which forces an initial filter.
		/// </summary>
		private List<SearchableCs> 	m_listSearchableCs = null;
		private List<string>		m_listSearchableCategories = null;
		private Dictionary<string, List<SearchableCs>> m_dictCategoryNameToSearchableCs = new Dictionary<string, List<SearchableCs>>();
		/// <summary>
		/// Text typed into the search box; an empty value means no filtering.
		/// </summary>
		private string 				m_sCsSearchFilter = "";

		private SearchHighlightTextInUIElement	m_searchHighlightTextInUIElement = null;

		/// <summary>
		/// True while the code text is being typed by the user. DropDownClosed sets it false before
		/// writing a picked code, so that UpdateContent keeps the current search results and
		/// TextChanged does not refilter; UpdateContent sets it back to true at its end.
		/// </summary>
		private bool 		m_bCsTextChangedByUserTextInput = false;

        public TrackerControlsGroup(TrackerWindow parentTrackerWindow)
        {
            m_parentTrackerWindow = parentTrackerWindow;            
        }

		/// <summary>
		/// Rebuilds the converter that matches m_groupCsType. Any missing input clears all three
		/// conversion fields, so the Transform methods fall back to clearing the boxes.
		/// </summary>
		public void UpdateTransform()
		{
			if ( 
				((TrackerGroupCsType.Dictionary == m_groupCsType) && ((null == this.ParentWindow.CsInDwg)||(null == m_cs) )) || 
				((TrackerGroupCsType.Mgrs == m_groupCsType) && ((null == this.ParentWindow.CsInDwg))) ||
				(TrackerGroupCsType.None == m_groupCsType) )
			{
				m_transformDwgToTracker = null;
				m_transformTrackerToDwg = null;
				m_mgrs = null;
				return;
			}

			try
			{
				// Plain MGRS follows the drawing's system, so it is rebuilt on every call; the
				// fixed AA and AL schemes are built only once, while m_mgrs is null.
				if ( (TrackerGroupCsType.Mgrs == m_groupCsType) || ((TrackerGroupCsType.MgrsAA == m_groupCsType || TrackerGroupCsType.MgrsAL == m_groupCsType) && (null == m_mgrs)) )
				{
					byte nLetteringScheme =	this.GetMgrsLetteringScheme();
					// The MGRS converter is built from the drawing system's ellipsoid, so MGRS
					// text is always relative to the drawing's datum.
					m_mgrs = this.ParentWindow.Factory.GetMgrsEllipsoid( this.ParentWindow.CsInDwg.GetEllipsoid(), nLetteringScheme, true );

					m_transformDwgToTracker = null;
					m_transformTrackerToDwg = null;
				}
				else
				{
					if ( TrackerGroupCsType.Dictionary == m_groupCsType )
					{
						// Two one-way transforms are created because TransformDwgToTracker and
						// TransformTrackerToDwg each use one direction.
						m_transformDwgToTracker = this.ParentWindow.Factory.GetTransform( this.ParentWindow.CsInDwg, m_cs );
						m_transformTrackerToDwg = this.ParentWindow.Factory.GetTransform( m_cs, this.ParentWindow.CsInDwg );

						m_mgrs = null;
					}
				}
			}
			catch ( MgException )
			{
				m_transformDwgToTracker = null;
				m_transformTrackerToDwg = null;
				m_mgrs = null;
			}
			catch ( System.Exception )
			{
				m_transformDwgToTracker = null;
				m_transformTrackerToDwg = null;
				m_mgrs = null;
			}
		}

		/// <summary>
		/// Maps the group type to the lettering scheme byte passed to the MGRS factory: 0 for AA, 1
		/// for AL, and for plain MGRS whatever the parent derives from the drawing's system.
		/// TransformDwgToTracker also reads it to choose the " (AA)" or " (AL)" suffix.
		/// </summary>
		public byte GetMgrsLetteringScheme()
		{
			byte nLetteringScheme = 0;
			switch ( m_groupCsType )
			{
				case TrackerGroupCsType.MgrsAA:
					nLetteringScheme = 0;
					break;
				case TrackerGroupCsType.MgrsAL:
					nLetteringScheme = 1;
					break;
				case TrackerGroupCsType.Mgrs:
				default:		//By CS
					nLetteringScheme = this.ParentWindow.GetMgrsLabelTypeFromCs( this.ParentWindow.CsInDwg );
					break;
			}
			return nLetteringScheme;
		}

		public bool IsMgrsByCS()
		{
			return (TrackerGroupCsType.Mgrs == m_groupCsType);
		}

		public bool IsMgrs()
		{
			switch ( m_groupCsType )
			{
				case TrackerGroupCsType.Mgrs:
				case TrackerGroupCsType.MgrsAA:
				case TrackerGroupCsType.MgrsAL:
					return true;
				default:
					return false;
			}
		}

        /// <summary>
        /// Removes the description border, labels and value boxes from GridXYZ, nulls their
        /// references and clears all row and column definitions. This must run before BuildGridXYZ,
        /// which only appends definitions; without it rows and columns would accumulate on each
        /// code change.
        /// </summary>
        public void EmptyGrid()
        {
			if ( null != m_borderCsDescription )
			{
				// Detaching the TextBlock from its border before dropping it leaves no child tied
				// to the removed border.
				m_borderCsDescription.Child 	= null;
				this.GridXYZ.Children.Remove( m_borderCsDescription );				
			}
			if ( null != this.LabelX )
			{
				this.GridXYZ.Children.Remove( this.LabelX );
			}
			if ( null != this.XControl )
			{
				this.GridXYZ.Children.Remove( this.XControl );
			}
			if ( null != this.LabelY )
			{
				this.GridXYZ.Children.Remove( this.LabelY );
			}
			if ( null != this.YControl ) 
			{
				this.GridXYZ.Children.Remove( this.YControl );
			}
			if ( null != this.LabelZ )
			{
				this.GridXYZ.Children.Remove( this.LabelZ );
			}
			if ( null != this.ZControl )
			{
				this.GridXYZ.Children.Remove( this.ZControl );
			}

			m_borderCsDescription 	= null;
			// Nulling the description control makes the null checks elsewhere skip the description
			// text until a new grid creates it.
			this.CsDescriptionControl 		= null;
			this.LabelX 			= null;
			this.XControl 			= null;
			this.LabelY 			= null;
			this.YControl 			= null;
			this.LabelZ 			= null;
			this.ZControl 			= null;

			this.GridXYZ.RowDefinitions.Clear();
			this.GridXYZ.ColumnDefinitions.Clear();
        }

        /// <summary>
        /// Lays out GridXYZ as an optional label column of 30 pixels plus a star-width value
        /// column, and an optional auto-height description row above one 20-pixel row per
        /// coordinate. The return value is false on every path.
        /// </summary>
        public bool BuildGridXYZ( int nCoordinates, bool bShowCoordinateName, bool bGeographic )
        {
			// The description row exists only when the option is on; when it is off,
			// CsDescriptionControl stays null.
			bool bAddDescription = this.ParentWindow.Options.DisplayCoordinateSystemDescription;

			if ( bShowCoordinateName )
			{
				ColumnDefinition colDefinitionLabel			= new ColumnDefinition();
				colDefinitionLabel.Width					= new GridLength(30, GridUnitType.Pixel);
				this.GridXYZ.ColumnDefinitions.Add( colDefinitionLabel );
			}

			ColumnDefinition colDefinitionTextBox			= new ColumnDefinition();
			colDefinitionTextBox.Width						= new GridLength(1, GridUnitType.Star);
			this.GridXYZ.ColumnDefinitions.Add( colDefinitionTextBox );

			RowDefinition 	rowDefinitionFirst				= null;
			// nRowIndex counts the rows used so far; starting at 1 when a description row exists
			// shifts every coordinate row down by one.
			int nRowIndex = 0;
			if ( bAddDescription )
			{
				nRowIndex ++;
				rowDefinitionFirst = new RowDefinition();
				rowDefinitionFirst.Height					= GridLength.Auto;
				this.GridXYZ.RowDefinitions.Add( rowDefinitionFirst );
			}

			for ( int i = 0; i < nCoordinates; i ++ )
			{
				RowDefinition 	rowDefinition				= new RowDefinition();
				rowDefinition.Height						= new GridLength(20, GridUnitType.Pixel);
				this.GridXYZ.RowDefinitions.Add( rowDefinition );
			}

			if ( bAddDescription )
			{
                TextBlock textboxCsDescription = new TextBlock();

				textboxCsDescription.Name				= "textCsDecsription";
				textboxCsDescription.Padding			= new Thickness( 5, 2, 0, 2 );
				textboxCsDescription.VerticalAlignment	= VerticalAlignment.Center;
				textboxCsDescription.HorizontalAlignment= HorizontalAlignment.Left;
                textboxCsDescription.Background = Brushes.Transparent;
                textboxCsDescription.TextWrapping = TextWrapping.Wrap;
				textboxCsDescription.ToolTip			= Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.TrackerCsDescriptionTootltip;

                Border textboxBorder = new Border();
                textboxBorder.Name = "borderTextCsDecsription";
                textboxBorder.Margin = new Thickness(0, 0, 0, 1);
                textboxBorder.Background = System.Windows.SystemColors.WindowBrush;
                textboxBorder.SnapsToDevicePixels = true;

                Grid.SetRow(textboxBorder, 0);
                Grid.SetColumn(textboxBorder, 0);

                if (bShowCoordinateName)
                {
                    // With a label column present, the description spans both columns so it uses
                    // the full width.
                    Grid.SetColumnSpan(textboxBorder, 2);
                }
                textboxBorder.Child = textboxCsDescription;

                this.GridXYZ.Children.Add(textboxBorder);

				this.CsDescriptionControl				= textboxCsDescription;
				m_borderCsDescription					= textboxBorder;
			}

            for ( int i = 0; i < nCoordinates; i ++ )
            {
                string coordinateAxis = "";
				// Trace: with a description, i = 0 makes nRowIndex 2 and the X row 1; without one,
				// nRowIndex becomes 1 and the X row is 0.
				nRowIndex ++;
				if ( 0 == i) 		{	coordinateAxis = "X";	}
				else if ( 1 == i) 	{	coordinateAxis = "Y";	}
				else if ( 2 == i) 	{	coordinateAxis = "Z";	}

				if ( bShowCoordinateName )
				{
					Label textBoxCoordName	= new Label();
					textBoxCoordName.Name 					= "label" + coordinateAxis;
					// Every row but the last gets a one-pixel bottom margin, which separates the
					// stacked rows.
					if ( i < nCoordinates -1 )
					{
						textBoxCoordName.Margin 				= new System.Windows.Thickness(0, 0, 1, 1 );
					}
					else
					{
						textBoxCoordName.Margin 				= new System.Windows.Thickness(0, 0, 1, 0 );
					}
					textBoxCoordName.VerticalContentAlignment 	= VerticalAlignment.Center;
					textBoxCoordName.Background					= System.Windows.SystemColors.WindowBrush;

					// Geographic systems show centred longitude and latitude labels; projected
					// ones show right-aligned X and Y labels with 5 pixels of padding.
					if ( bGeographic == true )
					{	
						textBoxCoordName.HorizontalContentAlignment = HorizontalAlignment.Center;	
						textBoxCoordName.Padding = new Thickness(0,0,0,0 );
					}
					else
					{	
						textBoxCoordName.HorizontalContentAlignment = HorizontalAlignment.Right;	
						textBoxCoordName.Padding = new Thickness(0,0,5,0 );
					}

					Grid.SetRow(textBoxCoordName, nRowIndex -1);
					Grid.SetColumn(textBoxCoordName, 0);

					if ( 0 == i) 		
					{	
						this.LabelX = textBoxCoordName;
						if ( bGeographic == true )
						{	
							textBoxCoordName.Content = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.LongitudeThreeLetters;
							textBoxCoordName.ToolTip = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.LongitudeThreeLettersTooltip;
						}
						else
						{
							textBoxCoordName.Content = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.CoordinateX;
							textBoxCoordName.ToolTip = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.CoordinateXTooltip;
						}
					}
					else if ( 1 == i ) 	
					{	
						this.LabelY = textBoxCoordName;
						if ( bGeographic == true )
						{	
							textBoxCoordName.Content = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.LatitudeThreeLetters;
							textBoxCoordName.ToolTip = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.LatitudeThreeLettersTooltip;
						}
						else
						{
							textBoxCoordName.Content = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.CoordinateY;
							textBoxCoordName.ToolTip = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.CoordinateYTooltip;
						}
					}
					else if ( 2 == i ) 	
					{	
						this.LabelZ = textBoxCoordName;
						textBoxCoordName.Content = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.CoordinateZ;
						textBoxCoordName.ToolTip = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.CoordinateZTooltip;
					}
					this.GridXYZ.Children.Add( textBoxCoordName );
				}


                TextBox textBoxCoordValue 					= new TextBox();
                textBoxCoordValue.Name 						= "textCsCoord" + coordinateAxis;
                textBoxCoordValue.VerticalContentAlignment 	= VerticalAlignment.Center;
                textBoxCoordValue.BorderThickness 			= new System.Windows.Thickness(0);
                textBoxCoordValue.Background 				= System.Windows.SystemColors.WindowBrush;
				// Non-geographic boxes force upper case, which covers MGRS text typed into the
				// single MGRS box.
				if ( bGeographic == false )
				{	textBoxCoordValue.CharacterCasing			= CharacterCasing.Upper;	}
				if ( i < nCoordinates -1 )
				{
					textBoxCoordValue.Margin 					= new System.Windows.Thickness(0, 0, 0, 1);
				}
				else
				{
					textBoxCoordValue.Margin 					= new System.Windows.Thickness(0, 0, 0, 0 );
				}

				if ( bShowCoordinateName )
				{	Grid.SetColumn(textBoxCoordValue, 1);	}
				else
				{	Grid.SetColumn(textBoxCoordValue, 0);	}
				Grid.SetRow(textBoxCoordValue, nRowIndex -1);

				if ( 0 == i) 		
				{	this.XControl = textBoxCoordValue;	}
				else if ( 1 == i ) 	
				{	this.YControl = textBoxCoordValue;	}
				else if ( 2 == i ) 	
				{	this.ZControl = textBoxCoordValue;	}
                this.GridXYZ.Children.Add( textBoxCoordValue );
            }
            return false;
        }

		//get from this.ParentWindow.ListAllSearchableCs and this.ParentWindow.DictCategoryNameToSearchableCs
		public void FilterCs( out List<SearchableCs> listSearchCsResult, out List<string> listSearchCategoriesResult, out Dictionary<string, List<SearchableCs>> dictCategoryNameToSearchableCs )
		{
            String sDisplayName = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.All;

			if (m_sCsSearchFilter.Equals("") == true)
			{
				listSearchCsResult = this.m_parentTrackerWindow.ListAllSearchableCs;
				listSearchCategoriesResult = this.m_parentTrackerWindow.ListAllSearchableCategories;
				dictCategoryNameToSearchableCs = this.m_parentTrackerWindow.DictCategoryNameToSearchableCs;
			}
			else
			{
				int index = 0;
				// The probe holds the filter in both Code and Description; which entries IndexOf
				// treats as matches depends on how SearchableCs defines equality.
				SearchableCs filterSearchableCs = new SearchableCs() { Code = m_sCsSearchFilter, Description = m_sCsSearchFilter };
				listSearchCsResult = new List<SearchableCs>();
				this.m_parentTrackerWindow.IsListCsBeingSearched = true;
				// Each match is collected and the search resumes one past it, so all matching
				// entries are gathered in list order.
				while ((index = this.m_parentTrackerWindow.ListAllSearchableCs.IndexOf(filterSearchableCs, index)) != -1)
				{
					SearchableCs searchableCs = this.m_parentTrackerWindow.ListAllSearchableCs.ElementAt<SearchableCs>(index);
					listSearchCsResult.Add(searchableCs);
					index++;
				}
				// The parent's search flag is raised only for the duration of the matching loop.
				this.m_parentTrackerWindow.IsListCsBeingSearched = false;

				//now update dictCategoryNameToSearchableCs
				HashSet<string> hashSetCategories = new HashSet<string>();
				dictCategoryNameToSearchableCs = new Dictionary<string, List<SearchableCs>>();
				foreach (SearchableCs searchableCs in listSearchCsResult)
				{
					List<string> listCategories = null;
					// A system listed under several categories is added to each of their lists; a
					// system with no category entry stays in the results but in no category.
					if (m_parentTrackerWindow.DictCsNameToCategories.TryGetValue(searchableCs.Code, out listCategories) == true)
					{
						foreach (string sCategory in listCategories)
						{
							hashSetCategories.Add(sCategory);
							List<SearchableCs> listSearchableCs = null;
							if (dictCategoryNameToSearchableCs.TryGetValue(sCategory, out listSearchableCs) == true)
							{
								listSearchableCs.Add(searchableCs);
							}
							else
							{
								listSearchableCs = new List<SearchableCs>();
								listSearchableCs.Add(searchableCs);
								dictCategoryNameToSearchableCs.Add(sCategory, listSearchableCs);
							}
						}
					}
				}
				// The HashSet removes duplicate category names; its enumeration order is not
				// defined, so the category list has no guaranteed order.
				listSearchCategoriesResult = hashSetCategories.ToList<string>();
			}
		}

		/// <summary>
		/// Rebuilds the grid and group state for a code. The three MGRS codes get one value box
		/// with no labels; any other code is looked up through the factory and gets two labelled
		/// boxes.
		/// </summary>
		private void BuildTrackerControls( string strCs )
		{
			if ( "MGRS" == strCs || "MGRS-AA" == strCs || "MGRS-AL" == strCs )
			{
				this.m_controlCsCode.Text = strCs; 
				// Puts the caret at the end of the text, with an empty selection, at the length of
				// the code as given.
				this.m_textboxSearchCs.Select( strCs.Length, 0 );

				this.EmptyGrid();
				this.BuildGridXYZ( 1, false, false );
				// The group type is set here as well as in the switch, so it is correct even when
				// there is no description control.
				m_groupCsType = ( "MGRS" == strCs ) ? TrackerGroupCsType.Mgrs : ( ( "MGRS-AA" == strCs ) ? TrackerGroupCsType.MgrsAA : TrackerGroupCsType.MgrsAL );
				if ( null != m_controlCsDescription )
				{
					switch ( strCs )
					{
						case "MGRS":
							m_groupCsType = TrackerGroupCsType.Mgrs;
							m_controlCsDescription.Text = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.MGRSDescription;
							break;
						case "MGRS-AA":
							m_groupCsType = TrackerGroupCsType.MgrsAA;
							m_controlCsDescription.Text = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.MGRSAADescription;
							break;
						case "MGRS-AL":
							m_groupCsType = TrackerGroupCsType.MgrsAL;
							m_controlCsDescription.Text = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.MGRSALDescription;
							break;
					}
				}

				// MGRS groups have no dictionary system or transforms; UpdateTransform later
				// builds m_mgrs.
				m_cs = null;
				m_transformDwgToTracker = null;
				m_transformTrackerToDwg = null;
				return;
			}

			try
			{
				// If CreateFromCode throws, the empty catch below leaves the group type as the
				// caller set it, and the grid keeps the controls it already had.
				this.m_cs = this.ParentWindow.Factory.CreateFromCode( strCs );
				// The box is rewritten with the system's own code as the factory returns it.
				this.m_controlCsCode.Text = this.m_cs.CsCode; 
				this.m_textboxSearchCs.Select( strCs.Length, 0 );
					
				this.m_groupCsType = TrackerGroupCsType.Dictionary;

				bool bGeographic = false;
				// The LL projection code marks a geographic system, which switches the labels to
				// longitude and latitude.
				if ( MgCoordinateSystemProjectionCode.LL == this.m_cs.GetProjectionCode() )
				{
					bGeographic = true;
				}

				this.EmptyGrid();
				this.BuildGridXYZ( 2, true, bGeographic );

				if ( null != m_controlCsDescription )
				{
					m_controlCsDescription.Text = this.m_cs.Description;
				}
				m_mgrs = null;
			}
			catch ( System.Exception )
			{				
			}
		}

		/// <summary>
		/// Central refresh after the code text changes: clears the group state, refilters when
		/// needed, rebuilds the controls, records the code in the recent queue, rebuilds the
		/// transform and then rebinds the list views. When the parameter is true and the code is
		/// known, the palette is resized to fit.
		/// </summary>
		public void UpdateContent( bool bResizeParentToContentIfSystemChanged )
        {
			List<SearchableCs> 								listSearchCsResult		 	= null;
			List<string>									listSearchCategoriesResult 	= null;
			Dictionary<string, List<SearchableCs>>			dictCategoryNameToSearchableCs = null;

			SearchableCs foundSearchableCs 					= null;
			string 			sSelectedTab = null;

			// The group starts as None, so any failure below leaves the Transform methods clearing
			// the coordinate boxes.
			m_cs 					= null;
			m_transformDwgToTracker = null;
			m_transformTrackerToDwg = null;

			if ( null != m_controlCsDescription )
			{
				m_controlCsDescription.Text = "";
			}
			m_mgrs 					= null;
			m_groupCsType 			= TrackerGroupCsType.None;

			try
			{
                string csCode = m_controlCsCode.Text; 
 
				// Refilters only for user typing or on the first call; for a code picked from a
				// list, the current results stay shown.
				if (( true == m_bCsTextChangedByUserTextInput ) || ( null == m_listSearchableCs ) )
				{
					// Forgetting the last-used list makes DropDownClosed read its selection from
					// the search list.
					m_listviewLastUsedSearchCs = null;
					sSelectedTab = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.All;

					FilterCs( out listSearchCsResult, out listSearchCategoriesResult, out dictCategoryNameToSearchableCs );
				}

				BuildTrackerControls( csCode );

				// Only codes found in the searchable dictionary count as chosen systems; any other
				// text still builds controls but is not added to the recent list.
				if ( this.m_parentTrackerWindow.DictCsNameToSearchableCs.TryGetValue( csCode, out foundSearchableCs ) == true )
				{ 
					if ( true == m_bCsTextChangedByUserTextInput )
					{
						this.CsCodeControl.IsDropDownOpen = false; 
					}

					// The recent queue holds at most four distinct systems. Trace: with A, B, C, D
					// queued, adding E makes the count 5, so A is dequeued.
					if ( false == this.m_parentTrackerWindow.QueueRecentCs.Contains( foundSearchableCs ) )
					{
						this.m_parentTrackerWindow.QueueRecentCs.Enqueue( foundSearchableCs );
						if ( this.m_parentTrackerWindow.QueueRecentCs.Count > 4 )
						{
							this.m_parentTrackerWindow.QueueRecentCs.Dequeue();
						}
					}

					if ( true == bResizeParentToContentIfSystemChanged )
					{
						this.m_parentTrackerWindow.ResizePaletteToContent();
					}
				}

                this.UpdateTransform();
			}
			catch ( MgException )
			{
				m_cs 					= null;
				m_transformDwgToTracker = null;
				m_transformTrackerToDwg = null;

				if ( null != m_controlCsDescription )
				{
					m_controlCsDescription.Text = "";
				}
				m_groupCsType 			= TrackerGroupCsType.None;
			}
			catch ( System.Exception )
			{
				m_cs 					= null;
				m_transformDwgToTracker = null;
				m_transformTrackerToDwg = null;

				if ( null != m_controlCsDescription )
				{
					m_controlCsDescription.Text = "";
				}
				m_groupCsType 			= TrackerGroupCsType.None;
			}

			// Rebinding to a new list copy makes the recent view show the queue's current
			// contents.
			m_listviewRecentCs.ItemsSource = m_parentTrackerWindow.QueueRecentCs.ToList<SearchableCs>();

			if ( ( true == m_bCsTextChangedByUserTextInput ) || ( null == m_listSearchableCs ) )
			{
				m_listSearchableCs 					= listSearchCsResult;
				m_listSearchableCategories			= listSearchCategoriesResult;
				m_dictCategoryNameToSearchableCs	= dictCategoryNameToSearchableCs;

				this.UpdateSearchResultCount();

				// Refresh and UpdateLayout make the rows exist before the selection and scrolling
				// below.
				this.m_listviewSearchCs.ItemsSource = m_listSearchableCs;
				this.m_listviewSearchCs.Items.Refresh();
				this.m_listviewSearchCs.UpdateLayout();

				this.m_listviewSearchCategories.ItemsSource = m_listSearchableCategories;
			}

			// Selects the chosen system, or clears the selection when the code is unknown.
			m_listviewSearchCs.SelectedItem = foundSearchableCs;

			if ( null != foundSearchableCs )
			{				
				m_listviewSearchCs.ScrollIntoView( foundSearchableCs );
			}
			else if ( this.m_listviewSearchCs.Items.Count > 0 )
			{
				SearchableCs firstSearchableCs = this.m_listviewSearchCs.Items.GetItemAt( 0 ) as SearchableCs;
				if ( null != firstSearchableCs )
				{				
					this.m_listviewSearchCs.ScrollIntoView( firstSearchableCs );
				}
			}

			if ( null != sSelectedTab)
			{
				this.m_listviewSearchCategories.SelectedItem = sSelectedTab;
			}

			// Sets the flag back, so the next text change counts as user input again.
			m_bCsTextChangedByUserTextInput = true;
        }
        
		/// <summary>
		/// Writes the result label as the suggestions text followed by the count, the singular or
		/// plural word, and the total. Trace: 3 results out of 5000 give the plural form with 3 and
		/// 5000; 0 or 1 result gives the singular form.
		/// </summary>
		public void UpdateSearchResultCount()
		{
			string sStringResultCs = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.System;

			int nResultCount = m_listSearchableCs.Count;
			if ( null != m_listSearchableCs && m_listSearchableCs.Count > 1 )
			{
				sStringResultCs = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.Systems;
			}

			this.m_labelResults.Content =
				Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.Suggestions + 
				" ("	+
				nResultCount.ToString() + " " +
				sStringResultCs + " " + 
				Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.OutOf + " " + 
				m_parentTrackerWindow.ListAllSearchableCs.Count.ToString() +		
				")";
		}

        /// <summary>
        /// Writes the drawing point into the value boxes in the group's system. Paper space, a
        /// drawing without a system, a missing converter or any exception leaves the boxes empty.
        /// </summary>
        public void TransformDwgToTracker( Point3d ptDwg )
        {
			try
			{
				short 			nTileMode	= (short)Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("TILEMODE");
				short 			nCvport		= (short)Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("CVPORT");
				// TILEMODE 0 with CVPORT 1 means the paper space viewport of a layout is active,
				// where drawing points are not map coordinates.
				bool bPaperSpace = (0 == nTileMode && 1 == nCvport);

				if (	bPaperSpace == true || 
						null == this.ParentWindow.CsInDwg )
				{
					if ( null != this.m_controlX )
					{
						m_controlX.Clear();
					}
					if ( null != this.m_controlY )
					{
						m_controlY.Clear();
					}
                    return;
				}

				if ( TrackerGroupCsType.Mgrs == m_groupCsType || TrackerGroupCsType.MgrsAA == m_groupCsType || TrackerGroupCsType.MgrsAL == m_groupCsType )
				{
					if ( null != m_mgrs &&  null != this.ParentWindow.CsInDwg )
					{
						// The precision level's numeric value is passed as the MGRS precision.
						int nPrecision 		= (int)m_parentTrackerWindow.Options.MrgsPrecisionLevel;
						// Drawing coordinates go to longitude and latitude first, because the MGRS
						// converter only works from lon/lat.
						MgCoordinate 	ptLonLat 	= this.ParentWindow.CsInDwg.ConvertToLonLat( ptDwg.X, ptDwg.Y );
						string 			sMgrsResult = m_mgrs.ConvertFromLonLat ( ptLonLat.X, ptLonLat.Y, nPrecision );					
						
						int nNumberOfCs = 0;
						// Without the grid zone and square ID, only the numeric part is kept:
						// twice the precision, for easting and northing. Trace: precision 3 keeps
						// the last 6 characters. Outside 1 to 5 the count stays 0.
						if ( m_parentTrackerWindow.Options.IncludeMgrsGridAndSquareID == false && nPrecision > 0 && nPrecision < 6)
						{
							nNumberOfCs = 2*nPrecision;
						}

						if ( m_parentTrackerWindow.Options.MrgsPrecisionLevel == enumMrgsPrecisionLevel.Precision6x8Degrees )
						{
							// At the 6x8-degree level the last two characters are dropped.
							sMgrsResult = sMgrsResult.Substring( 0, sMgrsResult.Length -2 );
						}

						if ( m_parentTrackerWindow.Options.IncludeMgrsGridAndSquareID == false )
						{
							sMgrsResult = sMgrsResult.Substring( sMgrsResult.Length - nNumberOfCs, nNumberOfCs );
						}

						if ( TrackerGroupCsType.Mgrs == m_groupCsType )
						{
							// Plain MGRS shows which lettering scheme the drawing's system gave,
							// so the reader can tell AA from AL.
							string sMgrsLabelScehme = ( (0 == this.GetMgrsLetteringScheme() ) ? " (AA)" : " (AL)" );
							sMgrsResult += sMgrsLabelScehme;
						}
						if ( null != m_controlX )
						{
							m_controlX.Text = sMgrsResult;
						}
                        return;
					}
				}
				if ( TrackerGroupCsType.Dictionary == m_groupCsType )
				{
					if ( null != m_transformDwgToTracker )
					{
						// Only X and Y go through the transform; the Z of the drawing point is not
						// used.
						MgCoordinate ptCs = m_transformDwgToTracker.Transform( ptDwg.X, ptDwg.Y );
						string sX, sY;
						bool bFormatDMS = false;
						// DMS text is used only for geographic systems with the DMS option on;
						// everything else is written as distances.
						if ( MgCoordinateSystemProjectionCode.LL == m_cs.GetProjectionCode() && m_parentTrackerWindow.Options.FormatLonLatAsDMS == true )
						{
							bFormatDMS = true;
						}
						CoordinatesToStrings( ptCs.X, ptCs.Y, out sX, out sY, bFormatDMS );

						if ( null != m_controlX )
						{
							m_controlX.Text = sX;
						}
						if ( null != m_controlY )
						{
							m_controlY.Text = sY;
						}
                        return;
					}
				}

				if ( null != m_controlX )
				{
					m_controlX.Clear();
				}
				if ( null != m_controlY )
				{
					m_controlY.Clear();
				}
            }
            catch ( MapException  map )
            {			
                // Map errors also print their error code on the command line before the boxes are
                // cleared.
                Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("\nErrorCode = " + map.ErrorCode.ToString() + "\n" );
				if ( null != m_controlX )
				{
					m_controlX.Clear();
				}
				if ( null != m_controlY )
				{
					m_controlY.Clear();
				}
            }
            catch ( MgException )
            {
				if ( null != m_controlX )
				{
					m_controlX.Clear();
				}
				if ( null != m_controlY )
				{
					m_controlY.Clear();
				}			
            }
            catch ( System.Exception )
            {
				if ( null != m_controlX )
				{
					m_controlX.Clear();
				}
				if ( null != m_controlY )
				{
					m_controlY.Clear();
				}			
            }
        }

        /// <summary>
        /// Turns the typed value back into a drawing point and sends it to the command line, so it
        /// answers the current point prompt. Afterwards focus returns to the first box with its
        /// text selected, ready for the next entry.
        /// </summary>
        public void TransformTrackerToDwg()
        {
			try
			{
				MgCoordinate	mgDwgPoint	= null;
				// Set only when a drawing point was computed; no command is sent otherwise.
				bool bEnterPressed = false;

				if ( TrackerGroupCsType.Mgrs == m_groupCsType || TrackerGroupCsType.MgrsAA == m_groupCsType || TrackerGroupCsType.MgrsAL == m_groupCsType )
				{
					if ( null != m_mgrs && null != this.ParentWindow.CsInDwg && null != m_controlX )
					{
						string sText 	= m_controlX.Text;
						//remove AA or AL
						if ( TrackerGroupCsType.Mgrs == m_groupCsType )
						{
							// Removes the " (AA)" or " (AL)" suffix that TransformDwgToTracker
							// appends, case-insensitively. Trace: "ABC (AL)" becomes "ABC". A
							// suffix at index 0 is not removed, because the check is greater than
							// zero.
							int  nIndex = sText.IndexOf( " (AA)", StringComparison.InvariantCultureIgnoreCase);
							if ( nIndex < 0 )
							{
								nIndex = sText.IndexOf( " (AL)", StringComparison.InvariantCultureIgnoreCase);
							}
							if ( nIndex > 0 )
							{
								sText = sText.Substring( 0, nIndex );
							}
						}

						MgCoordinate 	ptLonLat	= m_mgrs.ConvertToLonLat( sText, this.ParentWindow.Options.DigitizationPosition );
						// The MGRS text goes to lon/lat, then into the drawing's system.
						mgDwgPoint 					= this.ParentWindow.CsInDwg.ConvertFromLonLat( ptLonLat );
						bEnterPressed				= true;						
					}
				}				

				if ( TrackerGroupCsType.Dictionary == m_groupCsType )
				{
					if ( null != m_transformTrackerToDwg )
					{
						string 			sX = "", sY = "";
						if ( null != m_controlX )
						{
							sX = m_controlX.Text;
						}
						if ( null != m_controlY )
						{
							sY = m_controlY.Text;
						}
						double 			dX, dY;
						// Parsing decides whether a point is sent; text that cannot be parsed
						// sends nothing.
						bEnterPressed 	= StringsToCoordinates( sX, sY, out dX, out dY );

						if ( bEnterPressed == true )
						{
							mgDwgPoint	= m_transformTrackerToDwg.Transform( dX, dY );                   
						}
					}
				}

				if ( true == bEnterPressed )
				{						
					// The point is sent as "x,y " to the command line. The trailing space acts as
					// Enter and answers the current point prompt. ToString uses the invariant
					// culture, so the decimal separator is always a period.
					string sCommand = mgDwgPoint.X.ToString( System.Globalization.CultureInfo.InvariantCulture ) + "," + mgDwgPoint.Y.ToString( System.Globalization.CultureInfo.InvariantCulture ) + " ";
					// The arguments activate the document, do not wrap up an inactive document,
					// and echo the command.
					Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.SendStringToExecute( sCommand, true, false, true );
				}

				if ( null != m_controlX )
				{
					this.m_controlX.Focus();
					this.m_controlX.SelectAll();
				}
			}
            catch ( MapException  map )
            {			
                Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("\nErrorCode = " + map.ErrorCode.ToString() + "\n" );
				if ( null != m_controlX )
				{
					this.m_controlX.Focus();
					this.m_controlX.SelectAll();
				}
            }
			catch ( MgException )
			{
				if ( null != m_controlX )
				{
					this.m_controlX.Focus();
					this.m_controlX.SelectAll();
				}
			}
			catch ( System.Exception )
			{
				if ( null != m_controlX )
				{
					this.m_controlX.Focus();
					this.m_controlX.SelectAll();
				}
			}
        }

		public Expander CsTrackerGroup
		{
		  get { return m_csTrackerGroup;	}
		  set { m_csTrackerGroup	= value;	}
		}

        public CsComboBox CsCodeControl
        {
          get { return m_controlCsCode;	}
          set { m_controlCsCode	= value;	}
        }

		public ListView ListviewRecentCs
		{
		  get { return m_listviewRecentCs;	}
		  set { m_listviewRecentCs	= value;	}
		}

        public ListView ListviewSearchCs
        {
          get { return m_listviewSearchCs;	}
          set { m_listviewSearchCs	= value;	}
        }

		public ListView ListviewSearchCategories
		{
		  get { return m_listviewSearchCategories;	}
		  set { m_listviewSearchCategories	= value;	}
		}
				
		public Label LabelResults
		{
		  get { return m_labelResults;	}
		  set { m_labelResults	= value;	}
		}

        public TextBox TextboxSearchCs
        {
          get { return m_textboxSearchCs;    }
          set { m_textboxSearchCs    = value;    }
        }

		public TextBlock CsDescriptionControl
		{
		  get { return m_controlCsDescription;	}
		  set { m_controlCsDescription	= value;	}
		}

        public Border BorderCsDescription
        {
            get { return m_borderCsDescription; }
            set { m_borderCsDescription = value; }
        }

		public Label LabelX
		{
		  get { return m_labelX;    }
		  set { m_labelX    = value;    }
		}

		public Label LabelY
		{
		  get { return m_labelY;    }
		  set { m_labelY    = value;    }
		}

		public Label LabelZ
		{
		  get { return m_labelZ;    }
		  set { m_labelZ    = value;    }
		}

		public TextBox XControl
		{
		  get { return m_controlX;    }
		  set { m_controlX    = value;    }
		}

		public TextBox YControl
		{
		  get { return m_controlY;    }
		  set { m_controlY    = value;    }
		}

		public TextBox ZControl
		{
		  get { return m_controlZ;    }
		  set { m_controlZ    = value;    }
		}

		public Button DigitizeButton
		{
		  get { return m_btnDigitize;    }
		  set { m_btnDigitize    = value;    }
		}

		public Button OptionsButton
		{
		  get { return m_btnOptions;    }
		  set { m_btnOptions    = value;    }
		}

		public Button AddTrackerGroupButton
		{
			get { return m_btnAddTrackerGroup;		}
			set { m_btnAddTrackerGroup    = value;  }
		}

		public Button RemoveTrackerGroup
		{
		  get { return m_btnRemoveTrackerGroup;		}
		  set { m_btnRemoveTrackerGroup    = value;  }
		}

        public Grid GridXYZ
        {
            get { return m_gridXYZ; }
            set { m_gridXYZ = value; }
        }

		public TrackerWindow ParentWindow
		{
			get { return m_parentTrackerWindow;		}
		}

		public SearchHighlightTextInUIElement HighlightSearchedText
		{
			get		{ return m_searchHighlightTextInUIElement;	}
			set		{ m_searchHighlightTextInUIElement	= value;	}
		}

        /// <summary>
        /// Parses the two box texts into coordinates in m_cs units and returns false on any
        /// failure, with both outputs set to 0. Geographic systems with the DMS option use
        /// AutoCAD's angle parser; all others use Double.Parse, which follows the current culture.
        /// </summary>
        private bool StringsToCoordinates( string sX, string sY, out double dX, out double dY )
        {
            if ( null == m_cs )
            {
                dX		= 0;
                dY		= 0;
                return false;
            }

            try
            {
				if ( MgCoordinateSystemProjectionCode.LL == m_cs.GetProjectionCode() && m_parentTrackerWindow.Options.FormatLonLatAsDMS == true )
				{
					dX = 0.0;
					dY = 0.0;

					// ANGBASE and ANGDIR are saved and set to 0, so the parsed angle is not
					// rotated or reversed by the drawing's angle settings.
					double 	dANGBASE	= (double)Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("ANGBASE");
					short 	nANGDIR		= (short)Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("ANGDIR");

					Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("ANGBASE", 0.0);
					Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("ANGDIR", (short)0);

					try
					{
						// StringToAngle returns radians, which are converted to degrees.
						dX = kdDegreesPerRadian * Autodesk.AutoCAD.Runtime.Converter.StringToAngle( sX, AngularUnitFormat.DegreesMinutesSeconds );
						dY = kdDegreesPerRadian * Autodesk.AutoCAD.Runtime.Converter.StringToAngle( sY, AngularUnitFormat.DegreesMinutesSeconds );
					}
					finally
					{
						// The restore runs on every path. If StringToAngle throws, the outer
						// catch then returns false.
						Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("ANGBASE", dANGBASE );
						Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("ANGDIR", nANGDIR );
					}

					// Brings longitude into -180..180. Trace: a parsed 270 becomes -90.
					if (dX < -180)
					{	dX = dX + 360;	}
					if (dX > 180)
					{	dX = dX - 360;	}
					if (dY < -90)
					{	dY = dY + 360;	}	//90 dec deg N, 90 dec deg S is valid
					// Latitude above 90 is shifted by a full turn. Trace: a parsed 350 becomes
					// -10; exactly 90 or -90 is kept.
					if (dY > 90)
					{	dY = dY - 360;	}	//90 dec deg N, 90 dec deg S is valid
				}
				else
				{
					try
					{
                        dX = Double.Parse(sX);
                        dY = Double.Parse(sY);
                    }
					catch ( System.Exception )
					{
                        dX = 0.0;
                        dY = 0.0;
                        return false;
                    }
				}
            }
            catch ( MgException )
            {
				dX = 0;
				dY = 0;
				return false;
            }
            catch ( System.Exception	)
            {
				dX = 0;
				dY = 0;
				return false;
            }
            return true;
        }

        /// <summary>
        /// Formats a point for display: DMS angles for geographic systems with the option on,
        /// otherwise distances in the current unit format.
        /// </summary>
        private void CoordinatesToStrings( double dX, double dY, out string sX, out string sY, bool bFormatDMS )
        {
            sX = "";
			sY = "";

			if ( bFormatDMS == true )
			{
				string sMinus1 = "";
				string sMinus2 = "";

				// The sign is taken off and prefixed by hand, and the angle passed as an absolute
				// value. Trace: -73.5 gives "-" plus the DMS text of 73.5 degrees.
				if ( dX < 0.0 )
				{	sMinus1 = "-";	}
				if ( dY < 0.0 )
				{	sMinus2 = "-";	}

				// With the flag false, the constant 6 is used.
				int				nAngularPrecision	= (m_bUseQuadatorAngularPrecision == true) ? - 1 : knAngularPrecision;
				double 			dANGBASE			= (double)Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("ANGBASE");
				short 			nANGDIR				= (short)Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("ANGDIR");

				// As in StringsToCoordinates, the angle settings are zeroed so the text is not
				// offset by the drawing's base angle or direction, then restored below.
				Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("ANGBASE", 0.0);
				Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("ANGDIR", (short)0);

				sX = 	sMinus1 + 
						Autodesk.AutoCAD.Runtime.Converter.AngleToString( System.Math.Abs( dX /kdDegreesPerRadian ), AngularUnitFormat.DegreesMinutesSeconds,  nAngularPrecision );
				sY =	sMinus2 + 
						Autodesk.AutoCAD.Runtime.Converter.AngleToString( System.Math.Abs( dY /kdDegreesPerRadian ), AngularUnitFormat.DegreesMinutesSeconds,  nAngularPrecision );

				Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("ANGBASE", dANGBASE );
				Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("ANGDIR", nANGDIR );
			}
			else
			{
				int nLinearPrecision = (m_bUseQuadatorLinearPrecision == true) ? - 1 : knLinearPrecision;	

				sX =	Autodesk.AutoCAD.Runtime.Converter.DistanceToString( dX, DistanceUnitFormat.Current, nLinearPrecision );
				sY =	Autodesk.AutoCAD.Runtime.Converter.DistanceToString( dY, DistanceUnitFormat.Current, nLinearPrecision );
			}
        }






        #region *** EventHandlers ***




		/// <summary>
		/// Refreshes the recent list from the queue each time the drop-down opens.
		/// </summary>
		public void CsCodeControl_DropDownOpened( object sender, EventArgs e )
		{
			if ( m_listviewRecentCs != null && m_parentTrackerWindow != null && m_parentTrackerWindow.QueueRecentCs != null)
			{
				m_listviewRecentCs.ItemsSource = m_parentTrackerWindow.QueueRecentCs.ToList<SearchableCs>();
			}
		}

		/// <summary>
		/// Applies the choice when the drop-down closes. A selection from the last used list, or
		/// else the search list, becomes the new code. Without one, text that is not a known code
		/// is replaced by the newest recent system, or "LL84" when the queue is empty. A known code
		/// with no selection returns without an update.
		/// </summary>
		public void CsCodeControl_DropDownClosed( object sender, EventArgs e )
		{
			SearchableCs selectedSearchableCs = null;
			if ( m_listviewLastUsedSearchCs != null )
			{
				selectedSearchableCs = (SearchableCs)m_listviewLastUsedSearchCs.SelectedItem;
			}
			else
			{
				selectedSearchableCs = (SearchableCs)ListviewSearchCs.SelectedItem;
			}

			if ( null != selectedSearchableCs )
			{
				// Clearing the flag makes the UpdateContent below keep the current search results
				// instead of refiltering.
				m_bCsTextChangedByUserTextInput = false;
				CsCodeControl.Text = selectedSearchableCs.Code;
			}
			else
			{
				SearchableCs foundSearchableCs = null;

				if ( m_parentTrackerWindow.DictCsNameToSearchableCs.TryGetValue( CsCodeControl.Text, out foundSearchableCs ) == false )
				{
					if ( m_parentTrackerWindow.QueueRecentCs.Count > 0 )
					{
						// Last() is the most recently added system, since the queue enqueues at
						// its end.
						CsCodeControl.Text = m_parentTrackerWindow.QueueRecentCs.Last().Code;
					}
					else
					{
						CsCodeControl.Text = "LL84";
					}
				}
				else
				{
					return;
				}
			}

			UpdateContent(true);
		}


		/// <summary>
		/// Redraws the search highlights for the current filter. The highlight layer is clipped to
		/// the visible presenter size first, so rectangles for scrolled-off text are not drawn
		/// outside the list.
		/// </summary>
		void SearchAndHighlight()
		{
			if ( null != m_searchHighlightTextInUIElement )
			{
				ScrollContentPresenter uiElementToSearch = m_searchHighlightTextInUIElement.UISearchedElement as ScrollContentPresenter;
				Rect rectContainer = new Rect( 0, 0, uiElementToSearch.ActualWidth, uiElementToSearch.ActualHeight );
				m_itemsControlHighlightRectangles.Clip = new RectangleGeometry( rectContainer );

				this.m_searchHighlightTextInUIElement.SearchAndHighlight( this.m_sCsSearchFilter );

				ListviewSearchCs.UpdateLayout();
			}
		}

        /// <summary>
        /// Acts only while the flag is true, so text written by DropDownClosed does not start a new
        /// search.
        /// </summary>
        public void TextboxSearchCs_TextChanged(object sender, System.Windows.Controls.TextChangedEventArgs e)
        {
            TextBox textBox = (TextBox)sender;

			if (m_bCsTextChangedByUserTextInput == true)
			{
				// Opening the drop-down can change the text selection, so the caret position is
				// saved first and restored with an empty selection.
				int nSelectionStart 	= m_textboxSearchCs.SelectionStart;
				m_sCsSearchFilter       = m_textboxSearchCs.Text;

				CsCodeControl.IsDropDownOpen = true;
				m_textboxSearchCs.Select( nSelectionStart, 0 );

				UpdateContent( true );

				SearchAndHighlight();
			}
        }


		/// <summary>
		/// Depth-first search of the visual tree for an element of exactly the given type
		/// (subclasses do not match). ApplyTemplate is called first so templated children exist to
		/// walk.
		/// </summary>
		static Visual GetDescendantByType(Visual element, Type type)
		{
			if (element == null)
			{	return null; 	}
			if (element.GetType() == type)
			{	return element; }
			Visual foundElement = null;
			if (element is FrameworkElement)
			{
				(element as FrameworkElement).ApplyTemplate();
			}
			for (int i = 0; i < VisualTreeHelper.GetChildrenCount(element); i++)
			{
				Visual visual = VisualTreeHelper.GetChild(element, i) as Visual;
				foundElement = GetDescendantByType(visual, type);
				if (foundElement != null)
				{	break;	}
			}
			return foundElement;
		}



		/// <summary>
		/// With no category selected, selects and shows the "All" category.
		/// </summary>
		public void ListviewSearchCategories_Loaded( object sender, RoutedEventArgs e )
		{
			string selectedSearchableCategory = m_listviewSearchCategories.SelectedItem as string;
			if ( null == selectedSearchableCategory )
			{	
				selectedSearchableCategory = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.All;
				m_listviewSearchCategories.SelectedItem = selectedSearchableCategory;
			}
			m_listviewSearchCategories.ScrollIntoView( selectedSearchableCategory );
		}


		/// <summary>
		/// Locates the scroll viewer, its content presenter and the highlight items control by
		/// their template names, and builds the highlighter over the presenter. It then subscribes
		/// to scrolling and column width changes so the highlights follow the visible text.
		/// </summary>
		public void ListviewSearchCs_Loaded( object sender, RoutedEventArgs e )
		{
			SearchableCs selectedSearchableCs = m_listviewSearchCs.SelectedItem as SearchableCs;
			if ( null != selectedSearchableCs )
			{
				m_listviewSearchCs.ScrollIntoView( selectedSearchableCs );
			}


			ScrollViewer scroll = ListviewSearchCs.Template.FindName("scrollViewer", ListviewSearchCs) as ScrollViewer;

			if ( null != scroll )
			{
				ScrollContentPresenter toSearch = scroll.Template.FindName("PART_ScrollContentPresenter", scroll) as ScrollContentPresenter;
				if ( null != toSearch )
				{
					m_itemsControlHighlightRectangles = scroll.Template.FindName( "itemsControlHighlightRectangles", scroll ) as ItemsControl;
					if ( null != m_itemsControlHighlightRectangles )
					{						
						this.HighlightSearchedText = new SearchHighlightTextInUIElement( toSearch );
						// The items control draws the highlighter's rectangles, so later searches
						// only need to update that collection.
						m_itemsControlHighlightRectangles.ItemsSource = m_searchHighlightTextInUIElement.HighlightRectangles;
					}
				}
			}

			scroll.ScrollChanged += new ScrollChangedEventHandler(scrollViewer_ScrollChanged);

			GridView gridView = ListviewSearchCs.View as GridView;
			foreach ( System.ComponentModel.INotifyPropertyChanged gridColumn in gridView.Columns )
			{
				gridColumn.PropertyChanged += new System.ComponentModel.PropertyChangedEventHandler(ListviewSearchCsColumn_PropertyChanged);
			}

			SearchAndHighlight();
		}

		/// <summary>
		/// Undoes the subscriptions made on load. Removing with a new delegate works because
		/// delegates compare equal by target and method.
		/// </summary>
		public void ListviewSearchCs_Unloaded( object sender, RoutedEventArgs e )
		{
            ScrollViewer scroll = ListviewSearchCs.Template.FindName("scrollViewer", ListviewSearchCs) as ScrollViewer;
            if (null != scroll)
            {
                scroll.ScrollChanged -= new ScrollChangedEventHandler(scrollViewer_ScrollChanged);
            }

			GridView gridView = ListviewSearchCs.View as GridView;
			foreach ( System.ComponentModel.INotifyPropertyChanged gridColumn in gridView.Columns )
			{
				gridColumn.PropertyChanged -= new System.ComponentModel.PropertyChangedEventHandler(ListviewSearchCsColumn_PropertyChanged);
			}
		}

		/// <summary>
		/// Shows the results of the chosen category. The list becomes the map's own list for that
		/// category; a category missing from the map leaves the view unchanged.
		/// </summary>
		public void ListviewSearchCategories_SelectionChanged( object sender, SelectionChangedEventArgs e )
		{
			ListView listViewCategories = (ListView) sender;
			if ( null != ListviewSearchCategories.SelectedItem )
			{
				string sCategory = (string)ListviewSearchCategories.SelectedItem;

				//Bind Vectors of Searchable Cs
				List<SearchableCs> vectorCs = null;
				if ( this.m_dictCategoryNameToSearchableCs.TryGetValue( sCategory, out vectorCs ) == true )
				{
					m_listSearchableCs = vectorCs;
					ListviewSearchCs.ItemsSource = m_listSearchableCs;
					this.m_listviewSearchCs.Items.Refresh();
					this.m_listviewSearchCs.UpdateLayout();
					this.UpdateSearchResultCount();

					SearchAndHighlight();
				}
			}
		}

		/// <summary>
		/// Records this list as the last one with a selection; DropDownClosed reads its selected
		/// item.
		/// </summary>
		public void ListviewSearchCs_SelectionChanged( object sender, SelectionChangedEventArgs e )
		{
			ListView listViewResults = (ListView) sender;
			m_listviewLastUsedSearchCs = listViewResults;
		}

		/// <summary>
		/// A double-click on an item closes the drop-down, which fires DropDownClosed and applies
		/// the selection.
		/// </summary>
		public void ListviewSearchCs_MouseDoubleClick( object sender, MouseButtonEventArgs e )
		{
			ListView listView = (ListView) sender;
			SearchableCs selectedSearchableCs = (SearchableCs)listView.SelectedItem;
			if ( null != selectedSearchableCs )
			{
				CsCodeControl.IsDropDownOpen = false;
			}
        }

		/// <summary>
		/// As with the search list, the recent list becomes the source DropDownClosed reads.
		/// </summary>
		public void ListviewRecentCs_SelectionChanged( object sender, SelectionChangedEventArgs e )
		{
			ListView listViewRecentResults = (ListView) sender;
			m_listviewLastUsedSearchCs = listViewRecentResults;
		}

		public void ListviewRecentCs_MouseDoubleClick( object sender, MouseButtonEventArgs e )
		{
			ListView listView = (ListView) sender;
			SearchableCs selectedSearchableCs = (SearchableCs)listView.SelectedItem;
			if ( null != selectedSearchableCs )
			{
				CsCodeControl.IsDropDownOpen = false;
			}
		}

		/// <summary>
		/// Column width changes move the text, so the highlights are recomputed.
		/// </summary>
		public void ListviewSearchCsColumn_PropertyChanged( object sender, System.ComponentModel.PropertyChangedEventArgs e )
		{
			if (e.PropertyName == "ActualWidth")
			{
				GridViewColumn column = (GridViewColumn)sender;
				SearchAndHighlight();
			}
		}

		/// <summary>
		/// Scrolling moves the visible rows, so the highlights are recomputed for the new view.
		/// </summary>
		public void scrollViewer_ScrollChanged( object sender, ScrollChangedEventArgs e )
		{
			SearchAndHighlight();
		}

        #endregion For XAML's Events
    }
}
