/*
 * Connects the customization library to the running host and registers the customization commands.
 * Initialize installs a bridge and hands CustomizationSection the shared CustomizationHostServices
 * instance, and Terminate clears the bridge, so calls that go through the bridge work only between
 * the two. The Commands class defines session-wide commands that open the customization forms,
 * build, list or extend .cuix menu packages by copying files into part streams, and run an
 * initial-setup tool once registry and file checks pass. CustomizationHostServices answers the
 * library's requests for host data such as loaded menu groups, file lookup, messages and menu-bar
 * entries. MainCUIPath works out the main menu file in use, and HiPerfTimer measures elapsed time
 * with the Windows performance counter.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Text;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Internal;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using System.IO;
using Autodesk.AutoCAD.MyAutoCAD;
using System.Collections;


namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// The host uses this as the extension's entry point; its Initialize and Terminate calls
    /// bracket the time the customization bridge is set.
    /// </summary>
    public class ExtensionApplication : IExtensionApplication
    {
        
        /// <summary>
        /// Returns the path of the main customization file, either built from the environment when
        /// no host is running or taken from the MENUNAME system variable and given a suitable
        /// extension.
        /// </summary>
        internal static String MainCUIPath
        {
            get
            {
                System.String result;
                // A null Current means no host services exist, so the path is built from the
                // folder named by the CBIN environment variable instead of from a system variable.
                if ((DisposableWrapper)HostApplicationServices.Current == (DisposableWrapper)null)
                {
                    string data1;
                    data1 = System.Environment.GetEnvironmentVariable("CBIN");
                    result = System.IO.Path.Combine(data1, "support\\quadator.cuix");
                    // Each fallback runs only when the previous candidate is missing: package
                    // extension first, then the XML extension, then the template extension, which
                    // is returned even if that file does not exist either.
                    if (!System.IO.File.Exists(result))
                        result = System.IO.Path.ChangeExtension(result, CustomizationSection.EXTENSION_XML);
                    if (!System.IO.File.Exists(result))
                        result = System.IO.Path.ChangeExtension(result, CustomizationSection.EXTENSION_TEMPLATE);
                    return result;
                }
                System.String acEnvCuiFile = null;
                try
                {
                    // Reading the variable may throw; any failure leaves acEnvCuiFile null, and
                    // the property then returns the empty string.
                    acEnvCuiFile = Application.GetSystemVariable("MENUNAME") as String;
                }
                catch (System.Exception)
                {
                }
                System.String installedFileName = System.String.Empty;
                // A name with no extension or with the backup extension gets EXTENSION_OPC
                // appended, and if that file is missing its extension is swapped for
                // EXTENSION_XML.
                if (acEnvCuiFile != null && acEnvCuiFile.Trim().Length != 0)
                    if (!System.IO.Path.HasExtension(acEnvCuiFile) || System.IO.Path.GetExtension(acEnvCuiFile).Equals(CustomizationSection.EXTENSION_BAK))
                    {
                        installedFileName = acEnvCuiFile + CustomizationSection.EXTENSION_OPC;
                        if (!System.IO.File.Exists(installedFileName))
                            installedFileName = System.IO.Path.ChangeExtension(installedFileName, CustomizationSection.EXTENSION_XML);
                    }
                    else if (!acEnvCuiFile.ToLower().EndsWith(CustomizationSection.EXTENSION_XML) && !acEnvCuiFile.ToLower().EndsWith(CustomizationSection.EXTENSION_OPC))
                        installedFileName = acEnvCuiFile.Substring(0, acEnvCuiFile.Length - 4) + CustomizationSection.EXTENSION_XML;
                    else
                        installedFileName = acEnvCuiFile;
                result = installedFileName;
                return result;
            }
        }
        
        /// <summary>
        /// Must run before the customization code needs the host: it sets the bridge interface and
        /// the static HostServices object that CustomizationSection calls back into.
        /// </summary>
        public void Initialize()
        {
            CustomizationUtilities.SetCustomizationInterface(new CustomizationAPI.CustomizationBridge());
            CustomizationSection.HostServices = CustomizationHostServices.customizationHostServices;
        }

        public void Terminate()
        {
            // Clears the bridge set in Initialize; the HostServices assignment made there stays in
            // place.
            CustomizationUtilities.SetCustomizationInterface(null);
        }

    };

    //debugging helpers.
    class HiPerfTimer
    {
        /// <summary>
        /// Raw counter readings taken by Start and Stop; Duration turns their difference into
        /// seconds using freq, which is in counts per second.
        /// </summary>
        private long startTime;
        private long stopTime;
        private long freq;
        // Constructor

        public HiPerfTimer()
        {
            startTime = 0;
            stopTime = 0;
            // Throws when the frequency cannot be read, so every constructed timer has freq set
            // before Duration divides by it.
            if (QueryPerformanceFrequency(out freq) == false)
            {
                // high-performance counter not supported 
                throw new System.ComponentModel.Win32Exception();
            }
        }


        [System.Runtime.InteropServices.DllImport("Kernel32.dll")]
        private static extern bool QueryPerformanceCounter(
            out long lpPerformanceCount);

        [System.Runtime.InteropServices.DllImport("Kernel32.dll")]
        private static extern bool QueryPerformanceFrequency(
            out long lpFrequency);

        public void Start()
        {
            // lets do the waiting threads there work  
            System.Threading.Thread.Sleep(0)  ;
            
            QueryPerformanceCounter(out startTime);

        }

        public void Stop()
        {
            QueryPerformanceCounter(out stopTime);
        }

        public double Duration
        {
            get
            {
                // Seconds between the two readings, e.g. a difference of 5,000,000 counts at
                // 10,000,000 counts per second gives 0.5; read before Stop, with stopTime still 0,
                // it comes out negative.
                return (stopTime - startTime) / (double)freq;
            }
        }

    }// class HiPerfTimer

    /// <summary>
    /// Groups the customization commands under the CustomizationCommands group; every method here
    /// is static.
    /// </summary>
    public class Commands
    {
        // The CommandMethod attribute can be applied to any public  member 
        // function of any public class.
        // The function should take no arguments and return nothing.
        // If the method is an intance member then the enclosing class is 
        // intantiated for each document. If the member is a static member then 
        // the enclosing class is NOT intantiated.
        //
        // NOTE: CommandMethod has overloads where you can provide helpid and
        // context menu.

        [CommandMethod("CustomizationCommands", "cui", "cui", CommandFlags.Session)]
        public static void CUICommand()
        {
            Internal.Utils.GraphScr();

            MainForm.CUICommand();

            // After the form returns, a collection, a wait for pending finalizers and a second
            // collection also reclaim objects that are freed only once their finalizers have run.
            System.GC.Collect();
            System.GC.WaitForPendingFinalizers();
            System.GC.Collect();

        }

        [CommandMethod("CustomizationCommands", "quickcui", "quickcui", CommandFlags.Session)]
        public static void QUICKCUICommand()
        {
            Internal.Utils.GraphScr();

            MainForm.QUICKCUICommand();

            // Same full collection sequence as after CUICommand.
            System.GC.Collect();
            System.GC.WaitForPendingFinalizers();
            System.GC.Collect();

        }

        [CommandMethod("CustomizationCommands", "cuiimport", "cuiimport", CommandFlags.Session)]
        public static void ImportCUICommand()
        {
            MainForm.ImportCUICommand();

            // Same full collection sequence as after CUICommand.
            System.GC.Collect();
            System.GC.WaitForPendingFinalizers();
            System.GC.Collect();

        }

        [CommandMethod("CustomizationCommands", "cuiexport", "cuiexport", CommandFlags.Session)]
        public static void ExportCUICommand()
        {
            MainForm.ExportCUICommand();

            // Same full collection sequence as after CUICommand.
            System.GC.Collect();
            System.GC.WaitForPendingFinalizers();
            System.GC.Collect();

        }

        /// <summary>
        /// Conditional only removes compiled calls to this method when DEBUG is undefined; the
        /// method body and its CommandMethod registration remain.
        /// </summary>
        [System.Diagnostics.Conditional("DEBUG")]
        [CommandMethod("CustomizationCommands", "cuixcreate", CommandFlags.Session)]
        public static void CreateMenuPackage()
        {

            // Indicate where the new package file is to be saved
            System.Windows.Forms.SaveFileDialog packName = new System.Windows.Forms.SaveFileDialog();
            packName.Filter = "AutoCAD menu package files (*.cuix)|*.cuix";
            packName.OverwritePrompt = true;
            packName.RestoreDirectory = true;
            packName.ValidateNames = true;
            packName.Title = "New Menu Package File to Create";

            // Cancelling either dialog ends the command before any package is created.
            if (packName.ShowDialog() != System.Windows.Forms.DialogResult.OK)
            {
                return;
            }

            string newPackFileName = packName.FileName;

            // Get list of files for package content. Uses multiselect so
            // user can select any number of files to add.
            System.Windows.Forms.OpenFileDialog fileList = new System.Windows.Forms.OpenFileDialog();
            fileList.Filter = "Menu-related files (*.cui;*.bmp)|*.cui;*.bmp";
            fileList.RestoreDirectory = true;
            fileList.CheckFileExists = true;
            fileList.Multiselect = true;
            fileList.Title = "Select Files to Add to CUIX Package";

            if (fileList.ShowDialog() != System.Windows.Forms.DialogResult.OK)
            {
                return;
            }

            // Guards against an OK with no files selected.
            if (fileList.FileNames.Length < 1)
            {
                return;
            }

            MenuPackage pm = new MenuPackage();
            pm.CreatePackage(newPackFileName);
            // A package left closed by CreatePackage is disposed at once; otherwise the outer
            // finally disposes it whatever the copy loop throws.
            if (!pm.IsOpen)
            {
                pm.Dispose();
                return;
            }
            // Now open each file and copy it into a part stream in the Package
            try
            {
            foreach (string sFilePath in fileList.FileNames)
            {
                string sFileName = sFilePath;
                // Strips everything up to the last forward slash and then the last backslash so
                // the part gets the bare file name, e.g. "C:\menus\a.cui" becomes "a.cui".
                if (sFileName.LastIndexOf('/') >= 0)
                {
                    sFileName = sFileName.Remove(0, sFileName.LastIndexOf('/') + 1);
                }
                if (sFileName.LastIndexOf('\\') >= 0)
                {
                    sFileName = sFileName.Remove(0, sFileName.LastIndexOf('\\') + 1);
                }
                // A path ending in a separator leaves an empty name; the exception still passes
                // through the finally, which disposes the package.
                if (sFileName.Length < 1)
                {
                    throw new System.UriFormatException("CreateMenuPackage(), invalid filename");
                }

                // When CreatePartStream returns null, that file is skipped without any message.
                System.IO.Stream sPartStream = pm.CreatePartStream(sFileName);

                if (sPartStream != null)
                {
                    try
                    {
                    // copy file to the new part stream
                    using (System.IO.FileStream fs = new System.IO.FileStream(sFilePath, System.IO.FileMode.Open,
                        System.IO.FileAccess.Read))
                    {
                        // Copies in 4 KB chunks and writes only the byte count each Read returned,
                        // so the last partial chunk is not padded.
                        byte[] data = new byte[4096];
                        int size = 0;
                        while ((size = fs.Read(data, 0, 4096)) > 0)
                        {
                            sPartStream.Write(data, 0, size);
                        }
                    }
                    }
                    finally
                    {
                        // Closing in finally closes the part stream even when opening or reading
                        // the source file throws.
                        sPartStream.Close();
                    }
                }
            }
            }
            finally
            {
                pm.Dispose();
            }
        }

        [System.Diagnostics.Conditional("DEBUG")]
        [CommandMethod("CustomizationCommands", "cuixlist", CommandFlags.Session)]
        public static void ListCUIContents()
        {

            // Get input CUIX filename
            System.Windows.Forms.OpenFileDialog packName = new System.Windows.Forms.OpenFileDialog();
            packName.Filter = "AutoCAD menu package files (*.cuix)|*.cuix";
            packName.RestoreDirectory = true;
            packName.CheckFileExists = true;
            packName.Multiselect = false;
            packName.Title = "Select Menu Package to List";

            if (packName.ShowDialog() != System.Windows.Forms.DialogResult.OK)
            {
                return;
            }

            string fileName = packName.FileName;

            // Get up the Editor object.
            Autodesk.AutoCAD.ApplicationServices.Document doc =
                Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            // Editor is read straight from MdiActiveDocument, so an active document is needed
            // here.
            Editor editor = doc.Editor;

            // Open the package, which returns a reference to the package root node
            MenuPackage pm = new MenuPackage();
            // Opened read-only; if it does not open, the package is disposed and nothing is
            // written to the command line.
            pm.OpenPackageForRead(fileName);
            if (!pm.IsOpen)
            {
                pm.Dispose();
                return;
            }

            // Get a list of all the stream names in the package file
            editor.WriteMessage("\nAll parts in this package file: \n\n");
            // First lists every part with its modification date, then only the parts
            // GetPartListByType returns for the type name "Image".
            StringCollection fileParts = pm.GetPartList();

            foreach (string sStreamName in fileParts)
            {
                editor.WriteMessage("{0} {1}\n", sStreamName, pm.PartModifiedDate(sStreamName).ToString());
            }

            // Get a list of only the image streams in the package
            editor.WriteMessage("\nImages only, in this package file: \n\n");
            StringCollection fileParts2 = pm.GetPartListByType("Image");

            foreach (string sStreamName in fileParts2)
            {
                editor.WriteMessage("{0} {1}\n", sStreamName, pm.PartModifiedDate(sStreamName).ToString());
            }

            // Releases the package after both listings.
            pm.Dispose();
        }

        [System.Diagnostics.Conditional("DEBUG")]
        [CommandMethod("CustomizationCommands", "cuixappend", CommandFlags.Session)]
        public static void AppendImagesToCUI()
        {
            // Get input CUIX filename
            System.Windows.Forms.OpenFileDialog packName = new System.Windows.Forms.OpenFileDialog();
            // One OpenFileDialog is used twice: first to pick the package, then, with an image
            // filter and multiselect on, to pick the images to add.
            packName.Filter = "AutoCAD menu package files (*.cuix)|*.cuix";
            packName.RestoreDirectory = true;
            packName.CheckFileExists = true;
            packName.Multiselect = false;
            packName.Title = "Select Menu Package to List";

            if (packName.ShowDialog() != System.Windows.Forms.DialogResult.OK)
            {
                return;
            }

            string fileName = packName.FileName;

            // Get list of image files to add. Uses multiselect so
            // user can select any number of files to add.
            packName.Filter = "Image files (*.bmp;*.dib;*.rle)|*.bmp;*.dib;*.rle";
            packName.RestoreDirectory = true;
            packName.CheckFileExists = true;
            packName.Multiselect = true;
            packName.Title = "Select Images to add to the CUIX File";

            if (packName.ShowDialog() != System.Windows.Forms.DialogResult.OK)
            {
                return;
            }

            if (packName.FileNames.Length < 1)
            {
                return;
            }

            // Open the package in write mode
            MenuPackage pm = new MenuPackage();
            // Opens the existing package for writing so the images are added to it as new parts.
            pm.OpenPackageForWrite(fileName);
            if (!pm.IsOpen)
            {
                pm.Dispose();
                return;
            }

            // Now open each file and copy it into a part stream in the Package
            try
            {
            foreach (string sFilePath in packName.FileNames)
            {
                string sFileName = sFilePath;
                // Strips the directory part after the last "/" and then the last "\", but only
                // when that separator lies past the first character.
                if (sFileName.LastIndexOf('/') > 0)
                {
                    sFileName = sFileName.Remove(0, sFileName.LastIndexOf('/') + 1);
                }
                if (sFileName.LastIndexOf('\\') > 0)
                {
                    sFileName = sFileName.Remove(0, sFileName.LastIndexOf('\\') + 1);
                }

                // Null streams are skipped; each image is copied in 4 KB chunks and its part
                // stream closed in finally, the same as in CreateMenuPackage.
                System.IO.Stream sPartStream = pm.CreatePartStream(sFileName);

                if (sPartStream != null)
                {
                    try
                    {
                    // copy file to the new part stream
                    using (System.IO.FileStream fs = new System.IO.FileStream(sFilePath, System.IO.FileMode.Open,
                        System.IO.FileAccess.Read))
                    {
                        byte[] data = new byte[4096];
                        int size = 0;
                        while ((size = fs.Read(data, 0, 4096)) > 0)
                        {
                            sPartStream.Write(data, 0, size);
                        }
                    }
                    }
                    finally
                    {
                        sPartStream.Close();
                    }
                }
            }
            }
            finally
            {
                pm.Dispose();
            }
        }

        //*************************************************************************
        //********************InitialSetup implementation**************************
        //*************************************************************************

        private static bool IsMyAutoCADInstalled()
        {
            // Returns true only when the machine-wide product key holds an integer InitialSetup
            // value of at least 1 and MyAutoCAD.dll sits in the folder of the calling assembly;
            // any exception along the way gives false.
            string RegProdRootKey = null;
            try
            {
                RegProdRootKey = HostApplicationServices.Current.RegistryProductRootKey;
                using (Microsoft.Win32.RegistryKey regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(RegProdRootKey))
                {
                    if (regKey == null)
                        return false;

                    object val = regKey.GetValue("InitialSetup");
                    // A value stored as anything other than an integer, such as a string, counts
                    // as not installed.
                    if (val == null || !(val is int))
                        return false;

                    int iVal = (int)val;
                    if (iVal < 1)
                        return false;
                }

                //check MyAutoCAD.dll file presence
                string CallingAssemblyLocation = System.Reflection.Assembly.GetCallingAssembly().Location;


                // Keeps the calling assembly's path up to and including its last backslash, e.g.
                // "C:\p\x.dll" gives "C:\p\MyAutoCAD.dll".
                string strSetupToolPath = CallingAssemblyLocation.Substring(0, CallingAssemblyLocation.LastIndexOf("\\") + 1) + "MyAutoCAD.dll";

                if (!System.IO.File.Exists(strSetupToolPath))
                    return false;
                else
                    return true;
            }
            catch (System.Exception)
            {
            }

            return false;
        }

        private static void RunMyAutoCAD()
        {
            // Runs the tool's initial-setup scan first; the per-user registry values it leaves
            // under the MyAutoCAD subkey then decide whether a new workspace is made current.
            MyAutoCAD.MainWindow MyAutoCADForm = new MyAutoCAD.MainWindow();
            MyAutoCADForm.StartFromDialog(Enums.Action.InitialSetupScan);


            string productKey = HostApplicationServices.Current.RegistryProductRootKey;
            productKey += @"\MyAutoCAD";

            // Opened writable because the pending flag is reset below; a missing key means there
            // is nothing to apply.
            using (Microsoft.Win32.RegistryKey regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(productKey, true))
            {
                if (regKey == null)
                    return;

                object val = regKey.GetValue("IsSetCurrentNeeded");
                // A missing value or one below 1 means no change is pending, so nothing is
                // applied.
                if (val == null || (int)val < 1)
                    return;

                string name = regKey.GetValue("NewWorkspaceName") as string;
                // The result of DebugUtil.Verify on the non-empty check decides whether to go on;
                // a null or empty workspace name stops here.
                if (!DebugUtil.Verify(!String.IsNullOrEmpty(name)))
                    return;

                // A Program name of "acadlt" takes the path that sets the QNEW template and
                // reloads the menus; any other name makes the stored profile current instead.
                bool isQuadatorLT = (0 == HostApplicationServices.Current.Program.CompareTo("acadlt"));
                if (isQuadatorLT)
                {
                    Autodesk.AutoCAD.Internal.Utils.SetQnewTemplateAfterInitialSetup();
                    Autodesk.AutoCAD.Internal.Utils.ReloadMenus(null, false, true);
                }
                else
                {
                    string profileName = regKey.GetValue("NewProfileName") as string;
                    if (!DebugUtil.Verify(!String.IsNullOrEmpty(profileName)))
                        return;

                    Autodesk.AutoCAD.ApplicationServices.Application.UserConfigurationManager.SetCurrentProfile(profileName);
                }

                // The flag is set back to 0 before switching workspace, so the pending change is
                // applied only once.
                regKey.SetValue("IsSetCurrentNeeded", 0);
                Autodesk.AutoCAD.Internal.Utils.SetCurrentWorkspace(name, true, true);
            }
        }

        [CommandMethod("CustomizationCommands", "INITIALSETUP", "INITIALSETUP", CommandFlags.Session | CommandFlags.NoUndoMarker)]
        public static void InitialSetup()
        {
            // If the prerequisites are missing, writes a localized message to the active
            // document's command line and returns without running the tool.
            if (!IsMyAutoCADInstalled())
            {
                String ErrMsg = LocalResources.GetString("INITIALSETUP_CommandNotIntalled");
                CustomizationHostServices.Instance().WriteMessage(ErrMsg);

                return;
            }
            RunMyAutoCAD();
        }


    }
    /// <summary>
    /// Implements the callbacks the customization library uses to reach the host; the one static
    /// instance is the object Initialize assigns to CustomizationSection.HostServices.
    /// </summary>
    public class CustomizationHostServices : IHostServices, IInternalHostServices
    {
        /// <summary>
        /// Created when the type is first used; Instance() always returns this same object.
        /// </summary>
        internal static CustomizationHostServices customizationHostServices = new CustomizationHostServices();

        /// <summary>Fills a quick-properties object type with the properties the program shows for its class.</summary>
        private readonly QuickPropertyControl quickPropertyControl = new QuickPropertyControl();

        public static CustomizationHostServices Instance()
        {
            return customizationHostServices;
        }

        #region IHostServices Members

        public string GetDieselEvalString(string dieselExpression)
        {
            return Internal.Utils.GetDieselEvalString(dieselExpression);
        }

        public string RegistryProductRootKey()
        {
            return CUISharedUtil.HostProductRootKey;
        }

        public void DisplayMessage(string message, string title)
        {
            System.Windows.Forms.MessageBox.Show(message, title);
        }

        public void WriteMessage(string message)
        {
            // Writes to the active document's command line, so it needs an open document.
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(message);
        }

        public bool IsOEM()
        {
            return Internal.Utils.IsOEM();
        }

        public int QueryMode()
        {
            return CUISharedUtil.BuildEnvironment();
        }

        /* For EN images*/
        public String FindFile(String fileName)
        {
            // Null or empty names give null; otherwise the host search is tried first, then the
            // icon folder.
            if (String.IsNullOrEmpty(fileName))
                return null;

            String foundFileName = null;
            try
            {
                // The host search runs only when host services exist, and runtime exceptions from
                // it are swallowed.
                if ((DisposableWrapper)HostApplicationServices.Current != (DisposableWrapper)null)
                {
                    foundFileName = HostApplicationServices.Current.FindFile(fileName, null, FindFileHint.Default);
                }
            }
            catch (Autodesk.AutoCAD.Runtime.Exception)
            {
            }
            finally
            {
                // Placed in finally so it also runs after a caught host exception: a relative name
                // the host did not find is tried in the icon folder, e.g. "a.bmp" joined with
                // IconFilePath(); rooted names are never retried.
                if (foundFileName == null && !Path.IsPathRooted(fileName))
                {
                    String foundFilePath = Path.Combine(Autodesk.AutoCAD.Internal.Utils.IconFilePath(), fileName);
                    if (File.Exists(foundFilePath))
                        foundFileName = foundFilePath;
                }
            }
            return foundFileName;
        }

        public CustomizationSection EnterpriseCUIFile()
        {
            return Document.EnterpriseCUIFile;
        }

        public void InsertMenuOnMenuBar(string menuGroupName, string alias)
        {
            // Does nothing when no host is running.
            if ((DisposableWrapper)HostApplicationServices.Current != (DisposableWrapper)null)
            {
                IConfigurationSection regProfile = Application.UserConfigurationManager.OpenCurrentProfile();
                IConfigurationSection regMenus = regProfile.OpenSubsection("Menus");

                // Finds the first unused key in the sequence pop1, pop2, and so on, in the current
                // profile's Menus section; with pop1 and pop2 present the loop ends with menuKey
                // "pop3". nIndex is already one past it by then, so menuKey holds the free name.
                int nIndex = 1;
                string menuKey = null;
                bool exists = true;
                while (exists)
                {
                    menuKey = "pop" + nIndex.ToString();
                    exists = regMenus.Contains(menuKey);
                    ++nIndex;
                }
                // The stored value is the menu group name and the alias joined by a single space.
                string menuVal = String.Format("{0} {1}", menuGroupName, alias);
                regMenus.WriteProperty(menuKey, menuVal);
               
            }
           
        }

        public ArrayList GetLoadedMenuGroupNames()
        {
            // Builds names in load order: the enterprise file's group, then its partial files as
            // getOrderedPartialCUIs orders them, then the same for the main file; each block is
            // skipped when its file is null, so the list can be empty.
            ArrayList menuList = new ArrayList();
            if (Document.EnterpriseCUIFile != null)
            {
                menuList.Add(Document.EnterpriseCUIFile.MenuGroupName);
                
                ArrayList partialEntCUis =
                    Document.getOrderedPartialCUIs(Document.EnterpriseCUIDoc);
                foreach (CustomizationSection partialEntCui in partialEntCUis)
                {
                    menuList.Add(partialEntCui.MenuGroupName);
                }
            }
            if (Document.MainCuiFile != null)
            {
                menuList.Add(Document.MainCuiFile.MenuGroupName);

                ArrayList partialCUis =
                    Document.getOrderedPartialCUIs(Document.MainCuiDoc);
                foreach (CustomizationSection partialCui in partialCUis)
                {
                    menuList.Add(partialCui.MenuGroupName);
                }
            }
            return menuList;
        }

        public void GeneratePropertyCollection(ObjectType ot)
        {
            quickPropertyControl.GeneratePropertyCollection(ot);
        }

        public bool LazyLoading()
        {
            // True only while the main tab exists and is visible; a null tab gives false.
            return MainForm.mainTab == null ? false : MainForm.mainTab.Visible;
        }

        public System.Drawing.Bitmap GetCachedImage(string imageId, bool return_null)
        {
            // Always passes true as BitmapCache's second argument; return_null is passed through
            // unchanged.
            return BitmapCache.GetImage(imageId, true, return_null);
        }

        #endregion
    }
}
