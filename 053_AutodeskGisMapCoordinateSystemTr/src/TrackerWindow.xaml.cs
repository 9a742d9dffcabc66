/*
 * Hosts a palette of one or more tracker groups, each an Expander with a coordinate system picker
 * and the cursor position converted into that system. When the window loads, it caches the
 * catalog's coordinate systems and categories into lists and dictionaries that the groups' search
 * UI reads through the public properties. It then restores recent picks and recreates the saved
 * number of groups by cloning the last expander. Each expander's Loaded event wires its template
 * parts into a TrackerControlsGroup, which is stored in m_listCsTrackerGroup at the same index the
 * expander has in stackAllCsTrackers. Host events for cursor points, document activation, project
 * open and coordinate system change feed the drawing's coordinate system and each computed cursor
 * point to every group.
 */
using System;
using Exception = System.Exception;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;
using System.IO;
using System.Xml;
using System.Windows.Media;

using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using Autodesk.AutoCAD.DatabaseServices;
using Colors = System.Windows.Media.Colors;

using OSGeo.MapGuide;
using DB_SPATIAL = Autodesk.AutoCAD.DatabaseServices;

using Property = Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource;

namespace Autodesk.Gis.Map.CoordinateSystem.Tracker
{
    public partial class TrackerWindow : System.Windows.Controls.UserControl
    {
        /// <summary>
        /// Host palette. ResizePaletteToContent reads its Dock and Size and sets its Size; the
        /// document destroy and activate handlers toggle its Visible.
        /// </summary>
        private Autodesk.AutoCAD.Windows.PaletteSet m_palette = null;
        /// <summary>
        /// Created on first use by the Factory getter and reused after that.
        /// </summary>
        private MgCoordinateSystemFactory m_factory = null;
        /// <summary>
        /// Coordinate system of the active project's drawing. It is null when
        /// UpdateAllTrackerCsTransform cannot create one from the projection code.
        /// </summary>
        private MgCoordinateSystem m_csInDwg = null;
        /// <summary>
        /// One entry per tracker expander, kept in the same order as stackAllCsTrackers.Children.
        /// InitializeCsTrackerGroup inserts entries and btnRemoveTrackerGroup_Click removes them.
        /// </summary>
        private List<TrackerControlsGroup> m_listCsTrackerGroup = new
            List<TrackerControlsGroup>();
        /// <summary>
        /// Expander being cloned. CloneGroup sets it, and the next non-first-load
        /// csTrackerGroup_Loaded reads and clears it so the new group copies the source's
        /// coordinate system text.
        /// </summary>
        private Expander m_clonedExpanderSource = null;
        private TrackerOptions m_options = null;
        /// <summary>
        /// Stays true until the expander that is last in the stack panel has loaded. While it is
        /// true, each loading expander takes its coordinate system from the saved options by its
        /// index.
        /// </summary>
        private bool m_listCsTrackersFirstLoad = true;
        /// <summary>
        /// Read and written only through IsListCsBeingSearched in this class.
        /// </summary>
        private bool m_bIsListCsBeingSearched = false;
        /// <summary>
        /// Every catalog coordinate system plus the three MGRS entries, filled once by CacheAllCs.
        /// The same list instance also serves as the All category's member list.
        /// </summary>
        private List<SearchableCs> m_listAllSearchableCs = new List<SearchableCs>();
        /// <summary>
        /// Category names in display order: the All name, Lat Longs, Arbitrary X-Y Coordinate
        /// Systems, then the remaining catalog categories and the Reference Systems name, sorted
        /// together.
        /// </summary>
        private List<string> m_listAllSearchableCategories = new List<string>();
        /// <summary>
        /// Maps each category name to its member entries. The All key maps to m_listAllSearchableCs
        /// itself, not to a copy.
        /// </summary>
        private Dictionary<string, List<SearchableCs>> m_dictCategoryNameToSearchableCs =
            new Dictionary<string, List<SearchableCs>>();
        /// <summary>
        /// Maps a coordinate system code to its single entry. Dictionary.Add throws on a repeated
        /// code, and the catch in CacheAllCs then ends caching at that point.
        /// </summary>
        private Dictionary<string, SearchableCs> m_dictCsNameToSearchableCs =
            new Dictionary<string, SearchableCs>();
        /// <summary>
        /// Maps a code to the names of the categories that contain it. Codes known to the catalog
        /// start with the All name.
        /// </summary>
        private Dictionary<string, List<string>> m_dictCsNameToCategories =
            new Dictionary<string, List<string>>();
        /// <summary>
        /// Entries shown in each picker's recent list. CacheAllCs seeds it with LL84 and MGRS, and
        /// TrackerWindow_Loaded replaces those when saved recent searches exist.
        /// </summary>
        private Queue<SearchableCs> m_queueRecentCs =
            new Queue<SearchableCs>();
        /// <summary>
        /// Set when a document is destroyed while the palette is visible, so the next document
        /// activation shows the palette again.
        /// </summary>
        private bool m_bDocDestroyedAndWasVisible = false;

        public TrackerWindow(Autodesk.AutoCAD.Windows.PaletteSet palette)
        {
            // Builds the XAML tree first, so csTrackerGroup and stackAllCsTrackers exist before
            // the handlers below are attached.
            this.InitializeComponent();
            m_palette = palette;

            // csTrackerGroup_Loaded reads m_options, which only TrackerWindow_Loaded creates, so
            // the window's handler has to run before any group's handler.
            Loaded += new RoutedEventHandler(TrackerWindow_Loaded);
            csTrackerGroup.Loaded += new RoutedEventHandler(csTrackerGroup_Loaded);

            Application.BeginQuit += new EventHandler(Application_BeginQuit);
            Application.DocumentManager.DocumentCreateStarted +=
                new DocumentCollectionEventHandler
                    (DocumentManager_DocumentCreateStarted);
            Application.DocumentManager.DocumentActivated +=
                new DocumentCollectionEventHandler
                    (DocumentManager_DocumentActivated);
            HostMapApplicationServices.Application.ProjectOpened +=
                new ProjectOpenedEventHandler
                    (Application_ProjectOpened);
            Application.DocumentManager.DocumentDestroyed +=
                new DocumentDestroyedEventHandler
                    (DocumentManager_DocumentDestroyed);

            // Only documents open now are hooked here; DocumentManager_DocumentCreateStarted
            // attaches the same handler to documents created later.
            foreach (Document doc in Application.DocumentManager)
            {
                doc.Editor.PointMonitor +=
                    new PointMonitorEventHandler(Editor_Point);
            }

            // Projects that are open now report coordinate system changes to
            // ActiveProject_EndCSChange. Application_ProjectOpened hooks projects opened later.
            foreach (Autodesk.Gis.Map.Project.ProjectModel prj in HostMapApplicationServices.Application.Projects)
            {
                try
                {
                    prj.EndCSChange +=
                        new Autodesk.Gis.Map.Project.CSChangeEventHandler(ActiveProject_EndCSChange);
                }
                catch (Exception)
                {
                    // The project doesn't have a CS assigned.
                }
            }
        }

        /// <summary>
        /// Runs CacheAllCs before TrackerOptions exists, so that saved recent codes can be resolved
        /// against the cache. It then restores the recent list and the saved group count.
        /// </summary>
        public void TrackerWindow_Loaded(Object sender,
                                         System.Windows.RoutedEventArgs e)
        {
            CacheAllCs();
            m_options = new TrackerOptions(this);
            List<string> listRecentSearch = null;
            List<string> listNewCloneNames = null;
            // Outputs the saved recent search codes and the saved list of group names. Only the
            // count of the group names is used below.
            m_options.Read(out listRecentSearch, out listNewCloneNames);

            // Read to populate the "Recent" items menu.

            if (null != listRecentSearch && listRecentSearch.Count > 0)
            {
                // The saved list replaces the LL84 and MGRS defaults only when it is non-empty.
                // Codes not found in the cache are skipped.
                m_queueRecentCs.Clear();
                SearchableCs cs = null;
                foreach (string recentItem in listRecentSearch)
                {
                    cs = null;
                    if (m_dictCsNameToSearchableCs.TryGetValue(recentItem, out cs))
                    {
                        m_queueRecentCs.Enqueue(cs);
                    }
                }
            }

            // Proceed to do recursive duplicating if needed.

            if (null != listNewCloneNames)
            {
                // Starts at 1 because the XAML already supplies the first group. Each pass clones
                // the current last expander, so the clone is appended at the end; for example,
                // three saved names give two clones and three groups in all.
                for (int index = 1; index < listNewCloneNames.Count; index++)
                {
                    Expander expander =
                        this.stackAllCsTrackers.Children[
                            this.stackAllCsTrackers.Children.Count - 1] as Expander;
                    CloneGroup(expander);
                }
            }
            // Forces layout so the clones are measured before anything reads their size.
            this.stackAllCsTrackers.UpdateLayout();
        }

        public MgCoordinateSystemFactory Factory
        {
            // Lazily created, so every caller shares one factory instance.
            get { if (null == m_factory)
                  {
                      m_factory = new MgCoordinateSystemFactory();
                  }
                  return m_factory; }
        }
        public List<TrackerControlsGroup> ListCsTrackerGroup
        {
            get { return m_listCsTrackerGroup; }
        }
        public MgCoordinateSystem CsInDwg
        {
            get { return m_csInDwg; }
            set { m_csInDwg = value; }
        }
        public TrackerOptions Options
        {
            get { return m_options; }
        }
        public List<SearchableCs> ListAllSearchableCs
        {
            get { return m_listAllSearchableCs; }
        }
        public List<string> ListAllSearchableCategories
        {
            get { return m_listAllSearchableCategories; }
        }
        public Dictionary<string, List<SearchableCs>>
            DictCategoryNameToSearchableCs
        {
            get { return m_dictCategoryNameToSearchableCs; }
        }
        public Dictionary<string, SearchableCs>
            DictCsNameToSearchableCs
        {
            get { return m_dictCsNameToSearchableCs; }
        }
        public Dictionary<string, List<string>>
            DictCsNameToCategories
        {
            get { return m_dictCsNameToCategories; }
        }
        public Queue<SearchableCs> QueueRecentCs
        {
            get { return m_queueRecentCs; }
        }
        public Autodesk.AutoCAD.Windows.PaletteSet Palette
        {
            get { return m_palette; }
        }
        public bool IsListCsBeingSearched
        {
            get { return m_bIsListCsBeingSearched; }
            set { m_bIsListCsBeingSearched = value; }
        }

        /// <summary>
        /// Fills the searchable list and dictionaries once; the early return makes repeat calls do
        /// nothing. Any exception ends the work silently and keeps whatever had already been added.
        /// </summary>
        private void CacheAllCs()
        {
            try
            {
                if (0 < m_listAllSearchableCs.Count)
                {
                    return;
                }

                MgCoordinateSystemCatalog csCatalog = Factory.GetCatalog();
                MgCoordinateSystemDictionary csDictionary = csCatalog.GetCoordinateSystemDictionary();
                int csDictionaryCount = csDictionary.GetSize();
                MgCoordinateSystemEnum csDictionaryEnum = csDictionary.GetEnum();
                // Next with the dictionary's size fetches every entry in one collection, which the
                // loop then indexes from zero up to that same size.
                MgDisposableCollection csDictionaryCollection = csDictionaryEnum.Next(csDictionary.GetSize());

                for (int index = 0;
                     index < csDictionaryCount;
                     index++)
                {
                    MgDisposable csDisposable = csDictionaryCollection.GetItem(index);
                    MgCoordinateSystem cs = (MgCoordinateSystem)csDisposable;
                    SearchableCs searchablecs = new SearchableCs()
                    {
                        Owner = this,
                        Code = cs.CsCode,
                        Description = cs.GetDescription(),
                    };
                    m_listAllSearchableCs.Add(searchablecs);
                    m_dictCsNameToSearchableCs.Add(cs.CsCode, searchablecs);

                    // LL84, when the catalog has it, becomes the first default recent entry.
                    if ("LL84" == cs.CsCode)
                    {
                        m_queueRecentCs.Enqueue(searchablecs);
                    }
                }

                // Add three items to the "Referenced Systems" category:
                {
                    // The MGRS codes are not taken from the catalog dictionary; they are added
                    // here with descriptions from resources so that searches and the Reference
                    // Systems category can list them.
                    string mgrsCode = "MGRS";
                    SearchableCs mgrsSearchableItem = new SearchableCs()
                    {
                        Owner = this,
                        Code = mgrsCode,
                        Description = Property.MGRSDescription,
                    };
                    m_listAllSearchableCs.Add(mgrsSearchableItem);
                    m_dictCsNameToSearchableCs.Add(mgrsCode, mgrsSearchableItem);
                    {
                        string mgrsAACode = "MGRS-AA";
                        SearchableCs mgrsAASearchableItem = new SearchableCs()
                        {
                            Owner = this,
                            Code = mgrsAACode,
                            Description = Property.MGRSAADescription,
                        };
                        m_listAllSearchableCs.Add(mgrsAASearchableItem);
                        m_dictCsNameToSearchableCs.Add(mgrsAACode, mgrsAASearchableItem);
                        {
                            string mgrsALCode = "MGRS-AL";
                            SearchableCs mgrsALSearchableItem = new SearchableCs()
                            {
                                Owner = this,
                                Code = mgrsALCode,
                                Description = Property.MGRSALDescription,
                            };
                            m_listAllSearchableCs.Add(mgrsALSearchableItem);
                            m_dictCsNameToSearchableCs.Add(mgrsALCode, mgrsALSearchableItem);

                            // Only the plain MGRS entry joins the default recent list, after LL84
                            // when LL84 exists.
                            m_queueRecentCs.Enqueue(mgrsSearchableItem);

                            // Register categories:
                            {
                                // These two catalog categories are held back from sorting and
                                // placed at fixed positions near the top of the category list.
                                string strCategoryLatLongs = "Lat Longs";
                                string strCategoryArbitraryXY = "Arbitrary X-Y Coordinate Systems";
                                MgCoordinateSystemCategoryDictionary csCategoryDictionary = csCatalog.GetCategoryDictionary();
                                int categoryDictCount = csCategoryDictionary.GetSize();
                                MgCoordinateSystemEnum categoryDictEnum = csCategoryDictionary.GetEnum();
                                MgDisposableCollection categoryDictCollection =
                                    categoryDictEnum.Next(csCategoryDictionary.GetSize());
                                {
                                    // The Reference Systems category holds exactly the three MGRS
                                    // entries.
                                    List<SearchableCs> listSearchableCs = new List<SearchableCs>();
                                    listSearchableCs.Add(mgrsSearchableItem);
                                    listSearchableCs.Add(mgrsAASearchableItem);
                                    listSearchableCs.Add(mgrsALSearchableItem);
                                    m_dictCategoryNameToSearchableCs.Add
                                        (Property.ReferenceSystems,
                                         listSearchableCs);
                                }
                                // Inserted before the catalog categories are appended; the Sort
                                // below then moves it to its alphabetical place among them.
                                m_listAllSearchableCategories.Insert(0, Property.ReferenceSystems);

                                // Because All shares the master list instance, anything added to
                                // m_listAllSearchableCs later also shows up under All.
                                m_dictCategoryNameToSearchableCs.Add
                                    (Property.All, m_listAllSearchableCs);

                                // Always add "All" as the default, followed by the referenced systems category.
                                foreach (SearchableCs csSearchable in m_listAllSearchableCs)
                                {
                                    // Each cached code gets a category list that starts with the
                                    // All name. Only the plain MGRS code also gets Reference
                                    // Systems; MGRS-AA and MGRS-AL get only All.
                                    List<string> listCategory = new List<string>();
                                    listCategory.Add(Property.All);
                                    if (mgrsCode == csSearchable.Code)
                                    {
                                        listCategory.Add(Property.ReferenceSystems);
                                    }

                                    m_dictCsNameToCategories.Add(csSearchable.Code, listCategory);
                                }

                                // For each catalog category, this gathers its members into a list
                                // and appends the category's name to each member code's category
                                // list.
                                for (int categoryDictIndex = 0;
                                     categoryDictIndex < categoryDictCount;
                                     categoryDictIndex++)
                                {
                                    MgDisposable categoryDisposable =
                                        categoryDictCollection.GetItem(categoryDictIndex);
                                    MgCoordinateSystemCategory csCategory =
                                        (MgCoordinateSystemCategory)categoryDisposable;
                                    MgStringCollection csNameCollection = csCategory.GetCoordinateSystems();
                                    List<SearchableCs> listCategory = new List<SearchableCs>();

                                    for (int csIndex = 0;
                                         csIndex < csNameCollection.GetCount();
                                         csIndex++)
                                    {
                                        string csNameForCategory = csNameCollection.GetItem(csIndex);
                                        SearchableCs searchableItem;
                                        // Names with no cached entry are left out of this
                                        // category's member list. The else branch below still
                                        // records the category for them in
                                        // m_dictCsNameToCategories.
                                        if (m_dictCsNameToSearchableCs.TryGetValue(
                                            csNameForCategory, out searchableItem))
                                        {
                                            listCategory.Add(searchableItem);
                                        }

                                        List<string> listSearchableCsCategories;
                                        if (m_dictCsNameToCategories.TryGetValue(
                                            csNameForCategory, out listSearchableCsCategories))
                                        {
                                            listSearchableCsCategories.Add(csCategory.GetName());
                                        }
                                        else
                                        {
                                            listSearchableCsCategories = new List<string>();
                                            listSearchableCsCategories.Add(csCategory.GetName());
                                            m_dictCsNameToCategories.Add
                                                (csNameForCategory, listSearchableCsCategories);
                                        }
                                    }

                                    // The two pinned categories are kept out of the sorted part
                                    // but still get their member lists in the dictionary below.
                                    if (csCategory.GetName() != strCategoryLatLongs &&
                                        csCategory.GetName() != strCategoryArbitraryXY)
                                    {
                                        m_listAllSearchableCategories.Add(csCategory.GetName());
                                    }
                                    m_dictCategoryNameToSearchableCs.Add(csCategory.GetName(), listCategory);
                                }

                                // Example: catalog categories Zeta, Lat Longs and Alpha. The list
                                // ends as the All name, Lat Longs, Arbitrary X-Y Coordinate
                                // Systems, then Alpha, Zeta and the Reference Systems name in
                                // sorted order.
                                m_listAllSearchableCategories.Sort();
                                m_listAllSearchableCategories.Insert(0, strCategoryArbitraryXY);
                                m_listAllSearchableCategories.Insert(0, strCategoryLatLongs);
                                m_listAllSearchableCategories.Insert(0, Property.All);
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Handles Loaded for the XAML expander and for every clone. The first-load path sets the
        /// picker from the saved codes by index, the clone path copies the picker text of
        /// m_clonedExpanderSource, and both then wire the group and refresh all transforms.
        /// </summary>
        public void csTrackerGroup_Loaded(Object sender, RoutedEventArgs e)
        {
            Expander expanderTrackerGroup = e.Source as Expander;

            if (m_listCsTrackersFirstLoad)
            {
                List<string> listAllCs = null;
                // Outputs the saved coordinate system code of each group, in group order.
                m_options.ReadAllTrackerGroupCs(out listAllCs);
                if (null != listAllCs)
                {
                    if (0 == listAllCs.Count)
                    {
                        // Assume default LL84:
                        listAllCs.Add("LL84");
                    }

                    // The expander's position picks its saved code; for example, the second
                    // expander gets listAllCs[1]. The list therefore needs at least as many items
                    // as there are expanders.
                    int expanderIndex = this.stackAllCsTrackers.Children.IndexOf(expanderTrackerGroup);
                    string strCs = listAllCs.ElementAt(expanderIndex);
                    CsComboBox csComboBox = (CsComboBox)expanderTrackerGroup.Template.FindName("comboCsName", expanderTrackerGroup);
                    csComboBox.Text = strCs;

                    // Once the expander that is last in the stack has loaded, later Loaded events
                    // are treated as clones.
                    if (expanderIndex + 1 == this.stackAllCsTrackers.Children.Count)
                    {
                        m_listCsTrackersFirstLoad = false;
                    }
                }
            }
            else if (null != m_clonedExpanderSource)
            {
                // Copy the coordinate system of the source group:
                CsComboBox newCsComboBox = (CsComboBox)expanderTrackerGroup.Template.FindName("comboCsName", expanderTrackerGroup);
                // Builds the combo box's template now, so its text can be read and set before
                // InitializeCsTrackerGroup looks up its parts.
                newCsComboBox.ApplyTemplate();
                string newCsComboBoxText = newCsComboBox.Text;
                CsComboBox cloneSourceCsComboBox = (CsComboBox)m_clonedExpanderSource.Template.FindName("comboCsName", m_clonedExpanderSource);
                string cloneSourceCsComboBoxText = cloneSourceCsComboBox.Text;
                newCsComboBox.Text = cloneSourceCsComboBox.Text;

                // Cleared so that a later Loaded event does not copy from the same source again.
                m_clonedExpanderSource = null;
            }

            // Runs after the picker text is set, so the new group is wired with its coordinate
            // system already in place.
            InitializeCsTrackerGroup(expanderTrackerGroup);

            // Set the initial CS for all the tracker groups:
            try
            {
                // An empty code is used when there is no host application or active project. It
                // takes the same path as any code that CreateFromCode rejects, leaving CsInDwg
                // null.
                string strProjection = "";
                if (null != HostMapApplicationServices.Application)
                {
                    Autodesk.Gis.Map.Project.ProjectModel proper = HostMapApplicationServices.Application.ActiveProject;
                    if (null != proper)
                    {
                        strProjection = proper.Projection;
                    }
                }
                // Refreshes the transform of every group, not only the one that just loaded.
                UpdateAllTrackerCsTransform(strProjection);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Collects the group's named parts into a new TrackerControlsGroup, inserts it in
        /// m_listCsTrackerGroup at the expander's stack index, and attaches the click and search
        /// handlers. The picker's parts come from the expander's and the combo box's templates; the
        /// description, coordinate and grid elements come from the expander's name scope.
        /// </summary>
        private void InitializeCsTrackerGroup(Expander csTrackerGroupNew)
        {
            CsComboBox csCodeControl = (CsComboBox)csTrackerGroupNew.Template.FindName("comboCsName", csTrackerGroupNew);
            ListView listviewRecentCs = csCodeControl.Template.FindName("listRecentSearchCs", csCodeControl) as ListView;
            ListView listviewSearchCs = csCodeControl.Template.FindName("listSearchCs", csCodeControl) as ListView;
            ListView listviewSearchCategories = csCodeControl.Template.FindName("listSearchCategories", csCodeControl) as ListView;
            Label labelResults = csCodeControl.Template.FindName("labelResults", csCodeControl) as Label;
            TextBox textboxSearchCs = csCodeControl.Template.FindName("PART_EditableTextBox", csCodeControl) as TextBox;

            Button digitizeButton =
                (Button)csTrackerGroupNew.Template.FindName("btnDigitize", csTrackerGroupNew);
            Button optionsButton =
                (Button)csTrackerGroupNew.Template.FindName("btnOptions", csTrackerGroupNew);
            Button addTrackerGroupButton =
                (Button)csTrackerGroupNew.Template.FindName("btnAddTrackerGroup", csTrackerGroupNew);
            Button removeTrackerGroupButton =
                (Button)csTrackerGroupNew.Template.FindName("btnRemoveTrackerGroup", csTrackerGroupNew);
            Border borderCsDescription =
                ((Border)csTrackerGroupNew.FindName("borderTextCsDecsription"));
            TextBlock textCsDescription =
                ((TextBlock)csTrackerGroupNew.FindName("textCsDecsription"));
            TextBox textCsCoordX =
                (TextBox)csTrackerGroupNew.FindName("textCsCoordX");
            TextBox textCsCoordY =
                (TextBox)csTrackerGroupNew.FindName("textCsCoordY");
            TextBox textCsCoordZ =
                (TextBox)csTrackerGroupNew.FindName("textCsCoordZ");
            Label labelX = (Label)csTrackerGroupNew.FindName("labelX");
            Label labelY = (Label)csTrackerGroupNew.FindName("labelY");
            Label labelZ = (Label)csTrackerGroupNew.FindName("labelZ");
            Grid gridXYZC =
               (Grid)csTrackerGroupNew.FindName("gridXYZ");

            TrackerControlsGroup trackerControlsGroup = new TrackerControlsGroup(this);
            trackerControlsGroup.BorderCsDescription = borderCsDescription;
            trackerControlsGroup.CsTrackerGroup = csTrackerGroupNew;
            trackerControlsGroup.CsCodeControl = csCodeControl;
            trackerControlsGroup.ListviewRecentCs = listviewRecentCs;
            trackerControlsGroup.ListviewSearchCategories = listviewSearchCategories;
            trackerControlsGroup.ListviewSearchCs = listviewSearchCs;
            trackerControlsGroup.TextboxSearchCs = textboxSearchCs;
            trackerControlsGroup.LabelResults = labelResults;
            trackerControlsGroup.CsDescriptionControl = textCsDescription;
            trackerControlsGroup.LabelX = labelX;
            trackerControlsGroup.LabelY = labelY;
            trackerControlsGroup.LabelZ = labelZ;
            trackerControlsGroup.XControl = textCsCoordX;
            trackerControlsGroup.YControl = textCsCoordY;
            trackerControlsGroup.ZControl = textCsCoordZ;
            trackerControlsGroup.DigitizeButton = digitizeButton;
            trackerControlsGroup.OptionsButton = optionsButton;
            trackerControlsGroup.AddTrackerGroupButton = addTrackerGroupButton;
            trackerControlsGroup.RemoveTrackerGroup = removeTrackerGroupButton;
            trackerControlsGroup.GridXYZ = gridXYZC;
            // Back-reference so the combo box can reach the group it belongs to.
            csCodeControl.m_parent = trackerControlsGroup;
            trackerControlsGroup.UpdateContent(false);

            // The buttons start fully transparent and the picker starts hidden. In WPF an element
            // with zero opacity still takes mouse input, while a Hidden one does not.
            digitizeButton.Opacity = 0.0;
            optionsButton.Opacity = 0.0;
            addTrackerGroupButton.Opacity = 0.0;
            removeTrackerGroupButton.Opacity = 0.0;
            csCodeControl.Visibility = System.Windows.Visibility.Hidden;

            int csTrackerNewIndex =
                this.stackAllCsTrackers.Children.IndexOf(csTrackerGroupNew);
            // Inserting at the stack index keeps the list aligned with the stack panel, so a clone
            // placed right after its source also follows the source's group in the list.
            m_listCsTrackerGroup.Insert(csTrackerNewIndex, trackerControlsGroup);

            // Removing is enabled only while more than one group exists. When a second group
            // appears, the first group's button is re-enabled as well.
            if (1 == m_listCsTrackerGroup.Count)
            {
                m_listCsTrackerGroup[0].RemoveTrackerGroup.IsEnabled = false;
            }
            else
            {
                m_listCsTrackerGroup[0].RemoveTrackerGroup.IsEnabled = true;
                trackerControlsGroup.RemoveTrackerGroup.IsEnabled = true;
            }

            // btnRemoveTrackerGroup_Click detaches this same set of handlers, so the two lists
            // must stay in step.
            digitizeButton.Click += new RoutedEventHandler(btnDigitizeTrackerGroup_Click);
            addTrackerGroupButton.Click += new RoutedEventHandler(btnAddTrackerGroup_Click);
            removeTrackerGroupButton.Click += new RoutedEventHandler(btnRemoveTrackerGroup_Click);
            optionsButton.Click += new RoutedEventHandler(btnOptionsTrackerGroup_Click);
            trackerControlsGroup.CsCodeControl.DropDownClosed += new EventHandler(trackerControlsGroup.CsCodeControl_DropDownClosed);
            trackerControlsGroup.CsCodeControl.DropDownOpened += new EventHandler(trackerControlsGroup.CsCodeControl_DropDownOpened);
            trackerControlsGroup.ListviewSearchCategories.Loaded += new RoutedEventHandler(trackerControlsGroup.ListviewSearchCategories_Loaded);
            trackerControlsGroup.ListviewSearchCategories.SelectionChanged += new SelectionChangedEventHandler(trackerControlsGroup.ListviewSearchCategories_SelectionChanged);
            trackerControlsGroup.ListviewRecentCs.SelectionChanged += new SelectionChangedEventHandler(trackerControlsGroup.ListviewRecentCs_SelectionChanged);
            trackerControlsGroup.ListviewRecentCs.MouseDoubleClick += new System.Windows.Input.MouseButtonEventHandler(trackerControlsGroup.ListviewRecentCs_MouseDoubleClick);
            trackerControlsGroup.ListviewSearchCs.Loaded += new RoutedEventHandler(trackerControlsGroup.ListviewSearchCs_Loaded);
            trackerControlsGroup.ListviewSearchCs.Unloaded += new RoutedEventHandler(trackerControlsGroup.ListviewSearchCs_Unloaded);
            trackerControlsGroup.ListviewSearchCs.SelectionChanged += new SelectionChangedEventHandler(trackerControlsGroup.ListviewSearchCs_SelectionChanged);
            trackerControlsGroup.ListviewSearchCs.MouseDoubleClick += new System.Windows.Input.MouseButtonEventHandler(trackerControlsGroup.ListviewSearchCs_MouseDoubleClick);
            trackerControlsGroup.TextboxSearchCs.TextChanged += new TextChangedEventHandler(trackerControlsGroup.TextboxSearchCs_TextChanged);

            ResizePaletteToContent();
        }

        /// <summary>
        /// Fits a floating palette's height to the groups and returns early when the palette is
        /// docked. Example: a stack height of 300.6 with margins 5 and 5 gives 300.6 + 10 + 8 =
        /// 318.6, truncated by the int cast to 318. The width is kept.
        /// </summary>
        public void ResizePaletteToContent()
        {
            if (Autodesk.AutoCAD.Windows.DockSides.None != m_palette.Dock)
            {
                return;
            }

            // Layout is updated first so RenderSize includes groups that were just added or
            // removed.
            this.stackAllCsTrackers.UpdateLayout();

            double heightBorderBottom = 8.0;
            double height = this.stackAllCsTrackers.RenderSize.Height;
            double margin_top_bottom =
                this.stackAllCsTrackers.Margin.Top + this.stackAllCsTrackers.Margin.Bottom;
            m_palette.Size = new System.Drawing.Size
                (m_palette.Size.Width, (int)
                    (height + margin_top_bottom + heightBorderBottom));
        }

        /// <summary>
        /// Returns the first child of the grid placed at the given row and column, or null when no
        /// child is there.
        /// </summary>
        static UIElement GetGridChild(Grid grid, int row, int column)
        {
            foreach (UIElement child in grid.Children)
            {
                if (Grid.GetRow(child) == row && Grid.GetColumn(child) == column)
                {
                    return child;
                }
            }
            return null;
        }

        /// <summary>
        /// Copies an element by saving it to XAML and loading it back, which yields a separate
        /// tree. XamlWriter does not keep event handlers, so the clone's handlers must be attached
        /// again; CloneGroup and InitializeCsTrackerGroup do that.
        /// </summary>
        public static UIElement cloneElement(UIElement orig)
        {
            if (null == orig)
            {
                return null;
            }
            UIElement clone = null;
            try
            {
                string elemXaml = XamlWriter.Save(orig);
                System.IO.StringReader stringReader = new System.IO.StringReader(elemXaml);
                XmlReader xmlReader = XmlReader.Create(stringReader, new XmlReaderSettings());
                clone = (UIElement)XamlReader.Load(xmlReader);
            }
            catch (Exception ex)
            {
                // On failure the exception text goes to the active document's command line and
                // null is returned; CloneGroup then adds nothing.
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(
                    "\nCloning XAML = " + ex.ToString() + "\n");
            }
            return clone;
        }

        /// <summary>
        /// Sets CsInDwg from the code, or to null when creation throws anything, then makes every
        /// group recompute its transform against it.
        /// </summary>
        private void UpdateAllTrackerCsTransform(string csInDwg)
        {
            try
            {
                CsInDwg = Factory.CreateFromCode(csInDwg);
            }
            catch (MgException)
            {
                this.CsInDwg = null;
            }
            catch (Exception)
            {
                this.CsInDwg = null;
            }
            foreach (TrackerControlsGroup csGroup in m_listCsTrackerGroup)
            {
                csGroup.UpdateTransform();
            }
        }

        /// <summary>
        /// Returns 0 for a null system, for an ellipsoid that matches WGS84 within 0.05 on both
        /// radii, or when an MgException is thrown; otherwise it returns 1. Example: an equatorial
        /// radius of 6378206.4 differs by 69.4 and gives 1. Exceptions other than MgException are
        /// not caught here.
        /// </summary>
        public byte GetMgrsLabelTypeFromCs(MgCoordinateSystem cs)
        {
            if (null == cs)
            {
                return 0;
            }
            try
            {
                MgCoordinateSystemEllipsoid ellip = cs.GetEllipsoidDefinition();
                double radiusEquatorial = ellip.GetEquatorialRadius();
                double radiusPolar = ellip.GetPolarRadius();
                // Compare against the WGS84 model, assume alternate labels if not WGS84.
                if (Math.Abs(radiusEquatorial - 6378137.0) < 0.05 &&
                    Math.Abs(radiusPolar - 6356752.314) < 0.05)
                {
                    // WGS84, no change to labels.
                    return 0;
                }
                else
                {
                    return 1;
                }
            }
            catch (MgException)
            {
            }

            return 0;
        }

        /// <summary>
        /// Finds the group by comparing the sender with each group's digitize button and acts on
        /// the first match.
        /// </summary>
        private void btnDigitizeTrackerGroup_Click(Object sender,
                                                   RoutedEventArgs e)
        {
            foreach (TrackerControlsGroup csGroup in m_listCsTrackerGroup)
            {
                if (csGroup.DigitizeButton == sender)
                {
                    csGroup.TransformTrackerToDwg();
                    break;
                }
            }
        }

        /// <summary>
        /// Inserts the clone directly after its source and records the source, so the clone's
        /// Loaded handler copies the source's coordinate system. Nothing happens when cloneElement
        /// returns null.
        /// </summary>
        private void CloneGroup(Expander expanderTrackerGroupSource)
        {
            UIElement cloned =
                cloneElement(expanderTrackerGroupSource) as UIElement;
            if (null != cloned)
            {
                int sourceIndex =
                    this.stackAllCsTrackers.Children.IndexOf(expanderTrackerGroupSource);
                this.stackAllCsTrackers.Children.Insert(sourceIndex + 1, cloned);
                Expander expanderCloned = cloned as Expander;
                m_clonedExpanderSource = expanderTrackerGroupSource;
                expanderCloned.Loaded += new RoutedEventHandler(csTrackerGroup_Loaded);
                // Builds the clone's template now, so the Template.FindName calls in
                // csTrackerGroup_Loaded find its named parts.
                expanderCloned.ApplyTemplate();
            }
        }

        private void btnAddTrackerGroup_Click(Object sender,
                                              RoutedEventArgs e)
        {
            // The sender is matched by reference against each group's add button, and the group
            // that owns it is cloned.
            foreach (TrackerControlsGroup csGroup in m_listCsTrackerGroup)
            {
                if (csGroup.AddTrackerGroupButton == sender)
                {
                    CloneGroup(csGroup.CsTrackerGroup);
                    break;
                }
            }
        }

        private void btnRemoveTrackerGroup_Click(Object sender,
                                                 RoutedEventArgs e)
        {
            // The last remaining group cannot be removed.
            if (1 == m_listCsTrackerGroup.Count)
            {
                return;
            }

            foreach (TrackerControlsGroup csGroup in m_listCsTrackerGroup)
            {
                // Look for the "remove" button in the list of
                // coordinate groups, then remove its group.
                if (csGroup.RemoveTrackerGroup == sender)
                {
                    Grid csControlsGroupTemplate =
                        (Grid)csGroup.CsTrackerGroup.Template.FindName(
                            "expanderMainGrid", csGroup.CsTrackerGroup);
                    if (null != csControlsGroupTemplate)
                    {
                        // The triggers of the group's main template grid are cleared before the
                        // expander is taken out of the stack panel.
                        csControlsGroupTemplate.Triggers.Clear();
                    }

					this.stackAllCsTrackers.Children.Remove(csGroup.CsTrackerGroup);
                    m_listCsTrackerGroup.Remove(csGroup);
                    // Saving happens after the group leaves the list, so the stored codes cover
                    // only the groups that remain.
                    m_options.SaveAllTrackerGroupCs();
                    // Removing a new delegate works because delegates compare equal when their
                    // target and method match. The break below is required, since continuing the
                    // foreach after List.Remove would throw.
                    csGroup.DigitizeButton.Click -= new RoutedEventHandler(btnDigitizeTrackerGroup_Click);
                    csGroup.AddTrackerGroupButton.Click -= new RoutedEventHandler(btnAddTrackerGroup_Click);
                    csGroup.RemoveTrackerGroup.Click -= new RoutedEventHandler(btnRemoveTrackerGroup_Click);
                    csGroup.OptionsButton.Click -= new RoutedEventHandler(btnOptionsTrackerGroup_Click);
                    csGroup.CsCodeControl.DropDownClosed -= new EventHandler(csGroup.CsCodeControl_DropDownClosed);
                    csGroup.CsCodeControl.DropDownOpened -= new EventHandler(csGroup.CsCodeControl_DropDownOpened);
                    csGroup.ListviewSearchCategories.Loaded -= new RoutedEventHandler(csGroup.ListviewSearchCategories_Loaded);
                    csGroup.ListviewSearchCategories.SelectionChanged -= new SelectionChangedEventHandler(csGroup.ListviewSearchCategories_SelectionChanged);
                    csGroup.ListviewRecentCs.SelectionChanged -= new SelectionChangedEventHandler(csGroup.ListviewRecentCs_SelectionChanged);
                    csGroup.ListviewRecentCs.MouseDoubleClick -= new System.Windows.Input.MouseButtonEventHandler(csGroup.ListviewRecentCs_MouseDoubleClick);
                    csGroup.ListviewSearchCs.Loaded -= new RoutedEventHandler(csGroup.ListviewSearchCs_Loaded);
                    csGroup.ListviewSearchCs.Unloaded -= new RoutedEventHandler(csGroup.ListviewSearchCs_Unloaded);
                    csGroup.ListviewSearchCs.SelectionChanged -= new SelectionChangedEventHandler(csGroup.ListviewSearchCs_SelectionChanged);
                    csGroup.ListviewSearchCs.MouseDoubleClick -= new System.Windows.Input.MouseButtonEventHandler(csGroup.ListviewSearchCs_MouseDoubleClick);
                    csGroup.TextboxSearchCs.TextChanged -= new TextChangedEventHandler(csGroup.TextboxSearchCs_TextChanged);
                    break;
                }
            }

            ResizePaletteToContent();

            // With one group left, its remove button is disabled, matching the rule in
            // InitializeCsTrackerGroup.
            if (1 == m_listCsTrackerGroup.Count)
            {
                m_listCsTrackerGroup[0].RemoveTrackerGroup.IsEnabled = false;
            }
        }

        /// <summary>
        /// Opens the options dialog for the group whose options button was clicked. On acceptance
        /// it adopts and saves the dialog's options and refreshes every group's content. Any
        /// exception is swallowed.
        /// </summary>
        private void btnOptionsTrackerGroup_Click(Object sender,
                                                   RoutedEventArgs e)
        {
            try
            {
                Button csGroupButton = sender as Button;
                if (null == csGroupButton) { return; }

                TrackerControlsGroup trackerControlsGroup = null;
                foreach (TrackerControlsGroup csGroup in m_listCsTrackerGroup)
                {
                    if (csGroup.OptionsButton == csGroupButton)
                    {
                        trackerControlsGroup = csGroup;
                        break;
                    }
                }
                if (null == trackerControlsGroup) { return; }

                TrackerOptionsWindow optionsDialog =
                    new TrackerOptionsWindow(m_options, trackerControlsGroup);
                optionsDialog.WindowStartupLocation = WindowStartupLocation.CenterScreen;
                bool? bDialogAccepted =
                    Application.ShowModalWindow(optionsDialog);

                if (bDialogAccepted.HasValue && bDialogAccepted.Value)
                {
                    // The dialog's Options object replaces m_options and is used by later saves
                    // and reads.
                    m_options = optionsDialog.Options;
                    m_options.Save();
                    foreach (TrackerControlsGroup csGroup in m_listCsTrackerGroup)
                    {
                        csGroup.UpdateContent(false);
                    }
                }
                // Runs whether or not the dialog was accepted, since group content may have
                // changed size.
                ResizePaletteToContent();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Hooks EndCSChange on the project that is now active and applies its projection. Any
        /// failure falls back to an empty code, which leaves CsInDwg null.
        /// </summary>
        public void Application_ProjectOpened
            (Object sender, ProjectOpenedEventArgs e)
        {
            try
            {
                // Obtain coordinate system code of currently-opened drawing
                // and update the tracker's transformation accordingly.
                Autodesk.Gis.Map.Project.ProjectModel proper = HostMapApplicationServices.Application.ActiveProject;
                proper.EndCSChange +=
                    new Autodesk.Gis.Map.Project.CSChangeEventHandler(ActiveProject_EndCSChange);
                string csCurrent = proper.Projection;
                UpdateAllTrackerCsTransform(csCurrent);
            }
            catch (Exception)
            {
                UpdateAllTrackerCsTransform("");
            }
        }
        /// <summary>
        /// The new coordinate system code from the event replaces the current one for every group.
        /// </summary>
        private void ActiveProject_EndCSChange(Object sender,
                                               Autodesk.Gis.Map.Project.CSChangeEventArgs e)
        {
            UpdateAllTrackerCsTransform(e.NewCS);
        }

        /// <summary>
        /// Detaches the document and project handlers that the constructor attached to the host
        /// application.
        /// </summary>
        private void Application_BeginQuit(Object sender, EventArgs e)
        {
            Application.DocumentManager.DocumentCreateStarted -=
                new DocumentCollectionEventHandler
                    (DocumentManager_DocumentCreateStarted);
            Application.DocumentManager.DocumentActivated -=
                new DocumentCollectionEventHandler
                    (DocumentManager_DocumentActivated);
            HostMapApplicationServices.Application.ProjectOpened -=
                new ProjectOpenedEventHandler
                    (Application_ProjectOpened);
            Application.DocumentManager.DocumentDestroyed -=
                new DocumentDestroyedEventHandler
                    (DocumentManager_DocumentDestroyed);
        }

        /// <summary>
        /// Hides the palette when a document is destroyed and remembers that it was visible.
        /// </summary>
        private void DocumentManager_DocumentDestroyed
            (Object sender, DocumentDestroyedEventArgs e)
        {
            if (Palette.Visible)
            {
                Palette.Visible = false;
                m_bDocDestroyedAndWasVisible = true;
            }
        }
        /// <summary>
        /// Reshows the palette if a document destroy hid it, then applies the newly active
        /// project's projection. A missing active project or any other exception falls back to an
        /// empty code.
        /// </summary>
        private void DocumentManager_DocumentActivated
            (Object sender, DocumentCollectionEventArgs e)
        {
            try
            {
                if (m_bDocDestroyedAndWasVisible)
                {
                    m_bDocDestroyedAndWasVisible = false;
                    Palette.Visible = true;
                }

                Autodesk.Gis.Map.Project.ProjectModel proper = HostMapApplicationServices.Application.ActiveProject;
                string csCurrent = proper.Projection;
                UpdateAllTrackerCsTransform(csCurrent);
            }
            catch (Exception)
            {
                UpdateAllTrackerCsTransform("");
            }
        }

        /// <summary>
        /// Gives each newly created document the same cursor handler that the constructor attached
        /// to documents already open.
        /// </summary>
        private void DocumentManager_DocumentCreateStarted
            (Object sender, DocumentCollectionEventArgs e)
        {
            e.Document.Editor.PointMonitor +=
                new PointMonitorEventHandler(Editor_Point);
        }

        /// <summary>
        /// Ignores monitor events without a computed point. Otherwise every group converts the same
        /// drawing point into its own coordinate system.
        /// </summary>
        private void Editor_Point(Object sender,
                                  PointMonitorEventArgs e)
        {
            if (e.Context.PointComputed)
            {
                // In Drawing coordinates.
                foreach (TrackerControlsGroup trackerCsGroup in m_listCsTrackerGroup)
                {
                    trackerCsGroup.TransformDwgToTracker(e.Context.ComputedPoint);
                }
            }
        }
    }
}
