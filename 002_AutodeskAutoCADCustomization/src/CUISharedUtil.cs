/*
 * Finds the host product's registry root key and reads an integer environment mode from beneath
 * it. HostProductRootKey tries three sources in turn: the host application services, an
 * identity.ini file beside the calling assembly, and then the ProductRegRoot environment variable.
 * BuildEnvironment uses that key to open a current-user Customization subkey. The mode is worked
 * out once and then held in static fields.
 */
using System;

using System.Reflection;
using System.IO;

using Microsoft.Win32;

namespace Autodesk.AutoCAD.Customization
{
	internal class CUISharedUtil
    {
        // method to get MODE from registry
        // we cache it
        private static bool _isModeComputed = false;
        private static int _mode = 0;

        public static string HostProductRootKey
        {
            get
            {
                string productRootKey = String.Empty;
                if (Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current != null)
                    productRootKey = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.RegistryProductRootKey;

                if (String.IsNullOrEmpty(productRootKey))
                    productRootKey = GetVerifiedRootKeyFromIni();

                if (String.IsNullOrEmpty(productRootKey))
                    productRootKey = Environment.GetEnvironmentVariable("ProductRegRoot");

                return productRootKey;
            }
        }
        public static int BuildEnvironment()
        {
            if (_isModeComputed)
                return _mode;

            // The flag is set before any lookup. A first call that returns 0 early therefore also
            // fixes 0 as the cached answer for every later call.
            _isModeComputed = true;

            string productRoot = HostProductRootKey;
            if (productRoot == null || productRoot.Length == 0)
                return 0;

            // we have to find ourselves under CurrentUser\\Customization\\Environment
            productRoot += "\\Customization";
            RegistryKey cuKey = Registry.CurrentUser;
            // The key is opened read-only under HKEY_CURRENT_USER\<root>\Customization and is
            // closed once the value is read.
            cuKey = cuKey.OpenSubKey(productRoot);

            if (cuKey == null)
                return 0;

            object qEnvModeObj = cuKey.GetValue("environment");
            cuKey.Close();
            // A string value is parsed as a decimal integer, so "3" gives 3, and text that is not
            // a number gives 0. A DWORD value arrives as an int and is used as it is, and any
            // other value kind leaves the mode at 0.
            if (qEnvModeObj is string)
            {
                String strQModeString = qEnvModeObj as string;
                if (strQModeString == null || strQModeString.Length == 0)
                    return 0;

                try
                {
                    _mode = System.Convert.ToInt32(strQModeString);
                }
                catch (System.FormatException)
                {
                    _mode = 0;
                }
            }
            else if (qEnvModeObj is int)
            {
                _mode = (int)qEnvModeObj;
            }
            return _mode;
        }

        private static string GetVerifiedRootKeyFromIni()
        {

            // first get the ini file name
            string assemblyName = Assembly.GetCallingAssembly().Location;
            // The ini file is looked for in the directory of the calling assembly's location, cut
            // at its last backslash.
            string iniFileName = assemblyName.Substring(0, assemblyName.LastIndexOf("\\") + 1) + "identity.ini";

            // open the identity .ini file and parse its contents
            if (!File.Exists(iniFileName))
                return String.Empty;

            StreamReader iniFile = File.OpenText(iniFileName);

            // read the identity .ini file
            String temp = iniFile.ReadLine();
            // The first line must be exactly [ProductIdentity] with no surrounding spaces, and
            // only the one line after it is read.
            if (temp == null || !temp.Equals(@"[ProductIdentity]"))
            {
                iniFile.Close();
                return String.Empty;
            }

            // read the second line
            temp = iniFile.ReadLine();

            iniFile.Close();

            if (temp == null)
                return String.Empty;

            // get the product key
            int index = temp.IndexOf('=');
            if (index < 0)
                return String.Empty;

            string productRootKey = temp.Substring(index + 1);
            if (productRootKey == null || productRootKey.Length == 0)
                return String.Empty;

            // verify the product key
            string[] strings = productRootKey.Split(new char[] { '\\' }, 5);
            // A split limited to five parts gives exactly five only when the key has four or more
            // backslashes, so name=A\B\C\D\E passes and name=A\B\C is rejected.
            if (strings.Length != 5)
                return String.Empty;

            return productRootKey;
        }
    }
}
