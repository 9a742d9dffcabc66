/*
 * Keeps the registry of open customization files, each wrapped in a Document around a
 * CustomizationSection, in static tables that the whole UI shares. openFile normalizes a path with
 * storedFilename and then does one of two things: it reuses an entry already in mDocuments and
 * increments its count, or it builds a new Document and registers it through AddOpenedDocument.
 * Registration also hooks the menu-group events and raises DocumentOpened. The public open methods
 * add rules for each role on top of this. The main and enterprise documents are cached in static
 * slots. A partial file must have a menu group that differs from the main file's and from every
 * other partial, and partials are indexed by that group name in mPartialGroups. The two transfer
 * tabs may not hold the same file. Close and RemoveOpenedDocument lower the count and unregister
 * the document at zero, while CloseAll clears every table and slot without counting.
 */
using System;
using System.IO;
using System.Collections;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;

using DocumentManager = Autodesk.AutoCAD.ApplicationServices.DocumentCollection;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Summary description for CUIDocument.
    /// </summary>
    public class Document
    {
        /// <summary>
        /// Loaded customization content; RestoreBackup replaces it with a freshly loaded section
        /// while keeping its parent link.
        /// </summary>
        private CustomizationSection mCUIFile;
        /// <summary>
        /// Null only for an untitled document, which makes IsNewFile true and Save return false;
        /// openFile and SaveAs overwrite it with the normalized name.
        /// </summary>
        private string mFilename;
        /// <summary>
        /// Open count: openFile adds one on reuse, AddOpenedDocument adds one on registration, and
        /// RemoveOpenedDocument unregisters the document when the count drops to zero.
        /// </summary>
        private int mRefCount;

        #region Document Management
        /// <summary>
        /// Keyed by storedFilename (.cui extension) without case, so two paths that differ only in
        /// case or in baseline extension share one Document.
        /// </summary>
        private static Hashtable mDocuments = new Hashtable(StringComparer.OrdinalIgnoreCase);
        /// <summary>
        /// Maps a menu-group name to its partial Document using the Hashtable's default comparer,
        /// so a key matches only with the exact same case.
        /// </summary>
        private static Hashtable mPartialGroups = new Hashtable();

        /// <summary>
        /// The document has no filename, so Save returns false until SaveAs gives it one.
        /// </summary>
        public Document()
        {
            mCUIFile = new CustomizationSection(null, LocalResources.GetString("NewUnamedGroup"));
            ShouldBackup = true;
        }

        public Document(string fname)
        {
            mCUIFile = new CustomizationSection(fname);
            mFilename = fname;
            ShouldBackup = true;
        }

        public Document(string fname, bool readOnly)
        {
            // Same as the four-argument overload below with showMsgBox set to true.
            mCUIFile = new CustomizationSection(fname, readOnly, true);
            mFilename = fname;
            ShouldBackup = true;
        }

        public Document(string fname, bool readOnly, bool showMsgBox)
        {
            mCUIFile = new CustomizationSection(fname, readOnly, showMsgBox);
            mFilename = fname;
            ShouldBackup = true;
        }

        /// <summary>
        /// Drops every registry entry and role slot at once without touching reference counts or
        /// calling Close on each document.
        /// </summary>
        public static void CloseAll()
        {
            // disconnect objects before releasing the customization object
            Document.mDocuments.Clear();
            Document.mPartialGroups.Clear();
            Document.mRightXferCUIDoc = null;
            Document.mLeftXferCUIIDoc = null;
            Document.mMainCUIDoc = null;
            mEnterpriseCUIDoc = null;
        }
        #endregion

        // used by xfer tabs when opening tabs
        public static Document OpenFileForXferTab(bool left)
        {
            // A cancelled dialog gives null, and no document is opened.
            string filename = openFile();
            if (filename == null)
                return null;

            return OpenFileForXferTab(filename, left);
        }

        // used when opening partial files
        public static Document OpenFileForPartial()
        {
            // A cancelled dialog yields null, which openFile rejects, so the result is then null
            // with no alert.
            string filename = openFile();
            return OpenFileForPartial(filename, false); // allow savable fore open() files
        }

        // remove a partial file
        public static void RemovePartialFile(string filename)
        {
            // Nothing happens if the normalized name is not registered; otherwise the upper-cased
            // group key is removed and the registry count is lowered once.
            string fn = storedFilename(filename);
            if (mDocuments.Contains(fn))
            {
                Document doc = mDocuments[fn] as Document;
                string grpName = doc.CUIFile.MenuGroup.Name.ToUpper();
                mPartialGroups.Remove(grpName);
                RemoveOpenedDocument(doc);
            }
        }

        public static Document GetPartialDocument(string filename)
        {
            // Returns any registered document with this normalized name, not only partial ones.
            string fn = storedFilename(filename);
            if (mDocuments.Contains(fn))
                return mDocuments[fn] as Document;
            return null;
        }

        public static ArrayList getOrderedPartialCUIs(Document doc)
        {
            // Keeps the order of the main file's PartialCuiFiles list and skips entries that are
            // not currently open; capacity is only a hint.
            ArrayList cuis = new ArrayList(doc.CUIFile.PartialCuiFiles.Count);
            foreach(string filename in doc.CUIFile.PartialCuiFiles) 
            {
                Document partialDoc = GetPartialDocument(filename);
                if (partialDoc != null)
                {
                    cuis.Add(partialDoc.CUIFile);
                }
            }
            return cuis;
        }

        public static bool IsPartialDoc(Document doc)
        {
            // A null document, content or group name gives false instead of throwing.
            if (doc == null || doc.CUIFile == null || doc.CUIFile.MenuGroup.Name == null)
                return false;

            string grpName = doc.CUIFile.MenuGroup.Name.ToUpper();
            return mPartialGroups.Contains(grpName);
        }

        // get main or partial cui's menugroup, used by button bar when showing buttons for
        // multiple CUI's
        public static CustomizationSection GetCustTabCUIFileFor(string menuGroup)
        {
            // Checks the main file, then the enterprise file, by exact group name, then looks up
            // the partial index by upper-cased name; no match returns null.
            if (mMainCUIDoc != null && menuGroup == Document.mMainCUIDoc.CUIFile.MenuGroup.Name)
            {
                return Document.mMainCUIDoc.CUIFile;
            }
            else if (mEnterpriseCUIDoc != null && menuGroup == Document.mEnterpriseCUIDoc.CUIFile.MenuGroup.Name)
            {
                return Document.mEnterpriseCUIDoc.CUIFile;
            }
            else
            {
                string grpName = menuGroup.ToUpper(); // this is needed because group names are removed in upper case
                if (mPartialGroups.Contains(grpName))
                {
                    Document doc = mPartialGroups[grpName] as Document;
                    return doc.CUIFile;
                }
            }

            return null;
        }

        public static Document OpenMainCUIFile()
        {
            // Cached after the first successful open; if the open fails the slot stays null, so
            // the next call tries again.
            if (mMainCUIDoc != null)
            {
                return mMainCUIDoc;
            }

            mMainCUIDoc = openFile(MainForm.MainCUIPath);
            return mMainCUIDoc;
        }

        public static Document OpenEnterpriseCUIFile()
        {
            if (mEnterpriseCUIDoc != null)
            {
                return mEnterpriseCUIDoc;
            }

            // Both paths are trimmed and lower-cased before comparison, so " C:\A.cuix" and
            // "c:\a.cuix" count as the same file.
            string mainCUIFullPath = MainForm.MainCUIPath.Trim().ToLower();
            string enterpriseCUIFullPath = MainForm.EnterpriseCUIPath.Trim().ToLower();

            // do not open it again in the UI if the enterprise cui and the main cui are
            // the same.
            if ((enterpriseCUIFullPath != string.Empty) && (mainCUIFullPath == enterpriseCUIFullPath))
            {
                // The slot is still null here, so no enterprise document exists when it is the
                // main file.
                return mEnterpriseCUIDoc;
            }

            // Opened read-only; a group-name clash below only raises a warning, and the document
            // is kept.
            mEnterpriseCUIDoc = openFile(MainForm.EnterpriseCUIPath, true);

            // a warning is shown to the user if the enterprise menu group
            // name is the same as the main menu group name.
            if (EnterpriseCUIFile != null && MainCuiFile != null &&
                EnterpriseCUIFile.MenuGroup.Name == MainCuiFile.MenuGroup.Name)
            {
                string msg = LocalResources.GetString("MSG_MainEnterpriseGroupNameError");
                ShowAlert(msg);
            }
            return mEnterpriseCUIDoc;
        }

        private static string openFile()
        {
            string filter = LocalResources.GetString("FileDialog_FilterString");
            OpenFileDialog dlg = new OpenFileDialog();
            dlg.Filter = filter;
            if (dlg.ShowDialog() != DialogResult.OK)
                return null;
            return dlg.FileName;
        }

        // call from other methods
        public static Document OpenFileForPartial(string filename, bool readOnly)
        {
            // The main file may not also be loaded as a partial; the comparison ignores case.
            string storedName = storedFilename(filename);
            if (mMainCUIDoc != null && Util.IsEqualNoCase(storedName, mMainCUIDoc.Filename))
            {
                string msg = LocalResources.GetString("MSG_MainAsPartial");
                ShowAlert(msg);
                return null;
            }

            // May return an already-registered document whose count has just been incremented.
            Document newDoc = openFile(filename, readOnly);
            if (newDoc == null)
            {
                return null;
            }

            // check the menu group name of this document, does its name exist already?
            string grpName = newDoc.CUIFile.MenuGroup.Name;
            // Group names are compared with exact case against the main file and then against
            // existing partial keys.
            if (Document.mMainCUIDoc != null && Document.mMainCUIDoc.CUIFile.MenuGroup.Name == grpName)
            {
                string errMsg = LocalResources.GetString("MSG_SameMenuGroupAsMain");
                ShowAlert(errMsg);
                return null;
            }

            if (mPartialGroups.Contains(grpName))
            {
                string errMsg = LocalResources.GetString("MSG_MultipleMenuGroupError");
                ShowAlert(errMsg);
                return null;
            }

            // the partial cui file needs to be saved so it gets saved to the main cui file
            // when the main cui file is saved
            if (newDoc.CUIFile != null && !Util.IsEqualNoCase(newDoc.CUIFile.CUIFileName, newDoc.CUIFile.CUIOriginalFileName))
            {
                newDoc.Save();
            }

            // The key is the group name exactly as read, not upper-cased; the Contains check above
            // keeps Add from throwing on a duplicate.
            mPartialGroups.Add(grpName, newDoc);
            return newDoc;
        }

        public static Document OpenFileForXferTab(string filename, bool left)
        {
            // A tab may not take the file the opposite tab already holds; reopening a file in the
            // same tab passes this check.
            string storedName = storedFilename(filename);
            // check if the filename passed in is already open by one of the xfer tabs
            if ((left && mRightXferCUIDoc != null && Util.IsEqualNoCase(mRightXferCUIDoc.Filename, storedName)) ||
                !left && mLeftXferCUIIDoc != null && Util.IsEqualNoCase(mLeftXferCUIIDoc.Filename, storedName))
            {
                
                string msg = LocalResources.GetString("MSG_FileMultipleOpenError");
                ShowAlert(String.Format(msg, storedName));
                return null;
            }

            // Opened writable, and possibly shared with another role through the registry.
            Document newDoc = openFile(filename);
            if (newDoc == null)
                return null;

            // save cui file in case changes are made to it this session
            newDoc.CUIFile.CUIFileName = storedName;

            // The previous document in this slot is replaced without being closed.
            if (left)
                mLeftXferCUIIDoc = newDoc;
            else
                mRightXferCUIDoc = newDoc;

            // see if this main cui file is already open
            string mainName = storedFilename(MainForm.MainCUIPath);

            // link it together
            if (Util.IsEqualNoCase(mainName, storedName) && Document.mMainCUIDoc == null)
            {
                mMainCUIDoc = newDoc;
            }

            return newDoc;
        }

        private static Document openFile(string filename)
        {
            return openFile(filename, false);
        }

        private static Document openFile(string filename, bool readOnly)
        {
            // Null or empty input returns null without an alert.
            if (filename == null || filename == String.Empty)
                return null;

            try
            {
                // For example, "C:\Menus\Quadator.CUIX" is stored as "C:\Menus\Quadator.cuix".
                string storedName = storedFilename(filename);

                // see if this filename already matches the filename for another document
                if (Document.mDocuments.Contains(storedName) == true )
                {
                    // Reuse path: the same instance is returned to every caller, and each one
                    // holds a count that needs a matching removal.
                    Document doc = Document.mDocuments[storedName] as Document;
                    doc.mRefCount++;
                    return doc;
                }

                // open file for real
                Document newDoc = new Document(filename, readOnly);
  
                // store the filename, not the menu group
                newDoc.Filename = storedName;

                // add it to the list
                AddOpenedDocument(newDoc);
               
                return newDoc;
            }
            catch (FileSaveException fse)
            {
                // Both handlers show an alert and fall through to return null, so callers only
                // ever see null on failure.
                ShowAlert(fse.Message);
            }
            catch (Exception)
            {
				string errMsg = LocalResources.GetString("DLG_UnableToOpenCUI_Msg");
				errMsg = String.Format(errMsg, filename);
				ShowAlert(errMsg);
            }

            return null;
        }

        public bool Save()
        {
            try
            {
                // Untitled documents cannot be saved in place; SaveAs must name them first.
                if (mFilename == null)
                    return false;

                // Only the first successful save after ShouldBackup is set asks for a backup;
                // every constructor sets the flag, so each session backs up once.
                mCUIFile.Save(ShouldBackup);
                ShouldBackup = false;
                return true;
            }
            catch (FileSaveException fse)
            {
                // On failure the flag stays set, so the next attempt still requests a backup.
                ShowAlert(fse.Message);
            }
            return false;
        }

        private static void ShowAlert(String message)
        {
            MainForm.ShowAlert(message);
        }

        public bool SaveAs(string filename)
        {
            // if the filename is an existing document, do not save
            string storedName = storedFilename(filename);
            // Saving under this document's own name is allowed, but taking the name of another
            // registered document is refused with a warning.
            if (!Util.IsEqualNoCase(storedName, Filename) && mDocuments.Contains(storedName))
            {
                MessageBox.Show(Form.ActiveForm,
                                LocalResources.GetString("MSG_Save_Conflict"),
                                LocalResources.GetString("MSG_Save_Conflict_Title"),
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning);
                return false;
            }

            // The file is written before the registry changes, so an exception here leaves the
            // registry as it was.
            mCUIFile.SaveAs(filename);

            // Filename turns a null mFilename into String.Empty, so an untitled document skips
            // removal.
            if (Filename != String.Empty)
            {
                // remove the current entry
                RemoveOpenedDocument(this);
            }

            // replace the current entry with this one
            mFilename = storedName;
            // Re-registers under the new name, which increments the count again, hooks the
            // menu-group events again and raises DocumentOpened.
            AddOpenedDocument(this);
            return true;
        }

        public void Close()
        {
            // Only the transfer-tab slots are cleared; the main and enterprise slots keep their
            // reference.
            if (this == mLeftXferCUIIDoc)
                mLeftXferCUIIDoc = null;
            if (this == mRightXferCUIDoc)
                mRightXferCUIDoc = null;

            RemoveOpenedDocument(this);
        }

        #region Document Properties
        public bool IsModified
        {
            get
            {
                if (mCUIFile.IsModified)
                    return true;

                // A file whose original extension differs from EXTENSION_OPC (case ignored), or
                // that has none, reports modified even with no edits.
                string ext = Path.GetExtension(mCUIFile.CUIOriginalFileName);
                if (ext != null && String.Compare(ext, CustomizationSection.EXTENSION_OPC, true) != 0)
                    return true;
                return false;

            }
        }

        public bool IsNewFile
        {
            get
            {
                return mFilename == null;
            }
        }
        public string Filename
        {
            get 
            {
                // Always normalized, with null mapped to String.Empty, so it can be used directly
                // as an mDocuments key.
                return storedFilename(mFilename);
            }
            set { mFilename = value; }
        }
        public CustomizationSection CUIFile
        {
            get { return mCUIFile; }
        }

        private static Document mMainCUIDoc;
        public static Document MainCuiDoc
        {
            get { return mMainCUIDoc; }
        }

        public static CustomizationSection MainCuiFile
        {
            get { return mMainCUIDoc != null ? mMainCUIDoc.CUIFile : null; }
        }

        private static Document mEnterpriseCUIDoc;
        public static Document EnterpriseCUIDoc
        {
            get { return mEnterpriseCUIDoc; }
        }

        public static CustomizationSection EnterpriseCUIFile
        {
            get { return mEnterpriseCUIDoc != null ? mEnterpriseCUIDoc.CUIFile : null; }
        }
        
        private static Document mLeftXferCUIIDoc;
        public static Document LeftXferCUIDoc
        {
            get { return mLeftXferCUIIDoc; }
        }

        private static Document mRightXferCUIDoc;
        public static Document RightXferCUIDoc
        {
            get { return mRightXferCUIDoc; }
        }

        public static ICollection Documents
        {
            get
            {
                // Live views of the tables, not copies.
                return mDocuments.Values;
            }
        }

        public static ICollection PartialDocuments
        {
            get
            {
                return mPartialGroups.Values;
            }
        }
        #endregion

        #region Hash Table Management

        /// <summary>
        /// Wired to every registered menu group, this re-keys the entries stored under the old
        /// group name in both tables; keys with different case or file-path keys are left as they
        /// are.
        /// </summary>
        internal static void UpdateMenuGroup(object sender, MenuGroupNameChangedEventArgs eventArgs)
        {
            MenuGroup mg = sender as MenuGroup;
            replaceItem(mPartialGroups, eventArgs.OldName, mg.Name);
            replaceItem(mDocuments, eventArgs.OldName, mg.Name);
        }

        private static void replaceItem(Hashtable ht, string oldGrpName, string newGrpName)
        {
            // A missing key does nothing, and the assignment overwrites any entry already stored
            // under the new name.
            if (ht.Contains(oldGrpName))
            {
                Object cui = ht[oldGrpName];
                ht.Remove(oldGrpName);
                ht[newGrpName] = cui;
            }
        }

        private static string storedFilename(string filename)
        {
            // Null maps to String.Empty; otherwise only the extension is replaced, and the
            // directory and name keep their case because the registry comparer ignores case.
            if (filename == null)
                return String.Empty;

            string tmp = filename;
            // change the extension to .cui if it's a baseline cui file
            tmp = Path.ChangeExtension(tmp, CustomizationSection.EXTENSION_OPC);
            return tmp;
        }

        // Provides notification when a document is opened.
        // Currently used for GUI reset
        public static event EventHandler DocumentOpened;
        private static void fireDocumentOpened(Document doc)
        {
            // Raised synchronously with the document as sender.
            if (DocumentOpened != null)
            {
                DocumentOpened(doc, EventArgs.Empty);
            }
        }

        public static void AddOpenedDocument(Document doc)
        {
            if (doc == null || doc.CUIFile == null)
                throw new ArgumentNullException();

            try
            {
                // Can't add a null entry
                string grpName = doc.CUIFile.MenuGroup.Name;
                string filename = storedFilename(doc.Filename);
                if (grpName == null)
                    throw new ArgumentException();

                // Add throws on a duplicate key, so the count and handlers change only after a
                // successful insert.
                mDocuments.Add(filename, doc);
                ++doc.mRefCount;
                // Needs MainForm.mainTab to exist, otherwise the call fails and is reported as
                // ArgumentException.
                doc.CUIFile.MenuGroup.ShortcutKeyChanged += new ShortcutKeyChangedEventHandler(MainForm.mainTab.ShortcutsGroup.updateEntry);
                doc.CUIFile.MenuGroup.MenuGroupNameChanged += new MenuGroupNameChangedEventHandler(Document.UpdateMenuGroup);
				doc.CUIFile.MenuGroup.DoubleClickDxfNameChanged += new DoubleClickDxfNameChangedEventHandler(CUIDoubleClickActionsNode.OnDxfNameChange);

                fireDocumentOpened(doc);
            }
            catch (Exception e)
            {
                // Every failure becomes ArgumentException with the original exception as its inner
                // exception.
                throw new ArgumentException("", e); // already added
            }
        }

        public static void RemoveOpenedDocument(Document doc)
        {
            // Documents that are untitled or lack content return silently.
            if (doc == null || doc.CUIFile == null || doc.Filename == null || doc.Filename == String.Empty)
            {
                return;
            }

            if (!mDocuments.Contains(doc.Filename))
                return;

            try
            {
                // While other holders remain, the document stays in both tables.
                --doc.mRefCount;

                if (doc.mRefCount == 0)
                {
                    // Can't remove a null entry
                    mDocuments.Remove(doc.Filename);
                    // The partial entry is removed by the group name exactly as stored.
                    mPartialGroups.Remove(doc.CUIFile.MenuGroup.Name);
                }
            }
            catch (Exception e)
            {
                throw new ArgumentException("", e); // already removed
            }
        }
        #endregion

        #region Reset/Restore Logic

        // Indicates whether document should be backed up on the next save
        internal bool ShouldBackup { get; set; }

        // If reset==true, we discard current file in UserDataCache and recopy from
        // Support folder. Else we load backup file from user profile
        public void RestoreBackup(bool reset)
        {
            // Start by loading backup file
            string backupFile = reset ? Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) + "\\UserDataCache\\Support\\" + Path.GetFileName(mCUIFile.CUIFileName) : Path.ChangeExtension(mFilename, CustomizationSection.EXTENSION_BACKUP);
            // With reset true, the source is the file of the same name under UserDataCache\Support
            // next to the executable; otherwise it is this file's path with EXTENSION_BACKUP. The
            // parent link and real filename are carried over so saves still target the real file.
            CustomizationSection parent = mCUIFile.ParentCUI;
            mCUIFile = new CustomizationSection(backupFile);
            mCUIFile.CUIFileName = mFilename;
            mCUIFile.ParentCUI = parent;

            // If we're resetting, we overwrite current file
            if (reset)
            {
                // On reset, the freshly copied content immediately overwrites the working file.
                mCUIFile.SaveAs(mFilename);
            }

            // Re-Open submenus
            foreach (string sname in CUIFile.PartialCuiFiles)
            {
                // Reopens each partial listed in the restored content that is not already open; a
                // failed open only shows an alert.
                bool bfound = false;
                foreach (Document doc in Document.PartialDocuments)
                {
                    if (Util.IsEqualNoCase(doc.Filename, sname))
                    {
                        bfound = true;
                        break;
                    }
                }

                if (!bfound)
                {
                    Document.OpenFileForPartial(sname, false);
                }
            }
            // Listeners are notified before all parts are marked modified, so the restored state
            // is saved on the next save.
            Document.fireDocumentOpened(this);
            mCUIFile.MarkAllPartsModified();
        }

        // If backup file exists
        private bool IsExistBackup
        {
            get
            {
                // Same naming rule as the non-reset branch of RestoreBackup.
                string backupFile = Path.ChangeExtension(mFilename, CustomizationSection.EXTENSION_BACKUP);
                return File.Exists(backupFile);
            }
        }

        // False if
        // - an enterprise document is open
        // - document is read only
        // - no backup file exists
        public bool CanBeRestored
        {
            get
            {
                // Restore is blocked while any enterprise document is open, for read-only content,
                // or when no backup file exists.
                if (Document.mEnterpriseCUIDoc != null || mCUIFile.ReadOnly || !IsExistBackup)
                    return false;
                return true;
            }
        }
    
        // False if:
        // - document is read only
        // - document is not main (it is enterprise or submenu)
        // - document has already been reset (no backup file but guxxx)
        public bool CanBeReset
        {
            get 
            {
                // A nonzero UserVersion or an open enterprise document also blocks reset.
                if (mCUIFile.ReadOnly || mCUIFile.CuiFileVersion.UserVersion != 0 || Document.mEnterpriseCUIDoc != null)
                    return false;

                // Check guxxx exists
                string guFile = Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) + "\\UserDataCache\\Support\\" + Path.GetFileName(mCUIFile.CUIFileName);
                if (!System.IO.File.Exists(guFile))
                    return false;

                return true;
            }
        }
        #endregion
    }
}
