/*
 * A dialog that lets the user view, import, export and delete the button images of each loaded
 * customization document. Construction wraps every document in a PerDocData, which copies the
 * document's loose image cache into a sandbox table and its packaged images into a second table.
 * Import and delete only write CachedImage entries flagged Add or Delete into the sandbox of the
 * document chosen in the combo box, and Populate rebuilds the list view from the packaged images
 * merged with that sandbox. OK pushes every document's sandbox into its real loose cache and into
 * BitmapCache through SyncLooseImageCache. Cancel just closes the dialog, so sandbox edits are
 * dropped.
 */
#region Includes

using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using System.Windows.Threading;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Windows;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Internal;
using Autodesk.AutoCAD.Customization;
using Autodesk.AutoCAD.Runtime;

using Autodesk.Windows;

#endregion

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Every handler below acts on _activeDocument, the PerDocData behind the row selected in the
    /// combo box.
    /// </summary>
    internal class ImageManager : System.Windows.Forms.Form
    {
        #region PerDocData

        /// <summary>
        /// Working copy of one customization document's images. LooseImagesSandbox maps a reference
        /// name to a CustWrap.CachedImage, and PackageImages holds MenuPackage.ImageInfo values.
        /// </summary>
        private class PerDocData
        {
            /// <summary>
            /// Chooses which table ContainsImage searches: Package searches only PackageImages,
            /// Cache searches only the sandbox, and Both searches the sandbox first, then the
            /// packaged images.
            /// </summary>
            public enum ImageType
            {
                Package = 0,
                Cache,
                Both
            }

            /// <summary>
            /// Both tables are copied once here, so later changes made to the document's caches
            /// outside this dialog are not seen by this object.
            /// </summary>
            public PerDocData(Document doc)
            {
                if (doc == null)
                    throw new ArgumentNullException();

                this.Document = doc;

                // The new Hashtable is a separate table. Adding or replacing keys in it leaves the
                // document's own loose cache untouched until SyncLooseImageCache merges it back.
                LooseImagesSandbox = new Hashtable(doc.CUIFile.GetCUI().LooseImageCache);
                PackageImages = new Hashtable(doc.CUIFile.GetCUI().PackagedImages);
            }

            public Document Document
            {
                get; private set;
            }

            public Hashtable LooseImagesSandbox
            {
                get; private set;
            }

            public Hashtable PackageImages
            {
                get; private set;
            }

            /// <summary>
            /// Text shown in the combo box: the localized pattern receives the menu group name as
            /// its first argument and the file name as its second.
            /// </summary>
            public string DisplayName
            {
                get
                {
                    string fileName = System.IO.Path.GetFileName(Document.Filename);
                    string groupName = Document.CUIFile.MenuGroup.Name;

                    return string.Format(LocalAPIResources.GetString("IM_COMBO_ITEM_NAME"), groupName, fileName);
                }
            }

            /// <summary>
            /// Drives whether Import and Delete are enabled. The enterprise customization document
            /// always counts as read-only; any other document follows its file's read-only
            /// attribute.
            /// </summary>
            public bool ReadOnly
            {
                get
                {
                    if (Document == Document.EnterpriseCUIDoc)
                        return true;

                    return new System.IO.FileInfo(Document.Filename).IsReadOnly;
                }
            }

            /// <summary>
            /// Returns false for a null or empty name. The sandbox lookup is a plain Hashtable key
            /// match, while the packaged lookup compares names ignoring case. A sandbox entry
            /// flagged Delete still counts as present, so a deleted name cannot be reused in the
            /// same session.
            /// </summary>
            public bool ContainsImage(string image, ImageType t)
            {
                if (string.IsNullOrEmpty(image))
                    return false;

                if (t != ImageType.Package)
                {
                    if (LooseImagesSandbox.ContainsKey(image))
                        return true;
                }

                if (t != ImageType.Cache)
                {
                    if (PackageImages != null)
                    {
                        foreach (MenuPackage.ImageInfo info in PackageImages.Values)
                        {
                            if (string.Compare(info.Name, image, true) == 0)
                            {
                                return true;
                            }
                        }
                    }
                }

                return false;
            }

            /// <summary>
            /// Reduces the argument to a file name, so "C:\icons\a.bmp" becomes "a.bmp". It then
            /// scans only the first macro group for macros whose small or large image matches,
            /// ignoring case. Returns null for null or empty input; otherwise it returns a list,
            /// which may be empty.
            /// </summary>
            public ArrayList GetReferencedMacrosForImage(string image)
            {
                if (string.IsNullOrEmpty(image))
                    return null;

                FileInfo fi = new FileInfo(image);
                image = fi.Name;    // we are using short name to reference images
                ArrayList macroList = new ArrayList();

                foreach (MenuMacro mm in Document.CUIFile.MenuGroup.MacroGroups[0].MenuMacros)
                {
                    if (string.Compare(image, mm.macro.SmallImage, true) == 0 || string.Compare(image, mm.macro.LargeImage, true) == 0)
                    {
                        macroList.Add(mm);
                    }
                }

                return macroList;
            }

            /// <summary>
            /// Merges the sandbox into the document's real loose cache. For a key already in the
            /// cache, only the Action is copied; a key not yet there gets the sandbox's own
            /// CachedImage object. Delete entries also clear matching macro image references and
            /// leave BitmapCache, while Add entries are loaded into BitmapCache.
            /// </summary>
            internal void SyncLooseImageCache()
            {
                Hashtable ht = Document.CUIFile.GetCUI().LooseImageCache;
                Hashtable sandbox = LooseImagesSandbox;

                bool somethingChanged = false;
                // The loop only reads the sandbox and writes to the other table, so changing ht
                // inside it does not disturb this enumeration.
                foreach (string refName in sandbox.Keys)
                {
                    CustWrap.CachedImage sandboxCachedImage = sandbox[refName] as CustWrap.CachedImage;
                    if (ht.ContainsKey(refName))
                    {
                        CustWrap.CachedImage cachedImage = ht[refName] as CustWrap.CachedImage;
                        if (cachedImage.Action != sandboxCachedImage.Action)
                        {
                            somethingChanged = true;
                            cachedImage.Action = sandboxCachedImage.Action;
                        }
                    }
                    else
                    {
                        somethingChanged = true;
                        ht[refName] = sandboxCachedImage;
                    }

                    // This clean-up runs for every Delete entry, whether or not its Action changed
                    // in this merge.
                    if (sandboxCachedImage.Action == CustWrap.CachedImage.ActionType.Delete)
                    {
                        // 006/07/20, someone deletes all of the reference but hasn't deleted the
                        //             image itself. This is the last chance for him/her, if
                        //             he/she doesn't clean up now, it is his/her fault.
                        ArrayList macroList = GetReferencedMacrosForImage(refName);
                        if (macroList != null)
                        {
                            foreach (MenuMacro mm in macroList)
                            {
                                if (string.Compare(mm.macro.SmallImage, refName, true) == 0)
                                    mm.macro.SmallImage = null;

                                if (string.Compare(mm.macro.LargeImage, refName, true) == 0)
                                    mm.macro.LargeImage = null;
                            }
                        }

                        // 2006/07/24, if this image is being removed from the cache, need to
                        // take it out of the image list.
                        if (BitmapCache.HasResourceId(refName))
                        {
                            BitmapCache.RemoveImage(refName);
                        }
                    }
                    else if (sandboxCachedImage.Action == CustWrap.CachedImage.ActionType.Add)
                    {
                        // 2006/07/24, if this image is being added to the cache, need to
                        // add it to the image list
                        if (!BitmapCache.HasResourceId(refName))
                        {
                            // The bitmap is taken from the CachedImage first. If that is null, it
                            // is loaded from PathName; a file that fails to load skips only the
                            // BitmapCache step, because the entry was already merged into ht
                            // above.
                            Bitmap image = sandboxCachedImage.Bitmap;
                            if (image == null)
                            {
                                try
                                {
                                    image = new Bitmap(sandboxCachedImage.PathName);
                                }
                                catch (System.Exception)
                                {
                                    image = null;
                                    // AutoCAD can't open
                                    continue;
                                }
                            }

                            BitmapCache.AddImage(image, refName);
                        }
                    }
                }

                // The header flag, the MNR rebuild and the button image list are only refreshed
                // when an entry was added or an action changed.
                if (somethingChanged)
                {
                    Document.CUIFile.SetHeaderSectionIsModified();
                    Document.CUIFile.SetMNRRebuildRequired();
                    // AutoCAD needs to build a bigger image list for menu buttons, so..
                    ButtonControl.Instance.SetImageList(BitmapCache.ImageList, BitmapCache.ResourceIds);
                }
            }
        }

        #endregion

        #region ListItemComparer

        /// <summary>
        /// Sorts list view rows by the column chosen in imageListView_HandleColumnClick. A null
        /// sorts before a non-null object, and a pair that is not both ListViewItems compares
        /// equal.
        /// </summary>
        private class ListItemComparer : IComparer
        {
            public enum SortBy
            {
                Name = 0,
                Dimension,
                Reference
            }
            public SortBy SortTag
            {
                get;
                set;
            }
            public SortOrder Order
            {
                get;
                set;
            }
            public ListItemComparer()
            {
                SortTag = SortBy.Name;
                Order = SortOrder.Ascending;
            }
            public int Compare(object x, object y)
            {
                if (x == null && y == null) return 0;
                if (x == null || y == null)
                {
                    if (x != null)
                        return 1;
                    return -1;
                }

                if (x is ListViewItem && y is ListViewItem)
                {
                    int ret = 0; //result.  -1 = x before y, 0 = equal, and 1 = x after y
                    ListViewItem item1 = x as ListViewItem;
                    ListViewItem item2 = y as ListViewItem;

                    // SubItems[1] is the name column, following the order Populate uses: icon,
                    // name, dimension, references. The comparison is case-sensitive.
                    if (SortTag == SortBy.Name)
                    {
                        // sort by file name
                        ret = string.Compare(item1.SubItems[1].Text, item2.SubItems[1].Text);
                    }
                    else if (SortTag == SortBy.Dimension)
                    {
                        // width first and height, original height does not carry that much
                        // weight in the sorting.
                        MenuPackage.ImageInfo info1 = item1.Tag as MenuPackage.ImageInfo;
                        // A row whose Tag is not an ImageInfo sorts first. If either bitmap is
                        // null the result stays 0. Example: 16x16 against 32x16 gives -1 by width;
                        // 16x32 against 16x16 has equal width and gives 1 by height.
                        MenuPackage.ImageInfo info2 = item2.Tag as MenuPackage.ImageInfo;
                        if (info1 == null && info2 == null)
                            ret = 0;
                        else if (info1 == null || info2 == null)
                            ret = info1 == null ? -1 : 1;
                        else
                        {
                            Bitmap bitmap1 = info1.Bitmap;
                            Bitmap bitmap2 = info2.Bitmap;
                            if (bitmap1 != null && bitmap2 != null)
                            {
                                if (bitmap1.Width > bitmap2.Width)
                                    ret = 1;
                                else if (bitmap1.Width < bitmap2.Width)
                                    ret = -1;
                                else if (bitmap1.Height > bitmap2.Height)
                                    ret = 1;
                                else if (bitmap1.Height < bitmap2.Height)
                                    ret = -1;
                                else
                                    ret = 0;
                            }
                        }
                    }
                    else if (SortTag == SortBy.Reference)
                    {
                        // Sorts the comma-joined macro names as plain text, not by the number of
                        // references.
                        ret = string.Compare(item1.SubItems[3].Text, item2.SubItems[3].Text);
                    }

                    // The comparer applies the order itself, so Order must be kept in step with
                    // the list view's Sorting.
                    return Order == SortOrder.Ascending ? ret : -ret;
                }

                return 0;
            }
        }

        #endregion

        #region Properties
        /// <summary>
        /// Number of macro names the delete dialog lists before it appends one IM_ETC line.
        /// </summary>
        private const int CommandListDisplayLimit = 4;
        /// <summary>
        /// Compared with the value TaskDialog.Show returns in import and delete.
        /// </summary>
        private const int TaskDialogResultCancel = 2;
        private const int TaskDialogResultAccept = 1001;

        /// <summary>
        /// Set by ImageListView_HandleCUIChange from the selected combo row; stays null until
        /// InitCombo selects an entry.
        /// </summary>
        private ImageManager.PerDocData _activeDocument;
        #endregion Properties

        #region Constructors

        /// <summary>
        /// InitializeComponent must run first, because selecting a combo row runs the handler that
        /// fills the list view and enables buttons.
        /// </summary>
        public ImageManager(Document docToDisplay)
        {
            InitializeComponent();

            InitCombo(docToDisplay);
        }
        #endregion

        #region Dispose

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion Dispose

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ImageManager));
            this._imageListView = new System.Windows.Forms.ListView();
            this._columnIcons = new System.Windows.Forms.ColumnHeader();
            this._columnName = new System.Windows.Forms.ColumnHeader();
            this._columnDimension = new System.Windows.Forms.ColumnHeader();
            this._columnReference = new System.Windows.Forms.ColumnHeader();
            this._contextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this._exportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._deleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this._buttonImport = new System.Windows.Forms.Button();
            this._buttonExport = new System.Windows.Forms.Button();
            this._buttonDelete = new System.Windows.Forms.Button();
            this._buttonHelp = new System.Windows.Forms.Button();
            this._buttonCancel = new System.Windows.Forms.Button();
            this._buttonOK = new System.Windows.Forms.Button();
            this._comboBoxMenus = new SeparatorComboBox();
            this._groupPreview = new System.Windows.Forms.GroupBox();
            this._contextMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // imageListView
            // 
            this._imageListView.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this._imageListView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this._columnIcons,
            this._columnName,
            this._columnDimension,
            this._columnReference});
            this._imageListView.ContextMenuStrip = this._contextMenu;
            this._imageListView.FullRowSelect = true;
            this._imageListView.HideSelection = false;
            this._imageListView.Location = new System.Drawing.Point(13, 41);
            this._imageListView.Name = "_imageListView";
            this._imageListView.Size = new System.Drawing.Size(457, 265);
            this._imageListView.ListViewItemSorter = new ListItemComparer();
            this._imageListView.Sorting = SortOrder.Ascending;
            this._imageListView.ColumnClick += new ColumnClickEventHandler(imageListView_HandleColumnClick);
            this._imageListView.TabIndex = 2;
            this._imageListView.ShowItemToolTips = true;
            this._imageListView.UseCompatibleStateImageBehavior = false;
            this._imageListView.View = System.Windows.Forms.View.Details;
            this._imageListView.ItemSelectionChanged += new System.Windows.Forms.ListViewItemSelectionChangedEventHandler(this.imageListView_HandleListViewItemSelectionChanged);
            // 
            // columnIcons
            // 
            this._columnIcons.Text = "";
            this._columnIcons.Width = 25;
            // 
            // columnName
            // 
            this._columnName.Text = LocalResources.GetString("IM_LV_Col_Name");
            this._columnName.Width = 140;
            // 
            // columnDimension
            // 
            this._columnDimension.Text = LocalResources.GetString("IM_LV_Col_Dimensions");
            this._columnDimension.Width = 70;
            // 
            // columnReference
            // 
            this._columnReference.Text = LocalResources.GetString("IM_LV_Col_ReferencedBy");
            this._columnReference.Width = 200;
            // 
            // _contextMenu
            // 
            this._contextMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this._exportToolStripMenuItem,
            this._deleteToolStripMenuItem});
            this._contextMenu.Name = "_contextMenu";
            this._contextMenu.Size = new System.Drawing.Size(117, 48);
            // 
            // _exportToolStripMenuItem
            // 
            this._exportToolStripMenuItem.Name = "_exportToolStripMenuItem";
            this._exportToolStripMenuItem.Size = new System.Drawing.Size(116, 22);
            this._exportToolStripMenuItem.Text = LocalResources.GetString("IM_Export");
            this._exportToolStripMenuItem.Click += new System.EventHandler(this.buttonExport_Click);
            // 
            // _deleteToolStripMenuItem
            // 
            this._deleteToolStripMenuItem.Name = "_deleteToolStripMenuItem";
            this._deleteToolStripMenuItem.Size = new System.Drawing.Size(116, 22);
            this._deleteToolStripMenuItem.Text = LocalResources.GetString("IM_Delete");
            this._deleteToolStripMenuItem.Click += new System.EventHandler(this.buttonDelete_Click);
            // 
            // buttonImport
            // 
            this._buttonImport.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonImport.Location = new System.Drawing.Point(476, 12);
            this._buttonImport.Name = "_buttonImport";
            this._buttonImport.Size = new System.Drawing.Size(75, 23);
            this._buttonImport.TabIndex = 3;
            this._buttonImport.Text = LocalResources.GetString("IM_Import");
            this._buttonImport.UseVisualStyleBackColor = true;
            this._buttonImport.Click += new System.EventHandler(this.buttonImport_Click);
            // 
            // buttonExport
            // 
            this._buttonExport.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonExport.Location = new System.Drawing.Point(476, 41);
            this._buttonExport.Name = "_buttonExport";
            this._buttonExport.Size = new System.Drawing.Size(75, 23);
            this._buttonExport.TabIndex = 4;
            this._buttonExport.Text = LocalResources.GetString("IM_Export");
            this._buttonExport.UseVisualStyleBackColor = true;
            this._buttonExport.Click += new System.EventHandler(this.buttonExport_Click);
            // 
            // buttonDelete
            // 
            this._buttonDelete.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonDelete.Location = new System.Drawing.Point(476, 70);
            this._buttonDelete.Name = "_buttonDelete";
            this._buttonDelete.Size = new System.Drawing.Size(75, 23);
            this._buttonDelete.TabIndex = 5;
            this._buttonDelete.Text = LocalResources.GetString("IM_Delete");
            this._buttonDelete.UseVisualStyleBackColor = true;
            this._buttonDelete.Click += new System.EventHandler(this.buttonDelete_Click);
            // 
            // buttonHelp
            // 
            this._buttonHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonHelp.Location = new System.Drawing.Point(476, 312);
            this._buttonHelp.Name = "_buttonHelp";
            this._buttonHelp.Size = new System.Drawing.Size(75, 23);
            this._buttonHelp.TabIndex = 8;
            this._buttonHelp.Text = LocalResources.GetString("IM_Help");
            this._buttonHelp.UseVisualStyleBackColor = true;
            this._buttonHelp.Click += new System.EventHandler(this.buttonHelp_Click);
            // 
            // buttonCancel
            // 
            this._buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonCancel.Location = new System.Drawing.Point(395, 312);
            this._buttonCancel.Name = "_buttonCancel";
            this._buttonCancel.Size = new System.Drawing.Size(75, 23);
            this._buttonCancel.TabIndex = 7;
            this._buttonCancel.Text = LocalResources.GetString("IM_Cancel");
            this._buttonCancel.UseVisualStyleBackColor = true;
            this._buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // buttonOK
            // 
            this._buttonOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonOK.Location = new System.Drawing.Point(314, 312);
            this._buttonOK.Name = "_buttonOK";
            this._buttonOK.Size = new System.Drawing.Size(75, 23);
            this._buttonOK.TabIndex = 6;
            this._buttonOK.Text = LocalResources.GetString("IM_OK");
            this._buttonOK.UseVisualStyleBackColor = true;
            this._buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
            // 
            // comboBoxMenus
            // 
            this._comboBoxMenus.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this._comboBoxMenus.FormattingEnabled = true;
            this._comboBoxMenus.Location = new System.Drawing.Point(13, 12);
            this._comboBoxMenus.Name = "_comboBoxMenus";
            this._comboBoxMenus.Size = new System.Drawing.Size(457, 21);
            this._comboBoxMenus.TabIndex = 1;
            this._comboBoxMenus.SelectedIndexChanged += new System.EventHandler(this.ImageListView_HandleCUIChange);
            // 
            // groupPreview
            // 
            this._groupPreview.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this._groupPreview.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this._groupPreview.Location = new System.Drawing.Point(476, 100);
            this._groupPreview.Name = "_groupPreview";
            this._groupPreview.Size = new System.Drawing.Size(75, 89);
            this._groupPreview.TabIndex = 9;
            this._groupPreview.TabStop = false;
            this._groupPreview.Text = LocalResources.GetString("IM_Preview");
            // 
            // ImageManager
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(563, 347);
            this.Controls.Add(this._comboBoxMenus);
            this.Controls.Add(this._buttonDelete);
            this.Controls.Add(this._buttonOK);
            this.Controls.Add(this._buttonCancel);
            this.Controls.Add(this._buttonHelp);
            this.Controls.Add(this._buttonExport);
            this.Controls.Add(this._buttonImport);
            this.Controls.Add(this._imageListView);
            this.Controls.Add(this._groupPreview);
            this.Icon = MainForm.mainTab.Icon;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(579, 383);
            this.Name = "ImageManager";
            this.Text = LocalResources.GetString("IM_Form_Name");
            this._contextMenu.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Bound to a DataTable; each item is a DataRowView whose second column holds a PerDocData.
        /// </summary>
        private SeparatorComboBox _comboBoxMenus;
        /// <summary>
        /// Each row's Tag is the MenuPackage.ImageInfo that preview, export, delete and the
        /// dimension sort read.
        /// </summary>
        private System.Windows.Forms.ListView _imageListView;
        private System.Windows.Forms.ColumnHeader _columnIcons;
        private System.Windows.Forms.ColumnHeader _columnDimension;
        private System.Windows.Forms.ColumnHeader _columnName;
        private System.Windows.Forms.ColumnHeader _columnReference;
        private System.Windows.Forms.Button _buttonImport;
        private System.Windows.Forms.Button _buttonExport;
        private System.Windows.Forms.Button _buttonDelete;
        private System.Windows.Forms.Button _buttonHelp;
        private System.Windows.Forms.Button _buttonCancel;
        private System.Windows.Forms.Button _buttonOK;
        private System.Windows.Forms.ContextMenuStrip _contextMenu;
        private System.Windows.Forms.ToolStripMenuItem _exportToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem _deleteToolStripMenuItem;
        private System.Windows.Forms.GroupBox _groupPreview;
        #endregion

        /// <summary>
        /// A null document is replaced by the main customization document. Every document gets a
        /// PerDocData, with the main one inserted at index 0, and the rows are bound to the combo
        /// box. The row for the requested document is then selected, or row 0 if no row matches.
        /// With no documents it returns, leaving the combo box empty.
        /// </summary>
        private void InitCombo(Document docToDisplay)
        {
            if (docToDisplay == null)
            {
                // in the CUI command mode, this Document object will
                // be null...
                docToDisplay = Document.MainCuiDoc;
            }

            string fileName = System.IO.Path.GetFileName(docToDisplay.Filename);

            ArrayList al = new ArrayList();
            foreach (Autodesk.AutoCAD.Customization.Document doc in Autodesk.AutoCAD.Customization.Document.Documents)
            {
                if (Autodesk.AutoCAD.Customization.Document.MainCuiDoc == doc)
                {
                    al.Insert(0, new PerDocData(doc)); // always put the main customization file first
                }
                else
                {
                    PerDocData pd = new PerDocData(doc);
                    al.Add(pd);
                }
            }

            if (al.Count == 0)
            {
                return;
            }
            // Cleared before binding so the selection handler sets it afresh from whichever row
            // ends up selected.
            _activeDocument = null;

            DataTable dt = new DataTable();
            dt.Columns.Add(new DataColumn("Display", typeof(string)));
            dt.Columns.Add(new DataColumn("PerDocData", typeof(PerDocData)));

            // ii tracks the index of the row just added, so each new row gets the display text and
            // its PerDocData.
            int ii = 0;
            foreach (PerDocData pt in al)
            {
                //create new row
                dt.Rows.Add(dt.NewRow());
                //fill in the data
                dt.Rows[ii][0] = pt.DisplayName;
                dt.Rows[ii][1] = pt;
                ii++;
            }
            _comboBoxMenus.DataSource = dt;
            _comboBoxMenus.DisplayMember = "Display";
            _comboBoxMenus.ValueMember = "PerDocData";
            bool found = false;
            // Items of a combo box bound to a DataTable are DataRowView objects, so the PerDocData
            // is read from column 1 of the underlying row.
            foreach (DataRowView rows in _comboBoxMenus.Items)
            {
                PerDocData pt = (PerDocData)rows.Row.ItemArray[1];
                if (pt.Document == docToDisplay)
                {
                    found = true;
                    _comboBoxMenus.SelectedItem = rows;
                    break;
                }
            }
            // Row 0 is the main customization document, because InitCombo inserts it first.
            if (! found)
                _comboBoxMenus.SelectedIndex = 0;
        }
        #region Event Handlers


        private void ImageListView_HandleCUIChange(object sender, System.EventArgs e)
        {
            // A null row, meaning nothing is selected, leaves _activeDocument and the list
            // unchanged.
            DataRowView row = _comboBoxMenus.SelectedItem as DataRowView;
            if (row == null)
                return;

            _activeDocument = row.Row.ItemArray[1] as PerDocData;
            Populate(_activeDocument);
        }

        /// <summary>
        /// Rebuilds the list for one document. Packaged thumbnails are added by name, then the
        /// sandbox is applied: Delete entries remove their thumbnail, and other entries are loaded
        /// and appended to both the thumbnails and imageList. Rows are then made for each
        /// ImageInfo, skipping names flagged Delete and names already shown, ignoring case. Where a
        /// sandbox image shares a name with a packaged one, the packaged entry comes first in
        /// imageList and is the one shown.
        /// </summary>
        private void Populate(PerDocData doc)
        {
            if (doc == null)
                return;

            // The list is about to be cleared, so nothing is selected and only Import may stay
            // active.
            _buttonDelete.Enabled = false;
            _buttonExport.Enabled = false;
            _buttonImport.Enabled = !_activeDocument.ReadOnly;

            _imageListView.Items.Clear();
            _groupPreview.BackgroundImage = null;

            ArrayList imageList = new ArrayList(doc.PackageImages.Values);
            if (imageList == null)
            {
                imageList = new ArrayList();
            }

            ImageList tempList = new ImageList();
            // we are going to make a copy of those images so that we won't touch the underling ones.
            foreach (MenuPackage.ImageInfo ii in imageList)
            {
                if (ii.Bitmap != null)
                {
                    // Thumbnails are sized to tempList.ImageSize, so every icon in the first
                    // column has the same size.
                    Bitmap newImage = BitmapManipulator.MakeTransparentBitmapCopy(ii.Bitmap, tempList.ImageSize);
                    tempList.Images.Add(ii.Name, newImage);
                }
            }

            foreach (CustWrap.CachedImage ci in doc.LooseImagesSandbox.Values)
            {
                if (ci.Action == CustWrap.CachedImage.ActionType.Delete)
                {
                    tempList.Images.RemoveByKey(ci.Name);
                }
                else
                {
                    // BitmapCache is tried first and the file at PathName second. A file that
                    // cannot be opened gets no thumbnail and no row.
                    Bitmap bitmap = BitmapCache.GetImage(ci.Name, true, true);
                    if (bitmap == null)
                    {
                        try
                        {
                            bitmap = new Bitmap(ci.PathName);
                        }
                        catch (System.Exception)
                        {
                            bitmap = null;
                            continue;
                        }
                    }

                    Bitmap newImage = BitmapManipulator.MakeTransparentBitmapCopy(bitmap, tempList.ImageSize);
                    tempList.Images.Add(ci.Name, newImage);
                    // The ImageInfo holds the full bitmap, not the thumbnail, so preview, export
                    // and the dimension sort see the real image size.
                    imageList.Add(new MenuPackage.ImageInfo(ci.Name, bitmap));
                }
            }

            // The new list is attached before the old one is disposed, so the list view never
            // points at a disposed ImageList.
            ImageList oldList = _imageListView.SmallImageList;
            _imageListView.SmallImageList = tempList;
            if (oldList != null)
                oldList.Dispose();

            foreach (MenuPackage.ImageInfo ii in imageList)
            {
                // check if the image is a deleted image...
                if (doc.LooseImagesSandbox.ContainsKey(ii.Name))
                {
                    CustWrap.CachedImage ci = (CustWrap.CachedImage)doc.LooseImagesSandbox[ii.Name];
                    if (ci.Action == CustWrap.CachedImage.ActionType.Delete) // this image is flagged for deletion
                    {
                        continue;
                    }
                }

                // if the image is already displayed...
                bool alreadyAdded = false;
                // A linear scan over the rows already added, so the cost grows with the square of
                // the image count.
                foreach (ListViewItem lvi in _imageListView.Items)
                {
                    if (string.Compare(((MenuPackage.ImageInfo)lvi.Tag).Name, ii.Name, true) == 0)
                    {
                        alreadyAdded = true;
                        break;
                    }
                }

                if (alreadyAdded)
                    continue;

                // insert a new row for this image...
                string refStr = string.Empty;
                ArrayList al = doc.GetReferencedMacrosForImage(ii.Name);
                if (al != null && al.Count != 0)
                {
                    foreach (MenuMacro mm in al)
                    {
                        // Joins macro names in the order the macro group lists them, for example
                        // "A, B, C".
                        refStr = string.IsNullOrEmpty(refStr) ? mm.macro.Name : refStr + ", " + mm.macro.Name;
                    }
                }

                // The image key matches the key used in tempList, so the first column shows that
                // image's thumbnail. The subitem order must match the indices 1 and 3 that
                // ListItemComparer reads.
                ListViewItem item = new ListViewItem(new string[] {"", ii.Name, ii.Dimension, refStr}, ii.Name);
                item.Tag = ii;
                _imageListView.Items.Add(item);
            }

            _imageListView.Focus();
        }

        /// <summary>
        /// Runs for both selection and deselection. It first resets the preview and buttons, then
        /// shows a full-size transparent copy of the item's bitmap and enables Export, plus Delete
        /// for writable documents.
        /// </summary>
        private void imageListView_HandleListViewItemSelectionChanged(object sender, System.Windows.Forms.ListViewItemSelectionChangedEventArgs e)
        {
            _groupPreview.BackgroundImage = null;

            _buttonDelete.Enabled = false;
            _buttonExport.Enabled = false;
            _buttonImport.Enabled = !_activeDocument.ReadOnly;

            if (e.Item == null || e.Item.Tag == null)
            {
                return;
            }

            MenuPackage.ImageInfo ii = e.Item.Tag as MenuPackage.ImageInfo;
            if (ii == null)
            {
                return;
            }

            if (ii.Bitmap != null)
                _groupPreview.BackgroundImage = BitmapManipulator.MakeTransparentBitmapCopy(ii.Bitmap, ii.Bitmap.Size);
            _buttonDelete.Enabled = !_activeDocument.ReadOnly;
            _buttonExport.Enabled = true;
        }

        /// <summary>
        /// Every document in the combo box is synced, not only the active one, because the user can
        /// edit several documents by switching rows before pressing OK.
        /// </summary>
        private void buttonOK_Click(object sender, System.EventArgs e)
        {
            // The PerDocData was edited into a temporary memory (this is that Property
            // node before closing the form). Sync that temporary memory to the
            // Loose Cache structures in the document.
            foreach (DataRowView row in _comboBoxMenus.Items)
            {
                PerDocData pt = (PerDocData)row.Row.ItemArray[1];
                pt.SyncLooseImageCache();
            }

            Close();
        }

        private void buttonCancel_Click(object sender, System.EventArgs e)
        {
            Close();
        }

        private void buttonHelp_Click(object sender, System.EventArgs e)
        {
            string topic = LocalAPIResources.GetString("IM_HELPTOPIC");
            Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(null, topic);
        }

        /// <summary>
        /// Adds the chosen .bmp files to the active sandbox as Add entries, keyed by file name.
        /// Files that do not exist or lack a .bmp extension are skipped.
        /// </summary>
        private void buttonImport_Click(object sender, System.EventArgs e)
        {
            System.Windows.Forms.OpenFileDialog ofd = new System.Windows.Forms.OpenFileDialog();
            ofd.Title = LocalAPIResources.GetString("IM_DLG_ImortImage_Title");
            ofd.Filter = "BMP(*.bmp)|*.bmp";
            ofd.Multiselect = true;
            ofd.RestoreDirectory = true;

            // set the import folders in alias to the custom icons folder...
            string pathToIcons = Utils.IconFilePath();
            ofd.InitialDirectory = pathToIcons;

            if (ofd.ShowDialog() == DialogResult.OK)
            {
                foreach (string fileName in ofd.FileNames)
                {
                    FileInfo fileInfo = new FileInfo(fileName);
                    if (!fileInfo.Exists || string.Compare(fileInfo.Extension, ".bmp", true) != 0)
                        continue;

                    string addThis = fileInfo.Name;

                    // check if it alaredy exists...
                    if (_activeDocument.ContainsImage(addThis, PerDocData.ImageType.Both))
                    {
                        Dictionary<string, string> substitutions = new Dictionary<string, string>();
                        substitutions.Add("ImageName", addThis);
                        TaskDialog td = TaskDialog.CreateFromFile(QuadatorTaskDialogs.Source(), "CUI.ImageNameAlreadyExist", substitutions);
                        int res = td.Show(Handle);
                        // Cancel skips this file, and accept renames it. Any other result keeps
                        // the original name, so the assignment below replaces the sandbox entry of
                        // that name.
                        if (res == TaskDialogResultCancel)
                        {
                            // ignore the file and go to the next, if any
                            continue;
                        }
                        else if (res == TaskDialogResultAccept)
                        {
                            // rename the file...
                            string temp = string.Format(LocalAPIResources.GetString("TV_CopyOf"), addThis);
                            // The first candidate comes from the TV_CopyOf format. While a
                            // candidate is taken, the next one is built from the first candidate's
                            // name without its extension and a counter starting at 1, and then the
                            // extension is added back.
                            string result = temp;
                            int counter = 1;
                            while (_activeDocument.ContainsImage(result, PerDocData.ImageType.Both))
                            {
                                FileInfo tempInfo = new FileInfo(temp);
                                string ext = tempInfo.Extension;
                                string shortName = tempInfo.Name.Replace(tempInfo.Extension, "");

                                result = string.Format(LocalAPIResources.GetString("IM_Import_DupName_Format"), shortName, (counter++).ToString());
                                result += ext;
                            }

                            addThis = result;
                        }
                    }

                    // add this to the loose cache sandbox
                    CustWrap.CachedImage ci = new CustWrap.CachedImage(addThis, fileInfo.FullName, CustWrap.CachedImage.ActionType.Add);
                    // The indexer replaces any existing sandbox entry with the same key instead of
                    // throwing.
                    _activeDocument.LooseImagesSandbox[addThis] = ci;
                }

                // Refreshed once after all files, so the list shows every newly added image.
                Populate(_activeDocument);
            }
        }

        /// <summary>
        /// Saves each selected row's bitmap as a BMP named after the image into the chosen folder.
        /// An existing read-only target file raises an alert and is skipped.
        /// </summary>
        private void buttonExport_Click(object sender, System.EventArgs e)
        {
            ListView.SelectedListViewItemCollection items = _imageListView.SelectedItems;
            if (items == null || items.Count == 0)
            {
                return;
            }

            FolderBrowserDialog folderDlg = new FolderBrowserDialog();
            // The trailing separator opens the browser inside the icon folder.
            folderDlg.SelectedPath = Utils.IconFilePath() + System.IO.Path.DirectorySeparatorChar;
            folderDlg.Description = LocalAPIResources.GetString("IM_EXPORT_FOLDERDLG_Description");
            if (DialogResult.OK == folderDlg.ShowDialog())
            {
                DirectoryInfo di =  new DirectoryInfo(folderDlg.SelectedPath);
                // The try encloses the whole loop, so an ExternalException from a save stops the
                // export of the remaining rows after showing the alert.
                try
                {
                    foreach (ListViewItem lvi in items)
                    {
                        MenuPackage.ImageInfo ii = lvi.Tag as MenuPackage.ImageInfo;

                        FileInfo fi = new FileInfo(System.IO.Path.Combine(di.FullName, ii.Name));
                        if (fi.Exists && fi.IsReadOnly)
                        {
                            MainForm.ShowAlert(string.Format(LocalAPIResources.GetString("DLG_Alert_Cannot_Save_ReadOnly"), fi.Name));
                            continue;
                        }
                        // The bitmap is copied into a new Bitmap, and the using block disposes
                        // that copy once it is saved.
                        using (Bitmap newBitmap = new Bitmap(((lvi.Tag as MenuPackage.ImageInfo).Bitmap)))
                        {
                            newBitmap.Save(fi.FullName, ImageFormat.Bmp);
                        }
                    }
                }
                catch(System.Runtime.InteropServices.ExternalException ex)
                {
                    MainForm.ShowAlert(ex.Message);
                }
            }
        }

        /// <summary>
        /// For each selected row, asks for confirmation and, on accept, stores a Delete CachedImage
        /// for the name in the sandbox, whether the image is loose or packaged. Populate and,
        /// later, SyncLooseImageCache then hide the image and clear the macro references to it.
        /// </summary>
        private void buttonDelete_Click(object sender, System.EventArgs e)
        {
            if (_activeDocument.ReadOnly)
                return;

            ListView.SelectedListViewItemCollection items = _imageListView.SelectedItems;
            if (items == null || items.Count == 0)
            {
                return;
            }

            if (_activeDocument == null)
                return;


            foreach (ListViewItem lvi in items)
            {
                MenuPackage.ImageInfo ii = lvi.Tag as MenuPackage.ImageInfo;
                ArrayList referenceMacro = _activeDocument.GetReferencedMacrosForImage(ii.Name);

                TaskDialog td = null;
                Dictionary<string, string> substitutions = new Dictionary<string, string>();
                substitutions.Add("ImageName", ii.Name);

                int res = -1;

                // A different dialog is chosen depending on whether any macro of the first macro
                // group references the image.
                if (referenceMacro == null || referenceMacro.Count == 0)
                {
                    td = TaskDialog.CreateFromFile(QuadatorTaskDialogs.Source(), "CUI.DeleteUnreferencedImage", substitutions);
                }
                else
                {
                    string commandList = string.Empty;

                    // modify to a new task dialog which list only the first four...
                    int counter = 0;
                    // Example with six referencing macros: counter values 0 to 3 add four names,
                    // the fifth pass sees 4, adds the IM_ETC line and stops, giving five lines in
                    // all.
                    foreach (MenuMacro mm in referenceMacro)
                    {
                        if (counter++ < CommandListDisplayLimit)
                            commandList = string.Format("{0}\r\n  -  {1}", commandList, mm.macro.Name);
                        else
                        {
                            commandList = string.Format("{0}\r\n  -  {1}", commandList, LocalAPIResources.GetString("IM_ETC"));
                            break;
                        }
                    }

                    substitutions.Add("CommandList", commandList);
                    td = TaskDialog.CreateFromFile(QuadatorTaskDialogs.Source(), "CUI.DeleteReferencedImage", substitutions);
                }

                res = td.Show(Handle);
                // Cancel moves on to the next selected row without refreshing the list; any other
                // result refreshes it below.
                if (res == TaskDialogResultCancel)
                {
                    continue;
                }

                if (res == TaskDialogResultAccept)
                {
                    if (_activeDocument.LooseImagesSandbox.ContainsKey(ii.Name))
                    {
                        _activeDocument.LooseImagesSandbox[ii.Name] = new CustWrap.CachedImage(ii.Name, ii.Bitmap, CustWrap.CachedImage.ActionType.Delete);
                    }
                    else
                    {
                        _activeDocument.LooseImagesSandbox[ii.Name] = new CustWrap.CachedImage(ii.Name, ii.Bitmap, CustWrap.CachedImage.ActionType.Delete);
                    }
                }

                Populate(_activeDocument);
            }
        }

        /// <summary>
        /// Column 0 and any unknown column fall back to sorting by name. Clicking a column whose
        /// sort key is already active toggles the order; a new key keeps the current order.
        /// Example: Name ascending, then a click on Dimension gives Dimension ascending, and a
        /// second click gives Dimension descending.
        /// </summary>
        private void imageListView_HandleColumnClick(object sender, ColumnClickEventArgs e)
        {
            ListItemComparer oldComparer = _imageListView.ListViewItemSorter as ListItemComparer;
            if (oldComparer == null)
                return;
            
            ListItemComparer.SortBy oldSortBy = oldComparer.SortTag;

            switch (e.Column)
            {
            case 1:
                oldComparer.SortTag = ListItemComparer.SortBy.Name;
                break;
            case 2:
                oldComparer.SortTag = ListItemComparer.SortBy.Dimension;
                break;
            case 3:
                oldComparer.SortTag = ListItemComparer.SortBy.Reference;
                break;
            default:
                oldComparer.SortTag = ListItemComparer.SortBy.Name;
                break;
            };

            // Compared by sort key, not by column, so clicking the icon column while sorting by
            // name also toggles the order.
            bool sameColumn = (oldSortBy == oldComparer.SortTag);
            switch (_imageListView.Sorting)
            {
            case SortOrder.Ascending:
                if (sameColumn)
                {
                    _imageListView.Sorting = SortOrder.Descending;
                }
                break;
            case SortOrder.Descending:
                if (sameColumn)
                {
                    _imageListView.Sorting = SortOrder.Ascending;
                }
                break;
            }

            // Copied into the comparer because ListItemComparer applies the order itself when it
            // returns its result.
            oldComparer.Order = _imageListView.Sorting;
             _imageListView.Sort();
        }

        #endregion
    }
}
