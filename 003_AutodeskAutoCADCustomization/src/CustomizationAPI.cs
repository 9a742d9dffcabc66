/*
 * Implements a COM interface through which outside callers edit AutoCAD customization (CUI) data:
 * adding, removing and converting menu files, building workspaces, caching images and editing
 * toolbars. Workspace building is a handshake: a Start method opens the main CUI file and returns
 * a GCHandle to its CustomizationSection as an integer; the caller passes that value to the Add
 * methods and finally to an End method, which frees the handle and saves. Most int results use 0
 * for success and -1 for failure, but DeleteWorkspace and RenameWorkspace use 1 for success and 0
 * for failure. Toolbar edits find the toolbar through MainForm and then refresh its preview.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Customization;
using System.IO;

namespace Autodesk.AutoCAD.Customization
{
    public class CustomizationAPI
    {
        /// <summary>
        /// Keeps no fields of its own; every method works on state reached through MainForm,
        /// ExtensionApplication, BitmapCache or a handle passed in by the caller.
        /// </summary>
        internal class CustomizationBridge : IAcCustomization
        {
            #region IAcCustomize Member

            /// <summary>
            /// Returns the CUI file name that was registered with the main CUI file, or null if no
            /// file was found or the main file refused it. The main file is saved only after a
            /// successful add.
            /// </summary>
            public string AddPartialMenu(string fileIn)
            {
                string fileOut = fileIn;
                string ext = Path.GetExtension(fileIn);
                // An input with no extension, or the compiled extension, is redirected to the
                // source file of the same name, and then to the template file if the source is
                // missing. For example, a path with no extension first becomes that path with
                // EXTENSION_SOURCE.
                if (ext == null || ext.Length == 0 ||
                    string.Compare(ext, CustomizationSection.EXTENSION_COMPILED, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                {
                    fileOut = Path.ChangeExtension(fileIn, CustomizationSection.EXTENSION_SOURCE);
                    if (!File.Exists(fileOut))
                        fileOut = Path.ChangeExtension(fileIn, CustomizationSection.EXTENSION_TEMPLATE);
                }

                // Returns before the main CUI file is opened, so a missing file changes nothing.
                if (!File.Exists(fileOut)) return null;

                // The test uses the extension of the original input, not of fileOut. Non-OPC files
                // are loaded so that the name registered is the document's own CUIFileName instead
                // of the path as resolved.
                if (string.Compare(ext, CustomizationSection.EXTENSION_OPC, true, System.Globalization.CultureInfo.InvariantCulture) != 0)
                {
                    Document doc = new Document(fileOut);
                    fileOut = doc.CUIFile.CUIFileName;
                }
                if (fileOut != null)
                {
                    // The main CUI file is reopened from ExtensionApplication.MainCUIPath on every
                    // call; nothing is kept between calls.
                    Document mainFile = new Document(ExtensionApplication.MainCUIPath);
                    if (mainFile != null)
                    {
                        if (!mainFile.CUIFile.AddPartialMenu(fileOut))
                            return null;
                        mainFile.Save();
                    }
                }

                return fileOut;
            }

            /// <summary>
            /// Does nothing when no main CUI path is set. Otherwise it removes the partial menu and
            /// saves, without checking whether the file was actually registered.
            /// </summary>
            public void RemovePartialMenu(string fileIn)
            {
                if (ExtensionApplication.MainCUIPath == null ||
                    ExtensionApplication.MainCUIPath == String.Empty)
                    return;

                Document mainFile = new Document(ExtensionApplication.MainCUIPath);
                if (mainFile != null)
                {
                    mainFile.CUIFile.RemovePartialMenu(fileIn, null);
                    mainFile.Save();
                }
            }

            /// <summary>
            /// A failed save is shown to the user in an alert and not rethrown, so the caller
            /// cannot tell that saving failed.
            /// </summary>
            private void saveDoc(Document doc)
            {
                try
                {
                    doc.CUIFile.Save();
                }
                catch (FileSaveException e)
                {
                    MainForm.ShowAlert(e.Message);
                    return;
                }
            }


            /// <summary>
            /// Converts a menu file by loading it and saving it as a CUI file. Returns the saved
            /// file name, or null if no file exists or loading or saving fails.
            /// </summary>
            public string ConvertMainMenu(string fileIn, bool bShowMsgBox)
            {
                string fileOut = fileIn;
                string ext = Path.GetExtension(fileIn);
                // OPC input is returned at once, without any check that the file exists.
                if (string.Compare(ext, CustomizationSection.EXTENSION_OPC, true, System.Globalization.CultureInfo.InvariantCulture) == 0) return fileOut;
                // Uses the same extension fallback as AddPartialMenu: source file first, then
                // template file.
                if (ext == null || ext.Length == 0 ||
                    string.Compare(ext, CustomizationSection.EXTENSION_COMPILED, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                {
                    fileOut = Path.ChangeExtension(fileIn, CustomizationSection.EXTENSION_SOURCE);
                    if (!File.Exists(fileOut))
                        fileOut = Path.ChangeExtension(fileIn, CustomizationSection.EXTENSION_TEMPLATE);
                }
                if (!File.Exists(fileOut)) fileOut = null;
                else
                {
                    try
                    {
                        // bShowMsgBox is passed to the loader as well as being used below to
                        // decide how errors are shown.
                        Document doc = new Document(fileOut, false, bShowMsgBox);
                        doc.CUIFile.Save(true);
                        fileOut = doc.CUIFile.CUIFileName;
                    }
                    catch (FileSaveException e)
                    {
                        fileOut = null;
                        // With message boxes off, the error goes to the command line of the active
                        // drawing instead of a dialog.
                        if (bShowMsgBox)
                            MainForm.ShowAlert(e.Message);
                        else
                            Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(e.Message);
                    }
                    catch (FileOpenException e)
                    {
                        fileOut = null;
                        if (bShowMsgBox)
                            MainForm.ShowAlert(e.Message);
                        else
                            Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(e.Message);
                    }
                }
                return fileOut;
            }

            /// <summary>
            /// Opens the main CUI file and, if starting the configuration root succeeds, returns a
            /// GCHandle to it. The caller must pass that value to endWorkspaceConfigRoot exactly
            /// once so it is freed. Zero means start failed and no handle was allocated.
            /// </summary>
            public nint startWorkspaceConfigRoot()
            {
                Document mainFile = new Document(ExtensionApplication.MainCUIPath);

                if (mainFile.CUIFile.startWorkspaceConfigRoot())
                {
                    // The handle keeps the CustomizationSection alive after mainFile goes out of
                    // scope, so later calls holding only the integer can still reach it.
                    GCHandle gch = System.Runtime.InteropServices.GCHandle.Alloc(mainFile.CUIFile);

                    return (IntPtr)gch;
                }
                else
                    return new IntPtr(0);
            }

            /// <summary>
            /// Frees the handle from startWorkspaceConfigRoot and saves its CUI file. A nonzero
            /// bFullSave does a full Save; zero saves only modifications. Returns 0 on success and
            /// -1 on a zero handle or a failed save.
            /// </summary>
            public int endWorkspaceConfigRoot(nint ipCustWrap, int bFullSave)
            {
                if (ipCustWrap == IntPtr.Zero)
                {
                    Trace.Assert(false, "ipCustWrap == IntPtr.Zero");
                    return -1;
                }
                GCHandle gch = (GCHandle)ipCustWrap;
                CustomizationSection cui = (CustomizationSection)gch.Target;

                // Freeing before saving is fine because the local cui reference keeps the object
                // alive for the save. After this the integer value must not be reused.
                gch.Free();	
                try
                {
                    if (bFullSave!=0)
                    {
                        cui.Save();
                    }
                    else
                    {
                        cui.SaveModifications();
                    }
                }
                catch (FileSaveException e)
                {
                    MainForm.ShowAlert(e.Message);
                    return -1;
                }
                return 0;
            }

            /// <summary>
            /// Needs a live handle from startWorkspaceConfigRoot and does not free it. Returns -1
            /// when UpdateWorkspaceConfig reports failure.
            /// </summary>
            public int addWorkspaceConfig(nint ipCustWrap, string name, bool display, bool myWorkspaceFlag)
            {
                GCHandle gch = (GCHandle)ipCustWrap;
                CustomizationSection cui = (CustomizationSection)gch.Target;

                if (!cui.UpdateWorkspaceConfig(name, display, myWorkspaceFlag))
                    return -1;
                return 0;

            }

            /// <summary>
            /// Creates or updates the named workspace in the main CUI file and returns a GCHandle
            /// to that file. The Add methods and EndWorkspace use it. Returns zero, with no handle
            /// allocated, when UpdateWorkspace yields null.
            /// </summary>
            public nint StartWorkspace(string Name, string UID, string scrollBars, string screenMenus, string layoutModelTabs, string startOn, string statusBar
                , string navigationBar, string menuBar, string script)
            {
                Document mainFile = new Document(ExtensionApplication.MainCUIPath);
        
                Workspace workspace = mainFile.CUIFile.UpdateWorkspace(Name, UID, scrollBars, screenMenus, layoutModelTabs
                            , startOn, statusBar, navigationBar, menuBar, script);
                
                if (workspace != null)
                {
                    GCHandle gch = System.Runtime.InteropServices.GCHandle.Alloc(mainFile.CUIFile);
                    return (IntPtr)gch;
                }
                else
                    return new IntPtr(0);
            }

            /// <summary>
            /// Frees the handle before finishing, so it is released even when finishing fails.
            /// Returns -1 both when UpdateWorkspaceComplete returns false, which gives no alert,
            /// and when saving throws, which does.
            /// </summary>
            public int EndWorkspace(nint ipCustWrap)
            {
                GCHandle gch = (GCHandle)ipCustWrap;
                CustomizationSection cui = (CustomizationSection)gch.Target;
                gch.Free();
                try
                {
                    if (cui.UpdateWorkspaceComplete())
                        return 0;
                }
                catch (FileSaveException e)
                {
                    MainForm.ShowAlert(e.Message);
                }
                return -1;
            }

            /// <summary>
            /// Passes all window placement and docking values unchanged to UpdateESW on the section
            /// behind the handle. The handle is not freed. Returns -1 when no dockable window
            /// results.
            /// </summary>
            public int AddESW(nint ipCustWrap, string Name, string UID, int display
                , string dockFloat, string allowDock, string autoHide, string useTransparency
                , int transparencyAmount, string orientation, int float_x, int float_y, int float_dx, int float_dy
                , int dock_x, int dock_y, int dock_dx, int dock_dy, string defaultGroup, string className
                , string commandName, int commandPosition)
            {
                GCHandle gch = (GCHandle)ipCustWrap;
                CustomizationSection cui = (CustomizationSection)gch.Target;
                WorkspaceDockableWindow esw = cui.UpdateESW(Name, UID, display, dockFloat, allowDock, autoHide
                , useTransparency, transparencyAmount, orientation, float_x, float_y, float_dx, float_dy
                , dock_x, dock_y, dock_dx, dock_dy, defaultGroup, className
                , commandName, commandPosition);

                if (esw == null)
                    return -1;

                return 0;
            }

            /// <summary>
            /// Same pattern as AddESW for a workspace toolbar entry: -1 when UpdateWSToolbar
            /// returns null, otherwise 0. The handle stays valid.
            /// </summary>
            public int AddToolbar(nint ipCustWrap, string UID, string menuGroup, string pUID, int display
                    , int toolbarOrient, int float_x, int float_y, int rows
                    , int dock_row, int dock_column)
            {
                GCHandle gch = (GCHandle)ipCustWrap;
                CustomizationSection cui = (CustomizationSection)gch.Target;
                WorkspaceToolbar tb = cui.UpdateWSToolbar(UID, menuGroup, pUID, display, toolbarOrient
                    , float_x, float_y, rows, dock_row, dock_column);
  

                if (tb == null)
                    return -1;

                return 0;
            }

            /// <summary>
            /// Same pattern for a workspace menu entry, using UpdateWSPop.
            /// </summary>
            public int AddPopMenu(nint ipCustWrap, string UID, string menuGroup, string pUID, int display)
            {
                GCHandle gch = (GCHandle)ipCustWrap;
                CustomizationSection cui = (CustomizationSection)gch.Target;
                WorkspacePopMenu menu = cui.UpdateWSPop(UID, menuGroup, pUID, display);

                if (menu == null)
                    return -1;

                return 0;
            }

            public void SaveMenuAs(string filename)
            {
                string msg = "SaveMenuAs is not supported";
                throw new NotImplementedException(msg);
            }

            /// <summary>
            /// The action depends on which arguments are present. A resource id with a zero bitmap
            /// registers only the id. Both present caches the converted bitmap under that id. A
            /// bitmap without an id is added as an image strip. With neither, nothing happens.
            /// </summary>
            public void AddImage(Int32 hBitmap, String resID)
            {
                if (resID != null && (hBitmap == 0))
                {
                    BitmapCache.AddResourceId(resID);
                    return;
                }
                if ((resID != null) && (hBitmap != 0))
                {
                    // The Int32 bitmap handle is widened to IntPtr so Bitmap.FromHbitmap can read
                    // it.
                    IntPtr ip = new IntPtr(hBitmap);
                    Bitmap bitmap = Bitmap.FromHbitmap(ip);
                    BitmapCache.AddImage(bitmap, resID);
                    return;
                }

                if ((hBitmap != 0) && (resID == null))
                {
                    TransferImage(hBitmap);
                    return;
                }
            }

            /// <summary>
            /// Only forwards to MainForm, which prepares the editor for the given menu group and
            /// toolbar.
            /// </summary>
            public void CustomizeToolbar(string menuGrp, string tbUID)
            {
                MainForm.InitForCustomizeToolbar(menuGrp, tbUID);
            }

            public void CustomizeToolpalettes()
            {
                MainForm.InitForCustomizeToolpalettes();
            }

            /// <summary>
            /// Builds a new Document from the main CUI path on each call.
            /// </summary>
            private Document openMainCuiDoc()
            {
                Document doc = new Document(ExtensionApplication.MainCUIPath);

                return doc;
            }

            /// <summary>
            /// Returns 1 after deleting and saving. Returns 0 when the CUI file is absent or any
            /// exception is thrown, so failures never reach the caller as exceptions.
            /// </summary>
            public int DeleteWorkspace(string workspaceName)
            {
                try
                {
                    Document doc = openMainCuiDoc();
                    if (doc == null || doc.CUIFile == null)
                    {
                        return 0;
                    }
                    doc.CUIFile.deleteWorkspace(workspaceName);
                    doc.Save();
                    return 1;
                }
                catch
                {
                    return 0;
                }
            }

            /// <summary>
            /// Same convention as DeleteWorkspace: 1 after renaming and saving, 0 on any failure.
            /// </summary>
            public int RenameWorkspace(string oldName, string newName)
            {
                try
                {
                    Document doc = openMainCuiDoc();
                    if (doc == null || doc.CUIFile == null)
                    {
                        return 0;
                    }
                    doc.CUIFile.renameWorkspace(oldName, newName);
                    doc.Save();
                    return 1;
                }
                catch
                {
                    return 0;
                }
            }

            /// <summary>
            /// Converts the native bitmap handle and adds the whole image as a strip to
            /// BitmapCache. AddImage also uses this when no resource id is given.
            /// </summary>
            public void TransferImage(int hBitmap)
            {
                IntPtr ip = new IntPtr(hBitmap);
                Bitmap bitmap = Bitmap.FromHbitmap(ip);
                BitmapCache.AddImageStrip(bitmap);
            }

            /// <summary>
            /// Moves one item inside a single toolbar. index must be below the item count;
            /// destIndex may equal the count, which passes a null destination item to MoveItems.
            /// For example, with 3 items, index 0 and destIndex 3 give destItem null. Negative
            /// indexes are not checked here.
            /// </summary>
            public void MoveToolbarButton(string groupName, string toolbarId, int index, int destIndex)
            {
                Toolbar tb = MainForm.FindToolbar(groupName, toolbarId);
                if (tb == null) return;
                if (index >= tb.ToolbarItems.Count || destIndex > tb.ToolbarItems.Count)
                    return;
                // MoveItems takes a list of items to move, so the single item is wrapped in a
                // one-element list. The same ToolbarItems collection is both source and target.
                System.Collections.ArrayList destList = new System.Collections.ArrayList();
                destList.Add(tb.ToolbarItems[index]);
                ToolbarItemBase destItem = destIndex < tb.ToolbarItems.Count ? tb.ToolbarItems[destIndex] : null;
                tb.CustomizationSection.MoveItems(tb.ToolbarItems, tb.ToolbarItems, destItem, destList);
                MainForm.updateToolbarPreview(tb);
            }

            /// <summary>
            /// Called after the item at index has been removed. It deletes separators that are now
            /// next to the gap. If the removed item was last (index equals the new count), it walks
            /// backward, removing trailing separators. Otherwise it removes consecutive separators
            /// that now start at index. For example, [A, sep, B] after deleting B becomes [A, sep]
            /// and then [A]. [A, sep, sep, B] after deleting index 1 becomes [A, sep, B] and then
            /// [A, B].
            /// </summary>
            private void removeSeparators(Toolbar tb, int index)
            {
                int originCount = tb.ToolbarItems.Count;
                int nextIndex = index;
                if (originCount == index)
                {
                    while (--nextIndex > -1)
                    {
                        // The walk stops at the first item that is not a ToolbarButton, or is a
                        // button but not a separator, so flyouts and real buttons are never
                        // removed.
                        if (! (tb.ToolbarItems[nextIndex] is ToolbarButton)) break;
                        if (! ((ToolbarButton)tb.ToolbarItems[nextIndex]).IsSeparator) break;
                        originCount--;
                        tb.ToolbarItems.Remove(nextIndex);
                    }
                    return;
                }
                while (nextIndex < originCount)
                {
                    if (! (tb.ToolbarItems[nextIndex] is ToolbarButton)) break;
                    if (! ((ToolbarButton)tb.ToolbarItems[nextIndex]).IsSeparator) break;
                    // Decrementing originCount keeps the loop bound equal to the shrinking list
                    // size, while nextIndex stays put because later items shift down into it.
                    originCount--;
                    tb.ToolbarItems.Remove(nextIndex);
                }
            }


            /// <summary>
            /// Copies one toolbar item, possibly between toolbars. srcIndex must be below the
            /// source count; destIndex may equal the destination count to add at the end. Only
            /// flyouts and buttons are copied; other item types are skipped, though the preview is
            /// still refreshed.
            /// </summary>
            public void CopyToolbarButton(string srcGroupName, string srcToolbarId, int srcIndex
                                                  , string destGroupName, string destToolbarId, int destIndex)
            {
                Toolbar srcTb = MainForm.FindToolbar(srcGroupName, srcToolbarId);
                Toolbar destTb = MainForm.FindToolbar(destGroupName, destToolbarId);
                if (srcTb == null || destTb == null) return;
                if (destIndex > destTb.ToolbarItems.Count || srcIndex >= srcTb.ToolbarItems.Count)
                    return;
                ToolbarItemBase srcItem = srcTb.ToolbarItems[srcIndex];
                if (srcItem == null) return;
                if (srcItem is ToolbarFlyout)
                {
                    // The copy is made by a constructor that receives the destination toolbar and
                    // index; no separate insert call is made here.
                    new ToolbarFlyout(srcItem as ToolbarFlyout, destTb, destIndex);
                }
                else if (srcItem is ToolbarButton)
                {
                    new ToolbarButton(srcItem as ToolbarButton, destTb, destIndex);
                }
                MainForm.updateToolbarPreview(destTb);
            }

            /// <summary>
            /// index may equal the item count, which places the separator at the end. The
            /// ToolbarButton(tb, index) constructor creates the separator at that position.
            /// </summary>
            public void InsertSeparator(string groupName, string toolbarId, int index)
            {
                Toolbar tb = MainForm.FindToolbar(groupName, toolbarId);
                if (tb == null) return;
                if (index > tb.ToolbarItems.Count)
                    return;
                new ToolbarButton(tb, index);
                MainForm.updateToolbarPreview(tb);
            }


            public void DeleteButton(string groupName, string toolbarId, int index)
            {
                Toolbar tb = MainForm.FindToolbar(groupName, toolbarId);
                if (tb == null) return;
                if (index >= tb.ToolbarItems.Count)
                    return;
                // Removing first and then cleaning up at the same index means removeSeparators
                // sees the item that moved into the freed slot, or the end of the list.
                tb.ToolbarItems.Remove(index);
                // three scenarios
                // decelerated item is a separator and the next item is a separator
                // decelerated item is the last itmem and it's time to remove the last one
                // decelerated item is not a separator and the next item is a separator
                    removeSeparators(tb, index);
                MainForm.updateToolbarPreview(tb);
            }

            /// <summary>
            /// Forwards the drop to MainForm with the toolbar and insert position unchanged.
            /// </summary>
            public void HandleDropToolbarButton(string groupName, string toolbarId, int index)
            {
                MainForm.HandleDropToolbarButtons(groupName, toolbarId, index);
            }

            public void CustomizeQuickProperties(string objectClassName, string objectDisplayName, string subtypeDisplayName, string subtypeGUID)
            {
                MainForm.InitForCustomizeQuickProperties(objectClassName, objectDisplayName, subtypeDisplayName, subtypeGUID);
            }

            /// <summary>
            /// The handle is passed through to MainForm unchanged and is not freed here.
            /// </summary>
            public string CopyQATForWorkSpace(nint ipCustWrap, String srcWorkspace, String desWorkspace)
            {
                return MainForm.CopyQATForWorkSpace(ipCustWrap, srcWorkspace, desWorkspace);
            }

            public string CreateQATForWorkspace(string groupName, string workspaceName)
            {
                return MainForm.CreateQATForWorkspace(groupName, workspaceName);
            }

            /// <summary>
            /// Returns zero when no CUI file belongs to the menu group. Otherwise it allocates a
            /// new GCHandle, which the caller must release with FreeCustomizationSectionHandle.
            /// Each call allocates a separate handle.
            /// </summary>
            public nint GetCustomizationSectionHandle(String menuGroupName)
            {
                CustomizationSection cui = MainForm.GetCUIFileFromGroup(menuGroupName);
                if (cui == null)
                    return IntPtr.Zero;
                GCHandle gch = System.Runtime.InteropServices.GCHandle.Alloc(cui);
                return (IntPtr)gch;
            }

            /// <summary>
            /// Releases a handle from GetCustomizationSectionHandle and always returns 0. After
            /// this the integer value must not be used again.
            /// </summary>
            public int FreeCustomizationSectionHandle(nint ipCustWrap)
            {
                GCHandle gch = (GCHandle)ipCustWrap;
                CustomizationSection cui = (CustomizationSection)gch.Target;

                gch.Free();
                return 0;
            }
            #endregion
        }

        #region IAcCustomize
        /// <summary>
        /// Imported COM interface based on IUnknown. Its methods are called through their positions
        /// in the vtable, so their order and signatures must match the native declaration under
        /// this GUID exactly. Reordering or inserting members would send native calls to the wrong
        /// method.
        /// </summary>
        [
        ComImport(), 
        Guid("9BFE898D-8D59-4772-B140-FE86023C0027"), 
        InterfaceType(ComInterfaceType.InterfaceIsIUnknown)
        ]
        internal interface IAcCustomization
        {
            string AddPartialMenu(string fileIn);
            void RemovePartialMenu(string fileIn);
            string ConvertMainMenu(string fileIn, bool bShowMsgBox);
            /// <summary>
            /// Handle-carrying parameters and results are declared as nint so one declaration works
            /// for both 32-bit and 64-bit processes. Each nint value here is a GCHandle created by
            /// the bridge.
            /// </summary>
            nint StartWorkspace(string Name, string UID, string scrollBars, string screenMenus, string layoutModelTabs
                                        , string startOn, string statusBar, string navigationBar, string menuBar
                                        , string script);
            int EndWorkspace(nint ipCustWrap);
            int AddESW(nint ipCustWrap, string Name, string UID, int display, string dockfloat, string allowDock, string autoHide
                , string useTransparency, int transparencyAmount, string orientation, int float_x, int float_y, int float_dx, int float_dy
                , int dock_x, int dock_y, int dock_dx, int dock_dy, string defaultGroup, string className
                , string commandName, int commandPosition);
            int AddToolbar(nint ipCustWrap, string UID, string menuGroup, string pUID, int display
                , int toolbarOrient, int float_x, int float_y, int rows
                , int dock_row, int dock_column);
            int AddPopMenu(nint ipCustWrap, string UID, string menuGroup, string pUID, int display);
            void SaveMenuAs(string filename);
            void AddImage(Int32 hBitmap, String resID);
            nint startWorkspaceConfigRoot();
            int endWorkspaceConfigRoot(nint ipCustWrap, int bFullSave);
            int addWorkspaceConfig(nint ipCustWrap, string name, bool display, bool myWorkspaceFlag);
            void CustomizeToolbar(string menuGrp, string tbUID);
            void CustomizeToolpalettes();
            int DeleteWorkspace(string workspaceName);
            int RenameWorkspace(string oldName, string newName);
            void TransferImage(int hBitmap);
            void MoveToolbarButton(string groupName, string toolbarAlias, int index, int destIndex);
            void CopyToolbarButton(string srcGroupName, string srcToolbarAlias, int srcIndex
                                        , string destGroupName, string destToolbarAlias, int destIndex);
            void InsertSeparator(string groupName, string toolbarAlias, int index);
            void DeleteButton(string groupName, string toolbarAlias, int index);
            void HandleDropToolbarButton(string groupName, string toolbarAlias, int index);
            void CustomizeQuickProperties(string objectClassName, string objectDisplayName, string subtypeDisplayName, string subtypeGUID);
            string CopyQATForWorkSpace(nint ipCustWrap, String srcWorkspace, String desWorkspace);
            string CreateQATForWorkspace(string groupName, string workspaceName);
            nint GetCustomizationSectionHandle(String menuGroupName);
            int FreeCustomizationSectionHandle(nint ipCustWrap);
        }
        #endregion
    }
}
