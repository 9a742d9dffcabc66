/*
 * Opens a help search page in a browser for queries typed into the InfoCenter search box.
 * Initialize and Terminate attach and detach the click handler. The handler reads help settings
 * from the product's machine registry key and asks UseOnlineHelp whether to go online. It then
 * builds a URL carrying the escaped query and launches the browser that GetBrowserFilePath picks.
 * For online help, GetUpiValues reads productline and release from XML returned by the native upi
 * library, and any exception in the handler is swallowed.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net.NetworkInformation;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Xml;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Internal.InfoCenter;
using Autodesk.Windows;
using Microsoft.Win32;
using Exception = System.Exception;

namespace Autodesk.Map.InfoCenter.InfoToolBar
{
    public class AutoCadSearch : IExtensionApplication
    {
        public void Initialize()
        {
            ComponentManager.InfoCenterToolBar.InfoToolbarControlClicked += InfoCenterToolBarInfoToolbarControlClicked;
        }

        public void Terminate()
        {
            ComponentManager.InfoCenterToolBar.InfoToolbarControlClicked -= InfoCenterToolBarInfoToolbarControlClicked;
        }


        //--------------------------Imports --------------------------------------//
        [DllImport("shell32.dll", EntryPoint = "FindExecutable")]
        private static extern Int64 FindExecutableA(string file, string directory, StringBuilder result);

        /// <summary>
        /// getUPIValue is loaded from the upi subfolder, takes a config file path and returns XML
        /// text marshalled from a BSTR.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DllImport("upi\\upi.dll", EntryPoint = "getUPIValue", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        private static extern string GetUpiValueA(string upiConfigPath);
        //--------------------------Imports --------------------------------------//

        private static void InfoCenterToolBarInfoToolbarControlClicked(object sender, InfoToolbarItemEventArgs e)
        {
            // Only clicks on the search control with non-empty text go on; every other toolbar
            // item is ignored.
            if (e.ToolbarItem != InfoToolbarControls.SearchControl || string.IsNullOrEmpty(e.QueryText)) return;

            try
            {
                var regKey = HostApplicationServices.Current.RegistryProductRootKey;
                using (var mRootReg = Registry.LocalMachine.OpenSubKey(regKey))
                using (var helpReg = mRootReg.OpenSubKey("CadManagerControl\\Help"))
                {
                string url;
                // A missing registry value makes ToString throw here, which the outer catch
                // absorbs, so nothing opens.
                var localHelpBasePath = helpReg.GetValue("LocalHelpPath", null).ToString();
                string localHelpFilePath = Path.Combine(localHelpBasePath, "quadator-search.html");
                var helpBaseUrl = mRootReg.GetValue("HelpBaseURL", null).ToString();
                var useOnlineHelp = UseOnlineHelp(helpReg, helpBaseUrl);
                // Percent-encodes the query so it stays one parameter, e.g. "line type" becomes
                // "line%20type".
                var query = Uri.EscapeDataString(e.QueryText);
                if (useOnlineHelp)
                {
                    string productline, release;
                    GetUpiValues(out productline, out release);
                    var langAbbrev = mRootReg.GetValue("LangAbbrev", null).ToString().ToUpper();
                    // The online URL is the base URL followed by product line, release,
                    // upper-cased language abbreviation and page name.
                    url = Path.Combine(helpBaseUrl, productline, release, langAbbrev, "quadator-search.html");
                    url = string.Format("{0}?query={1}", url, query);
                }
                else
                {
                    // The file scheme with no host and port 0 turns the local path into a file
                    // URI, so a query string can be appended.
                    var uriBuilder = new UriBuilder("file", null, 0, localHelpFilePath);
                    url = string.Format("{0}?query={1}", uriBuilder.Uri.AbsoluteUri, query);
                }
                // The local help file path is used even for online help, only to look up the
                // program associated with that file type.
                var path = GetBrowserFilePath(localHelpFilePath);
                Process.Start(path, url);
                }
            }
            catch (Exception) { }
        }

        static string GetBrowserFilePath(string localHelpFilePath)
        {
            var path = "iexplore.exe";
            // When WBDEFAULTBROWSER is 1 the associated program is used; otherwise, or if the
            // lookup fails, iexplore.exe stays.
            var useDefaultBrowser = (short)SystemObjects.Variables["WBDEFAULTBROWSER"].Value == 1;
            if (useDefaultBrowser)
            {
                var exeFile = FindExecutable(localHelpFilePath);
                if (!string.IsNullOrEmpty(exeFile)) path = exeFile;
            }

            return path;
        }

        static bool UseOnlineHelp(RegistryKey helpNode, string helpBaseUrl)
        {
            // Online help needs the registry flag EnableOnlineHelp and the system variable
            // WBHELPONLINE both equal to 1, and then a successful ping.
            var eanbleOnlineHelp = (int)helpNode.GetValue("EnableOnlineHelp", null) == 1;

            if (!eanbleOnlineHelp) return false;

            var useOnlineHelp = (short)SystemObjects.Variables["WBHELPONLINE"].Value == 1;

            if (!useOnlineHelp) return false;

            helpBaseUrl = helpBaseUrl.Substring(7);

            var pingSender = new Ping();

            // A null reply, a non-success status or any exception from Send all fall back to local
            // help.
            try
            {
                var reply = pingSender.Send(helpBaseUrl);
                if (reply == null || reply.Status != IPStatus.Success) return false;
            }
            catch (Exception)
            {
                return false;
            }



            return true;
        }

        private static string FindExecutable(string filename)
        {
            var r = new StringBuilder(1024);
            var ret = FindExecutableA(filename, String.Empty, r);
            // Results below 32 count as errors and give null; otherwise the buffer holds the
            // executable path.
            if (ret >= 32) return r.ToString();
            return null;
        }

        private static void GetUpiValues(out string productline, out string release)
        {
            string assemblyLocation = Assembly.GetExecutingAssembly().Location;
            FileInfo info = new FileInfo(assemblyLocation);
            var configFile = Path.Combine(Path.Combine(info.DirectoryName, "upi"), "upiconfig.xml");
            var upiConfigXMl = GetUpiValueA(configFile);
            productline = null;
            release = null;
            var xTextRStr = new XmlTextReader(new StringReader(upiConfigXMl));
            // A null resolver keeps the reader from fetching external resources referenced by the
            // XML.
            xTextRStr.XmlResolver = null;
            xTextRStr.MoveToContent();
            while (xTextRStr.Read())
            {
                // Each element whose name attribute is productline or release supplies its id
                // attribute. Later matches overwrite earlier ones, and a value that is never found
                // stays null.
                if ((xTextRStr.NodeType == XmlNodeType.Element)
                    && (xTextRStr.GetAttribute("name").Equals("productline")))
                    productline = xTextRStr.GetAttribute("id");
                else if ((xTextRStr.NodeType == XmlNodeType.Element)
                    && (xTextRStr.GetAttribute("name").Equals("release")))
                    release = xTextRStr.GetAttribute("id");
            }
        }
    }
}
