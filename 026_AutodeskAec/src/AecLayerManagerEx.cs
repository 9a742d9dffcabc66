/*
 * Extends the AutoCAD layer manager palette with layer-standard features by wiring toolbar buttons
 * and context menu items to dialogs and queries in a native module. Initialize loads that module,
 * registers a callback the native side uses to show standard filter properties, and subscribes to
 * the palette host's first-run event. Buttons and menus are added only when that event fires,
 * because every UI call goes through the static palette host captured there. A
 * layer-name-to-description cache is filled from native code, read when the palette reports a
 * missing description, and has the entry for a layer removed when that layer's standard changes.
 * Strings crossing to native code are BSTRs, which the code frees after copying or passing them.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;
using System.Collections.Specialized;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Windows.Forms;
using System.Drawing;
using System.Resources;

namespace Autodesk.Aec
{
    /// <summary>
    /// Registered with AutoCAD as an extension application, so Initialize and Terminate bracket the
    /// module's lifetime; the menu and toolbar event handlers below run later on the palette's UI
    /// events.
    /// </summary>
    public class AecLayerManagerEx: IExtensionApplication
    {
        /// <summary>
        /// Created on the first GetObject call and then reused for every later icon lookup.
        /// </summary>
        private static System.Resources.ResourceManager rm_;

        /// <summary>
        /// Signature of the callback the native module calls with a filter pointer;
        /// ShowStandardProperties returns 1 when no properties come back and 0 after refreshing the
        /// palette.
        /// </summary>
        delegate Int32 ShowEditor(IntPtr filter);

        [DllImport("AecLayerManagerUI.arx")]
        private static extern IntPtr SetEditorCallback(ShowEditor callback);

        /// <summary>
        /// The native calls that return IntPtr are used by this class as pointer results or BSTR
        /// strings; a zero pointer is treated as failure or "nothing to show".
        /// </summary>
        [DllImport("AecLayerManagerUI.arx")]
        private static extern IntPtr newStdLayerFilterProperties();
        [DllImport("AecLayerManagerUI.arx")]
        private static extern IntPtr stdLayerFilterProperties(IntPtr sf);

        [DllImport("AecLayerManagerUI.arx")]
        private static extern void standardLayerSelectDlg();

        [DllImport("AecLayerManagerUI.arx")]
        private static extern void layerKeyOverridesDlg();

        [DllImport("AecLayerManagerUI.arx")]
        private static extern void layerCreateDlg();

        [DllImport("AecLayerManagerUI.arx")]
        private static extern void layerKeyStyleDlg();

        [DllImport("AecLayerManagerUI.arx")]
        private static extern void saveFilterTreeDlg();

        [DllImport("AecLayerManagerUI.arx")]
        private static extern void loadFilterTreeDlg();
        /// <summary>
        /// Returns the layer's description as a BSTR that the caller must free with
        /// Marshal.FreeBSTR after copying it.
        /// </summary>
        [DllImport("AecLayerManagerUI.arx")]
        private static extern IntPtr getLayerDecription(IntPtr sender);

        [DllImport("AecLayerManagerUI.arx")]
        private static extern int getNumberOfLayerStandards();

        [DllImport("AecLayerManagerUI.arx")]
        private static extern IntPtr getLayerStandardName(int index);

        [DllImport("AecLayerManagerUI.arx")]
        private static extern void setLayerStandardName(IntPtr selectedLayer, IntPtr selectedStandardName);

        [DllImport("AecLayerManagerUI.arx")]
        private static extern IntPtr getStandardNameOfLayer(IntPtr selectedLayer);

        [DllImport("AecLayerManagerUI.arx")]
        private static extern Int32 isLayerNameStandard(IntPtr selectedLayer, IntPtr selectedStandardName);

        /// <summary>
        /// Lazily builds a resource manager keyed on this type and returns the named resource;
        /// callers cast the result to Icon, so a missing or non-icon name fails at the cast.
        /// </summary>
        public static object GetObject(string name)
        {
            if (rm_ == null)
            {
                rm_ = new ResourceManager(typeof(AecLayerManagerEx));
            }
            return rm_.GetObject(name);
        }

        /// <summary>
        /// Layer name to description cache shared by the static and instance handlers; it stays
        /// null until the palette's first-run setup creates it, and
        /// clearAndLoadLayerDescriptionsCollection does nothing while it is null.
        /// </summary>
        static NameValueCollection layerDescriptionsCollection_;
        /// <summary>
        /// Image count before this class adds its icons; the new buttons use it as the base index.
        /// </summary>
        int toolbarImageStripLength = 0;
        Autodesk.AutoCAD.LayerManager.PaletteHost paletteHost_;
        /// <summary>
        /// Static copy of the palette host; getLayerManagerControl reads it, so every UI call in
        /// this class depends on the first-run event having set it.
        /// </summary>
        static Autodesk.AutoCAD.LayerManager.PaletteHost s_PaletteHost_;
        /// <summary>
        /// Holds the delegate passed to native code so it stays referenced and is not
        /// garbage-collected while the native side still keeps the callback.
        /// </summary>
        private ShowEditor editor_;

        #region IExtensionApplication Members

        public void Initialize()
        {
            // The native module must be loaded before any of the DllImport entry points or the
            // callback registration below are used.
            SystemObjects.DynamicLinker.LoadModule("AecLayerManagerUI.arx", false, true);
            // UI customization is deferred to this event because the palette host and its layer
            // manager control are only reachable once it fires.
            Autodesk.AutoCAD.LayerManager.PaletteHost.FirstRunESW += new EventHandler(PaletteHost_FirstRunESW);
            editor_ = ShowStandardProperties;
            SetEditorCallback(editor_);
        }

        public void Terminate()
        {
            // Clears the native callback so it no longer points at this module's delegate once the
            // extension shuts down.
            SetEditorCallback(null);
        }

        #endregion

        /// <summary>
        /// Asks native code for the filter's standard properties; a zero result returns 1 and skips
        /// the refresh, otherwise the palette's filter view is reloaded and 0 is returned.
        /// </summary>
        static Int32 ShowStandardProperties(IntPtr filter)
        {
            IntPtr result = stdLayerFilterProperties(filter);
            if (result == IntPtr.Zero)
            {
                return 1;
            }

            getLayerManagerControl().UpdateLayerManagerRequest(Autodesk.AutoCAD.LayerManager.LayerManagerControl.RestoreType.Filter, false);
            return 0;
        }

        void PaletteHost_FirstRunESW(object sender, EventArgs e)
        {
            // The static copy must be set before initializeACASpecificData runs, since that method
            // reaches the control only through getLayerManagerControl.
            paletteHost_ = (Autodesk.AutoCAD.LayerManager.PaletteHost)sender;
            s_PaletteHost_ = paletteHost_;
            initializeACASpecificData();
        }

        void initializeACASpecificData()
        {
            // tbIndex places the first five buttons and two separators at tree toolbar positions 0
            // to 6; contextMenuIndex inserts the five hidden menu items at tree context menu
            // positions 5 to 9.
            int tbIndex = 0;
            int contextMenuIndex = 5;

            getLayerManagerControl().LayerDescriptionMissing
                += new Autodesk.AutoCAD.LayerManager.LayerDescriptionMissingHandler(missingLayerDescriptions);
            // Captured before adding icons so each button's ImageIndex is an offset from it; for
            // example, with 10 existing images the standards button uses 10, key styles 11, key
            // overrides 12, load 14, save 15, standard filter 16 and create layer 17.
            toolbarImageStripLength = getLayerManagerControl().TreeToolBar.ImageList.Images.Count;

            getLayerManagerControl().TreeToolBar.ImageList.Images.Add((System.Drawing.Icon)GetObject("layer_standard_select"));
            getLayerManagerControl().TreeToolBar.ImageList.Images.Add((System.Drawing.Icon)GetObject("layermanager_layer_key_style"));
            getLayerManagerControl().TreeToolBar.ImageList.Images.Add((System.Drawing.Icon)GetObject("layer_key_override"));
            getLayerManagerControl().TreeToolBar.ImageList.Images.Add((System.Drawing.Icon)GetObject("layermanager_layer_snapshot"));
            getLayerManagerControl().TreeToolBar.ImageList.Images.Add((System.Drawing.Icon)GetObject("struct_catalog_open"));
            getLayerManagerControl().TreeToolBar.ImageList.Images.Add((System.Drawing.Icon)GetObject("save"));
            getLayerManagerControl().TreeToolBar.ImageList.Images.Add((System.Drawing.Icon)GetObject("standards_filter"));
            getLayerManagerControl().TreeToolBar.ImageList.Images.Add((System.Drawing.Icon)GetObject("layermanager_layer_create_from_standard"));
            getLayerManagerControl().TreeToolBar.ImageList.Images.Add((System.Drawing.Icon)GetObject("lm_mainbar9"));

            // Each feature gets a hidden context menu item carrying the Click handler and a
            // toolbar button whose Tag holds that item; every tree toolbar insertion widens the
            // bar by 20.
            Autodesk.AutoCAD.LayerManager.MenuItem layerStandardsMenuItem = new Autodesk.AutoCAD.LayerManager.MenuItem();
            layerStandardsMenuItem.Click += new EventHandler(layerStandards_Click);
            layerStandardsMenuItem.Visible = false;
            layerStandardsMenuItem.Text = LayerManagerStrings.GetString("strLayerStandardsMenu");
            getLayerManagerControl().TreeContextMenu.MenuItems.Add(contextMenuIndex++, layerStandardsMenuItem);

            Autodesk.AutoCAD.LayerManager.ToolBarButton layerStandardsTb = new Autodesk.AutoCAD.LayerManager.ToolBarButton();
            layerStandardsTb.ImageIndex = toolbarImageStripLength;
            layerStandardsTb.ToolTipText = LayerManagerStrings.GetString("strLayerStandards");
            layerStandardsTb.Tag = layerStandardsMenuItem;
            layerStandardsTb.Update += new Autodesk.AutoCAD.LayerManager.UpdateUIHandler(layerStandards_Update);
            getLayerManagerControl().TreeToolBar.Buttons.Insert(tbIndex++, layerStandardsTb);
            getLayerManagerControl().TreeToolBar.Width += 20;

            Autodesk.AutoCAD.LayerManager.MenuItem layerKeyStyleMenuItem = new Autodesk.AutoCAD.LayerManager.MenuItem();
            layerKeyStyleMenuItem.Click += new EventHandler(layerKeyStyles_Click);
            layerKeyStyleMenuItem.Visible = false;
            layerKeyStyleMenuItem.Text = LayerManagerStrings.GetString("strLayerKeyStylesMenu");
            getLayerManagerControl().TreeContextMenu.MenuItems.Add(contextMenuIndex++, layerKeyStyleMenuItem);

            Autodesk.AutoCAD.LayerManager.ToolBarButton layerKeyStylesTb = new Autodesk.AutoCAD.LayerManager.ToolBarButton();
            layerKeyStylesTb.ImageIndex = toolbarImageStripLength + 1;
            layerKeyStylesTb.ToolTipText = LayerManagerStrings.GetString("strLayerKeyStyles");
            layerKeyStylesTb.Update += new Autodesk.AutoCAD.LayerManager.UpdateUIHandler(layerKeyStyles_Update);
            layerKeyStylesTb.Tag = layerKeyStyleMenuItem;
            getLayerManagerControl().TreeToolBar.Buttons.Insert(tbIndex++, layerKeyStylesTb);
            getLayerManagerControl().TreeToolBar.Width += 20;

            Autodesk.AutoCAD.LayerManager.MenuItem layerKeyOverrideMenuItem = new Autodesk.AutoCAD.LayerManager.MenuItem();
            layerKeyOverrideMenuItem.Click += new EventHandler(layerKeyOverrides_Click);
            layerKeyOverrideMenuItem.Visible = false;
            layerKeyOverrideMenuItem.Text = LayerManagerStrings.GetString("strLayerKeyOverridesMenu");
            getLayerManagerControl().TreeContextMenu.MenuItems.Add(contextMenuIndex++, layerKeyOverrideMenuItem);

            Autodesk.AutoCAD.LayerManager.ToolBarButton layerKeyOverrideTb = new Autodesk.AutoCAD.LayerManager.ToolBarButton();
            layerKeyOverrideTb.ImageIndex = toolbarImageStripLength + 2;
            layerKeyOverrideTb.ToolTipText = LayerManagerStrings.GetString("strLayerKeyOverrides");
            layerKeyOverrideTb.Update += new Autodesk.AutoCAD.LayerManager.UpdateUIHandler(layerKeyOverrides_Update);
            layerKeyOverrideTb.Tag = layerKeyOverrideMenuItem;
            getLayerManagerControl().TreeToolBar.Buttons.Insert(tbIndex++, layerKeyOverrideTb);
            getLayerManagerControl().TreeToolBar.Width += 20;

            Autodesk.AutoCAD.LayerManager.MenuItem loadFilterGroupsMenuItem = new Autodesk.AutoCAD.LayerManager.MenuItem();
            loadFilterGroupsMenuItem.Click += new EventHandler(loadFilterGroups_Click);
            loadFilterGroupsMenuItem.Visible = false;
            loadFilterGroupsMenuItem.Text = LayerManagerStrings.GetString("strLoadFilterGroupsMenu");
            getLayerManagerControl().TreeContextMenu.MenuItems.Add(contextMenuIndex++, loadFilterGroupsMenuItem);

            Autodesk.AutoCAD.LayerManager.ToolBarButton loadFilterGroupsTb = new Autodesk.AutoCAD.LayerManager.ToolBarButton();
            loadFilterGroupsTb.ImageIndex = toolbarImageStripLength + 4;
            loadFilterGroupsTb.ToolTipText = LayerManagerStrings.GetString("strLoadFilterGroups");
            loadFilterGroupsTb.Update += new Autodesk.AutoCAD.LayerManager.UpdateUIHandler(loadFilterGroups_Update);
            loadFilterGroupsTb.Tag = loadFilterGroupsMenuItem;
            getLayerManagerControl().TreeToolBar.Buttons.Insert(tbIndex++, loadFilterGroupsTb);
            getLayerManagerControl().TreeToolBar.Width += 20;

            Autodesk.AutoCAD.LayerManager.MenuItem saveFilterGroupsMenuItem = new Autodesk.AutoCAD.LayerManager.MenuItem();
            saveFilterGroupsMenuItem.Click += new EventHandler(saveFilterGroups_Click);
            saveFilterGroupsMenuItem.Visible = false;
            saveFilterGroupsMenuItem.Text = LayerManagerStrings.GetString("strSaveFilterGroupsMenu");
            getLayerManagerControl().TreeContextMenu.MenuItems.Add(contextMenuIndex++, saveFilterGroupsMenuItem);

            Autodesk.AutoCAD.LayerManager.ToolBarButton saveFilterGroupsTb = new Autodesk.AutoCAD.LayerManager.ToolBarButton();
            saveFilterGroupsTb.ImageIndex = toolbarImageStripLength + 5;
            saveFilterGroupsTb.ToolTipText = LayerManagerStrings.GetString("strSaveFilterGroups");
            saveFilterGroupsTb.Update += new Autodesk.AutoCAD.LayerManager.UpdateUIHandler(saveFilterGroups_Update);
            saveFilterGroupsTb.Tag = saveFilterGroupsMenuItem;
            getLayerManagerControl().TreeToolBar.Buttons.Insert(tbIndex++, saveFilterGroupsTb);
            getLayerManagerControl().TreeToolBar.Width += 20;

            //add separator
            Autodesk.AutoCAD.LayerManager.ToolBarButton treeBarSeparator = new Autodesk.AutoCAD.LayerManager.ToolBarButton();
            treeBarSeparator.Style = ToolBarButtonStyle.Separator;
            getLayerManagerControl().TreeToolBar.Buttons.Insert(tbIndex++, treeBarSeparator);
            getLayerManagerControl().TreeToolBar.Width += 20;

            Autodesk.AutoCAD.LayerManager.ToolBarButton treeBarSeparator2 = new Autodesk.AutoCAD.LayerManager.ToolBarButton();
            treeBarSeparator2.Style = ToolBarButtonStyle.Separator;
            getLayerManagerControl().TreeToolBar.Buttons.Insert(tbIndex++, treeBarSeparator2);
            getLayerManagerControl().TreeToolBar.Width += 20;

            Autodesk.AutoCAD.LayerManager.MenuItem standardFilterMenuItem = new Autodesk.AutoCAD.LayerManager.MenuItem();
            standardFilterMenuItem.Click += new EventHandler(standardFilter_Click);
            standardFilterMenuItem.Update += new Autodesk.AutoCAD.LayerManager.UpdateUIHandler(standardFilter_Update);
            standardFilterMenuItem.Text = LayerManagerStrings.GetString("strNewStandardFilterMenu");
            // contextMenuIndex is 10 after the five increments above, so this item goes in at
            // position 12.
            getLayerManagerControl().TreeContextMenu.MenuItems.Add(contextMenuIndex + 2, standardFilterMenuItem);

            Autodesk.AutoCAD.LayerManager.MenuItem layerByStandardMenuItem = new Autodesk.AutoCAD.LayerManager.MenuItem();
            layerByStandardMenuItem.Click += new EventHandler(addLayerByStandard_Click);
            layerByStandardMenuItem.Text = LayerManagerStrings.GetString("strNewStandardLayerMenu");
            getLayerManagerControl().ListContextMenu.MenuItems.Add(5, layerByStandardMenuItem);

            Autodesk.AutoCAD.LayerManager.ToolBarButton standardFilterTb = new Autodesk.AutoCAD.LayerManager.ToolBarButton();
            standardFilterTb.ImageIndex = toolbarImageStripLength + 6;
            standardFilterTb.ToolTipText = LayerManagerStrings.GetString("strNewStandardFilter");
            standardFilterTb.Tag = standardFilterMenuItem;
            // Inserted two positions before the end of the tree toolbar buttons rather than at
            // tbIndex.
            getLayerManagerControl().TreeToolBar.Buttons.Insert(getLayerManagerControl().TreeToolBar.Buttons.Count - 2, standardFilterTb);
            getLayerManagerControl().TreeToolBar.Width += 20;

            Autodesk.AutoCAD.LayerManager.ToolBarButton layerByStandardTb = new Autodesk.AutoCAD.LayerManager.ToolBarButton();
            layerByStandardTb.ImageIndex = toolbarImageStripLength + 7;
            layerByStandardTb.ToolTipText = LayerManagerStrings.GetString("strNewStandardLayer");
            layerByStandardTb.Tag = layerByStandardMenuItem;
            layerByStandardTb.Update += new Autodesk.AutoCAD.LayerManager.UpdateUIHandler(addLayerByStandard_Update);
            getLayerManagerControl().ListToolBar.Buttons.Insert(1, layerByStandardTb);
            // The list toolbar grows by 25, so the status bar is shifted right and narrowed by the
            // same 25 to keep its right edge in place.
            getLayerManagerControl().ListToolBar.Width += 25;
            getLayerManagerControl().ListStatusBar.Left += 25;
            getLayerManagerControl().ListStatusBar.Width -= 25;

            Autodesk.AutoCAD.LayerManager.MenuItem setLayerStandardMenuItem = new Autodesk.AutoCAD.LayerManager.MenuItem();
            setLayerStandardMenuItem.Text = LayerManagerStrings.GetString("strChangeLayerStandardMenu");
            // Select rebuilds this item's submenu from the current layer standards each time it is
            // opened.
            setLayerStandardMenuItem.Select += new EventHandler(createLayerStandardList_Select);
            setLayerStandardMenuItem.Update += new Autodesk.AutoCAD.LayerManager.UpdateUIHandler(layerStandardList_Update);
            getLayerManagerControl().ListContextMenu.MenuItems.Add(6, setLayerStandardMenuItem);

            // Placeholder child so the item starts out with a submenu;
            // createLayerStandardList_Select removes it before adding the real entries.
            Autodesk.AutoCAD.LayerManager.MenuItem tempItem = new Autodesk.AutoCAD.LayerManager.MenuItem();
            tempItem.Text = "TempItem";
            setLayerStandardMenuItem.MenuItems.Add(tempItem); ;
            // The cache must exist before the load call, which does nothing while the field is
            // null.
            layerDescriptionsCollection_ = new System.Collections.Specialized.NameValueCollection();
            clearAndLoadLayerDescriptionsCollection();
        }

        /// <summary>
        /// Clears the cache, then walks every layer table record in the current database and stores
        /// each layer's native description under its name, freeing each BSTR after copying it.
        /// </summary>
        void clearAndLoadLayerDescriptionsCollection()
        {
            if (layerDescriptionsCollection_ != null)
            {
                Autodesk.AutoCAD.DatabaseServices.Database db;
                db = getCurrentDb();
                Autodesk.AutoCAD.DatabaseServices.TransactionManager tm = db.TransactionManager;

                Transaction transTop = db.TransactionManager.StartTransaction();

                LayerTable lt = (LayerTable)tm.GetObject(db.LayerTableId, OpenMode.ForRead, false);
                layerDescriptionsCollection_.Clear();

                foreach (ObjectId id in lt)
                {
                    LayerTableRecord ltr = (LayerTableRecord)tm.GetObject(id, OpenMode.ForRead, false);
                    IntPtr result = getLayerDecription(ltr.UnmanagedObject);
                    if (result == IntPtr.Zero)
                    {
                        // A zero pointer ends the whole scan, so layers after this one stay out of
                        // the cache until missingLayerDescriptions fetches them one at a time.
                        break;
                    }
                    layerDescriptionsCollection_.Add(ltr.Name, Marshal.PtrToStringBSTR(result));
                    Marshal.FreeBSTR(result);
                }
                transTop.Commit();
            }
        }

        /// <summary>
        /// Builds one submenu entry per layer standard for the focused layer, checking its current
        /// standard and disabling standards that layer's name does not satisfy.
        /// </summary>
        void createLayerStandardList_Select(object sender, EventArgs e)
        {

            // Entries from the previous opening (or the placeholder) are removed first so
            // standards are not listed twice.
            if (((Autodesk.AutoCAD.LayerManager.MenuItem)sender).IsParent)
            {
                while (((Autodesk.AutoCAD.LayerManager.MenuItem)sender).MenuItems.Count > 0)
                {
                    ((Autodesk.AutoCAD.LayerManager.MenuItem)sender).MenuItems.RemoveAt(0);
                }
            }
            try
            {
                // Any exception from here on is swallowed by the catch below, leaving the submenu
                // with whatever entries were added before it.
                ObjectId id = getLayerManagerControl().GetLayerIdInFocus();
                if (!id.IsValid)
                {
                    return;
                }
                Autodesk.AutoCAD.DatabaseServices.Database db;
                db = getLayerManagerControl().LayerViewManager.CurrentDatabase;
                Autodesk.AutoCAD.DatabaseServices.TransactionManager tm = db.TransactionManager;

                Transaction transTop = db.TransactionManager.StartTransaction();

                LayerTable lt = (LayerTable)tm.GetObject(db.LayerTableId, OpenMode.ForRead, false);
                LayerTableRecord ltr = (LayerTableRecord)tm.GetObject(id, OpenMode.ForRead, false);
                IntPtr npSelectedStandardName = getStandardNameOfLayer(ltr.UnmanagedObject);
                if (npSelectedStandardName == IntPtr.Zero)
                {
                    transTop.Abort();
                    return;
                }
                String selectedStandardName = Marshal.PtrToStringBSTR(npSelectedStandardName);
                Marshal.FreeBSTR(npSelectedStandardName);
                bool found = false;
                // found stays false for an empty standard name, so no entry is checked even if a
                // standard's name compares equal to it.
                if (selectedStandardName.Length != 0)
                {
                    found = true;
                }

                int nLayerStandards = getNumberOfLayerStandards();
                if (nLayerStandards == 0)
                {
                    transTop.Abort();
                    return;
                }
                // The loop runs over indexes 0 to nLayerStandards minus 1; a null pointer at any index ends the
                // method and leaves only the entries built so far.
                for (int i = 0; i < nLayerStandards; i++)
                {
                    String LayerStandardName;
                    IntPtr npLayerStandardName = getLayerStandardName(i);
                    if (npLayerStandardName == IntPtr.Zero)
                    {
                        transTop.Abort();
                        return;
                    }
                    LayerStandardName = Marshal.PtrToStringBSTR(npLayerStandardName);

                    Autodesk.AutoCAD.LayerManager.MenuItem menuItem = new Autodesk.AutoCAD.LayerManager.MenuItem();

                    if (LayerStandardName.Equals(selectedStandardName))
                    {
                        if (found)
                        {
                            menuItem.Checked = true;
                        }
                    }

                    IntPtr npTemp = Marshal.StringToBSTR(LayerStandardName);
                    int retValue = isLayerNameStandard(ltr.UnmanagedObject,npTemp);
                    Marshal.FreeBSTR(npTemp);
                    // Only a return of exactly 1 enables the entry; 0 or any other value disables
                    // it.
                    if (retValue != 1)
                    {
                        menuItem.Enabled = false;
                    }
                    else
                    {
                        menuItem.Enabled = true;
                    }

                    menuItem.Text = LayerStandardName;
                    // Each entry's Click passes the entry's Text back as the chosen standard name.
                    menuItem.Click += new EventHandler(createLayerStandardList_Click);
                    ((Autodesk.AutoCAD.LayerManager.MenuItem)sender).MenuItems.Add(menuItem);
                    Marshal.FreeBSTR(npLayerStandardName);
                }
                transTop.Commit();
            }
            catch
            {
                return;
            }
        }

        /// <summary>
        /// Applies the clicked standard name to the focused layer through native code, taking the
        /// name from the menu entry's text.
        /// </summary>
        void createLayerStandardList_Click(object sender, EventArgs e)
        {
            String selectedStandardName;
            selectedStandardName = ((Autodesk.AutoCAD.LayerManager.MenuItem)sender).Text;

            Autodesk.AutoCAD.DatabaseServices.Database db;
            db = getLayerManagerControl().LayerViewManager.CurrentDatabase;
            Autodesk.AutoCAD.DatabaseServices.TransactionManager tm = db.TransactionManager;

            Transaction transTop = db.TransactionManager.StartTransaction();

            LayerTable lt = (LayerTable)tm.GetObject(db.LayerTableId, OpenMode.ForRead, false);

            ObjectId id = getLayerManagerControl().GetLayerIdInFocus();
            if (!id.IsValid)
            {
                transTop.Abort();
                return;
            }

            LayerTableRecord ltr = null;
            try
            {
                ltr = (LayerTableRecord)tm.GetObject(id, OpenMode.ForRead, false);
            }
            catch (IndexOutOfRangeException)
            {
                transTop.Abort();
                return;

            }

            if (ltr == null)
            {
                transTop.Abort();
                return;
            }

            if (layerDescriptionsCollection_ != null)
            {
                String name = ltr.Name;
                if (name != null)
                {
                    // The cached description is dropped so the next missing-description request
                    // fetches it again from native code after the standard changes.
                    layerDescriptionsCollection_.Remove(name);
                }
            }
            IntPtr npTemp = Marshal.StringToBSTR(selectedStandardName);
            setLayerStandardName(ltr.UnmanagedObject, npTemp);
            Marshal.FreeBSTR(npTemp);
            transTop.Commit();
        }

        /// <summary>
        /// Starts disabled so that an IndexOutOfRangeException from the focus lookup leaves the
        /// menu item disabled.
        /// </summary>
        void layerStandardList_Update(object sender, Autodesk.AutoCAD.LayerManager.UpdateUIEventArgs e)
        {
            try
            {
                e.Enabled = false;
                if (getLayerManagerControl().GetLayerIdInFocus().IsValid)
                {
                    e.Enabled = true;
                }
            }
            catch (IndexOutOfRangeException)
            {
            }
        }

        /// <summary>
        /// Serves a layer's description from the cache, or fetches it from native code and caches
        /// it; a zero native result returns without calling SetDescription.
        /// </summary>
        void missingLayerDescriptions(object sender, Autodesk.AutoCAD.LayerManager.LayerDescriptionMissingEventArgs e)
        {
            String description = null;
            String name = null;
            // The sender is expected to be the LayerTableRecord; if it is null, SetDescription is
            // called with null.
            Autodesk.AutoCAD.DatabaseServices.LayerTableRecord ltr = (Autodesk.AutoCAD.DatabaseServices.LayerTableRecord)sender;
            if (ltr != null)
            {
                if (layerDescriptionsCollection_ != null)
                {
                    name = ltr.Name;
                    if (name != null)
                    {
                        // NameValueCollection.Get returns null for an absent name, which sends the
                        // lookup to native code below.
                        description = layerDescriptionsCollection_.Get(name);
                    }
                }
                if (description == null)
                {
                    IntPtr npDescription = getLayerDecription(ltr.UnmanagedObject);
                    if (npDescription == IntPtr.Zero)
                    {
                        return;
                    }
                    description = Marshal.PtrToStringBSTR(npDescription);
                    layerDescriptionsCollection_.Add(ltr.Name, description);
                    Marshal.FreeBSTR(npDescription);
                }
            }
            e.SetDescription(description);
        }

        void layerStandards_Click(object sender, EventArgs e)
        {
            standardLayerSelectDlg();
            // Reloads the whole cache after the dialog so descriptions are re-read from native
            // code.
            clearAndLoadLayerDescriptionsCollection();
        }

        /// <summary>
        /// The standards button and the other always-enabled features below set Enabled to true
        /// unconditionally.
        /// </summary>
        void layerStandards_Update(object sender, Autodesk.AutoCAD.LayerManager.UpdateUIEventArgs e)
        {
            e.Enabled = true;
        }

        Autodesk.AutoCAD.DatabaseServices.Database getCurrentDb()
        {
            Autodesk.AutoCAD.DatabaseServices.Database db;
            db = getLayerManagerControl().LayerViewManager.CurrentDatabase;
            return db;

        }

        /// <summary>
        /// Returns the palette's layer manager control, or null before the first-run event has
        /// stored the palette host.
        /// </summary>
        static Autodesk.AutoCAD.LayerManager.LayerManagerControl getLayerManagerControl()
        {
            Autodesk.AutoCAD.LayerManager.LayerManagerControl layerManagerControl = null;
            if (s_PaletteHost_ != null)
            {
                layerManagerControl = s_PaletteHost_.LayerManagerControl;
            }
            return layerManagerControl;
        }

        void standardFilter_Click(object sender, EventArgs e)
        {
            // Subscribed before the native dialog runs so xrecord updates it produces can trigger
            // a layer manager refresh.
            getLayerManagerControl().DbObjectUpdated += new EventHandler<Autodesk.AutoCAD.LayerManager.LayerManagerControl.DbObjectUpdatedEventArgs>(AecLayerManagerEx_DbObjectUpdated);
            newStdLayerFilterProperties();
        }

        /// <summary>
        /// Requests a palette refresh only for xrecords whose data begins with a Bool value
        /// followed by the text AcLyAecStandardsFilter; for example, a buffer of one value, or one
        /// whose second value is other text, leaves the flag untouched.
        /// </summary>
        void AecLayerManagerEx_DbObjectUpdated(object sender, Autodesk.AutoCAD.LayerManager.LayerManagerControl.DbObjectUpdatedEventArgs e)
        {
            Autodesk.AutoCAD.DatabaseServices.Xrecord xrecord = sender as Autodesk.AutoCAD.DatabaseServices.Xrecord;
            if (null != xrecord && null != xrecord.Data)
            {
                // The using block disposes the result buffer obtained from the xrecord once its
                // values are copied into the array.
                using (Autodesk.AutoCAD.DatabaseServices.ResultBuffer rb = xrecord.Data)
                {
                    Autodesk.AutoCAD.DatabaseServices.TypedValue[] values = rb.AsArray();
                    if (values.Length > 1 &&
                        values[0].TypeCode == (int)Autodesk.AutoCAD.DatabaseServices.DxfCode.Bool &&
                        values[1].TypeCode == (int)Autodesk.AutoCAD.DatabaseServices.DxfCode.Text &&
                        (string)values[1].Value == "AcLyAecStandardsFilter")
                    {
                        e.UpdateLayerManager = true;
                    }
                }
            }
        }

        void standardFilter_Update(object sender, Autodesk.AutoCAD.LayerManager.UpdateUIEventArgs e)
        {
            // New standard filters are offered only when the current filter allows nested filters.
            if (getLayerManagerControl().LayerViewManager.CurrentFilter.AllowNested)
            {
                e.Enabled = true;
            }
            else
            {
                e.Enabled = false;
            }
        }

        void addLayerByStandard_Click(object sender, EventArgs e)
        {
            layerCreateDlg();
        }

        void addLayerByStandard_Update(object sender, Autodesk.AutoCAD.LayerManager.UpdateUIEventArgs e)
        {
            e.Enabled = true;
        }

        void layerKeyStyles_Click(object sender, EventArgs e)
        {
            layerKeyStyleDlg();
        }

        void layerKeyStyles_Update(object sender, Autodesk.AutoCAD.LayerManager.UpdateUIEventArgs e)
        {
            e.Enabled = true;
        }

        void layerKeyOverrides_Click(object sender, EventArgs e)
        {
            layerKeyOverridesDlg();
        }

        void layerKeyOverrides_Update(object sender, Autodesk.AutoCAD.LayerManager.UpdateUIEventArgs e)
        {
            e.Enabled = true;
        }

        void loadFilterGroups_Click(object sender, EventArgs e)
        {
            // Subscribed before the dialog so any database object update afterwards asks the
            // palette to refresh.
            getLayerManagerControl().DbObjectUpdated += new EventHandler<Autodesk.AutoCAD.LayerManager.LayerManagerControl.DbObjectUpdatedEventArgs>(AecLayerManagerEx_FilterLoaded);
            loadFilterTreeDlg();
        }

        /// <summary>
        /// Unlike the standards-filter handler, this one requests a refresh for every update
        /// without inspecting the sender.
        /// </summary>
        void AecLayerManagerEx_FilterLoaded(object sender, Autodesk.AutoCAD.LayerManager.LayerManagerControl.DbObjectUpdatedEventArgs e)
        {
            e.UpdateLayerManager = true;
        }

        void loadFilterGroups_Update(object sender, Autodesk.AutoCAD.LayerManager.UpdateUIEventArgs e)
        {
            e.Enabled = true;
        }

        void saveFilterGroups_Click(object sender, EventArgs e)
        {
            saveFilterTreeDlg();
        }

        void saveFilterGroups_Update(object sender, Autodesk.AutoCAD.LayerManager.UpdateUIEventArgs e)
        {
            e.Enabled = true;
        }
    }
}
