/*
 * Reads and writes the MapGuide settings kept in the web application's appSettings: the web-tier
 * config file path and the admin user name and password. Each getter resolves its value on first
 * use and caches it in static fields guarded by a loaded flag, so later changes to the settings
 * are not seen by these properties. SetLoginInfo writes new values with the password encrypted.
 * TestLoginInfo tries a connection with candidate values and then restores MapGuideUtil's web-tier
 * setup, and CheckLoginInfo compares credentials with the stored ones.
 */
using System;
using System.IO;
using System.Security;
using System.Web.Configuration;
using Renritor.Data.Util;
using log4net;
using OSGeo.MapGuide;

namespace Renritor.Web.App
{
    using Exception = System.Exception; // System's, not the namespace Renritor.Exception
    static class MapGuideConfigUtil
    {
        private static readonly ILog logger = LogManager.GetLogger(typeof(MapGuideConfigUtil));
        public static readonly string CONFIG_FILE_APP_SETTING_KEY = @"MapGuideWeb_ConfigFile"; 
        public static readonly string ADMIN_USERNAME_APP_SETTING_KEY = @"MapGuide_Admin_Username";
        public static readonly string ADMIN_PASSWORD_APP_SETTING_KEY = @"MapGuide_Admin_Password";
        public static readonly string ADMIN_PASSWORD_ENCRYPTED_APP_SETTING_KEY = @"MapGuide_Admin_Password_Encrypted";
        /// <summary>
        /// A separate flag is needed because a null result, from a setting that points to a missing
        /// file, must also count as loaded.
        /// </summary>
        private static bool mIsConfigFilePathLoaded;
        private static string mDefaultConfigFile;
        public static string DefaultConfigFilePath
        {
            get
            {
                if (!mIsConfigFilePathLoaded)
                {
                    var configFile = WebConfigurationManager.AppSettings[CONFIG_FILE_APP_SETTING_KEY];
                    if (string.IsNullOrEmpty(configFile))
                    {
                        mDefaultConfigFile = InternalDefaultWebConfigFile;
                    }
                    else
                    {
                        try
                        {
                            // A rooted path is used only if the file exists; otherwise the
                            // property stays null.
                            if (Path.IsPathRooted(configFile))
                            {
                                if (File.Exists(configFile))
                                    mDefaultConfigFile = configFile;
                            }
                            else
                            {
                                string tbWebBinFolder = EnvironmentUtil.TBWebBinFolder;
                                var tbWebBinFolderTrimed = tbWebBinFolder.TrimEnd('\\');
                                // A relative setting is resolved from the parent of the bin
                                // folder: bin "C:\site\bin\" and setting "cfg/web.ini" give
                                // "C:\site\bin\..\cfg\web.ini", which GetFullPath turns into
                                // "C:\site\cfg\web.ini".
                                configFile =
                                    Path.GetFullPath(tbWebBinFolderTrimed + @"\..\" + configFile.Replace('/', '\\').TrimStart('\\'));
                                if (File.Exists(configFile))
                                    mDefaultConfigFile = configFile;
                            }
                        }
                        catch (IOException)
                        {
                        }
                    }
                    // The flag is set even when no file was found, so a file created afterwards is
                    // not picked up.
                    mIsConfigFilePathLoaded = true;
                }

                return mDefaultConfigFile;
            }
        }

        private static string mInternalDefaultWebConfigFile;
        private static bool mIsInternalDefaultWebConfigFileLoaded;
        /// <summary>
        /// Points two levels above the bin folder, so "C:\inst\site\bin" gives
        /// "C:\inst\webconfig.ini"; the value is an empty string when that file does not exist.
        /// </summary>
        private static string InternalDefaultWebConfigFile
        {
            get
            {
                if (!mIsInternalDefaultWebConfigFileLoaded)
                {
                    string tbWebBinFolder = EnvironmentUtil.TBWebBinFolder;
                    mInternalDefaultWebConfigFile = Path.GetFullPath(tbWebBinFolder.TrimEnd('\\') + @"\..\..\" + @"webconfig.ini");
                    try
                    {
                        if (!File.Exists(mInternalDefaultWebConfigFile))
                        {
                            mInternalDefaultWebConfigFile = string.Empty;
                        }
                    }
                    catch (IOException)
                    {
                    }
                    mIsInternalDefaultWebConfigFileLoaded = true;
                }

                return mInternalDefaultWebConfigFile;
            }
        }

        private static bool mIsAdminUsernameLoaded;
        private static string mDefaultAdminUsername;
        public static string DefaultAdminUsername
        {
            get
            {
                if (!mIsAdminUsernameLoaded)
                {
                    // The value is null when the setting is absent, and the null is cached too.
                    mDefaultAdminUsername = WebConfigurationManager.AppSettings[ADMIN_USERNAME_APP_SETTING_KEY];
                    mIsAdminUsernameLoaded = true;
                }

                return mDefaultAdminUsername;
            }
        }

        private static volatile bool mIsAdminPasswordLoaded;
        private static string mDefaultAdminPassword;
        public static string DefaultAdminPassword
        {
            get
            {
                if (!mIsAdminPasswordLoaded)
                {
                    var adminPassword = WebConfigurationManager.AppSettings[ADMIN_PASSWORD_APP_SETTING_KEY];
                    if (!string.IsNullOrEmpty(adminPassword))
                    {
                        bool isEncrypted;
                        // The password is decrypted unless the encrypted flag parses as false:
                        // "False" leaves it as plain text, while a missing or unparsable value
                        // such as "yes" fails TryParse and counts as encrypted.
                        if (!Boolean.TryParse(
                            WebConfigurationManager.AppSettings[ADMIN_PASSWORD_ENCRYPTED_APP_SETTING_KEY],
                            out isEncrypted) || isEncrypted)
                        {
                            try
                            {
                                if (!string.IsNullOrEmpty(adminPassword))
                                {
                                    adminPassword = Cryptography.Decrypt(adminPassword);
                                }
                            }
                            catch (Exception e)
                            {
                                // A decryption failure is rethrown as ArgumentException before the
                                // loaded flag is set, so the next read tries again.
                                throw new ArgumentException(Properties.Resources.ErrorDecryptDefaultAdminPassword, e);
                            }
                        }
                    }
                    mDefaultAdminPassword = adminPassword;
                    mIsAdminPasswordLoaded = true;
                }

                return mDefaultAdminPassword;
            }
        }

        /// <param name="configFile">if empty then use the embedded config file.</param>
        public static void SetLoginInfo(string configFile, string username, string password)
        {
            if (string.IsNullOrEmpty(username))
            {
                throw new ArgumentNullException("username");
            }

            // Opens the application's root web.config and replaces each of the four keys by
            // removing and re-adding it. The password is stored encrypted, or empty when none is
            // given, and the encrypted flag is always written as "True". The cached values above
            // are not cleared by this method.
            var syscfg = WebConfigurationManager.OpenWebConfiguration("~");
            syscfg.AppSettings.Settings.Remove(CONFIG_FILE_APP_SETTING_KEY);
            // With no file given, the internal default path is stored, which is an empty string
            // when that file is missing.
            syscfg.AppSettings.Settings.Add(CONFIG_FILE_APP_SETTING_KEY, String.IsNullOrEmpty(configFile) ? InternalDefaultWebConfigFile : configFile);
            syscfg.AppSettings.Settings.Remove(ADMIN_USERNAME_APP_SETTING_KEY);
            syscfg.AppSettings.Settings.Add(ADMIN_USERNAME_APP_SETTING_KEY, username);
            syscfg.AppSettings.Settings.Remove(ADMIN_PASSWORD_APP_SETTING_KEY);
            syscfg.AppSettings.Settings.Add(ADMIN_PASSWORD_APP_SETTING_KEY, string.IsNullOrEmpty(password) ? string.Empty : Cryptography.Encrypt(password));
            syscfg.AppSettings.Settings.Remove(ADMIN_PASSWORD_ENCRYPTED_APP_SETTING_KEY);
            syscfg.AppSettings.Settings.Add(ADMIN_PASSWORD_ENCRYPTED_APP_SETTING_KEY, true.ToString());
            syscfg.Save();
        }

        /// <summary>
        /// Checks that the given file and credentials can open a MapGuide connection, and throws
        /// when they cannot.
        /// </summary>
        public static void TestLoginInfo(string configFile, string username, string password)
        {
            string usedWebConfigFile = string.IsNullOrEmpty(configFile) ? InternalDefaultWebConfigFile : configFile;
            if (password == null) password = string.Empty;

            // Connect re-initialises the web tier with the tested file, so the current setup is
            // remembered here and restored in the finally block.
            var originalSetup = MapGuideUtil.CurrentConfigFile;
            try
            {
                if (Path.IsPathRooted(usedWebConfigFile))
                {
                    if (!File.Exists(usedWebConfigFile))
                        throw new ArgumentException(string.Format(Properties.Resources.Exception_FileNotFound, usedWebConfigFile));
                }
                else
                {
                    string tbWebBinFolder = EnvironmentUtil.TBWebBinFolder;
                    var tbWebBinFolderTrimed = tbWebBinFolder.TrimEnd('\\');
                    // The path is resolved the same way as a relative DefaultConfigFilePath, but a
                    // missing file throws instead of being ignored.
                    usedWebConfigFile =
                        Path.GetFullPath(tbWebBinFolderTrimed + @"\..\" + usedWebConfigFile.Replace('/', '\\').TrimStart('\\'));
                    if (!File.Exists(usedWebConfigFile))
                        throw new ArgumentException(string.Format(Properties.Resources.Exception_FileNotFound, usedWebConfigFile));
                }

                var conn = MapGuideUtil.Connect(usedWebConfigFile, username, password);
                // The connection only proves that the login works and is closed at once.
                conn.Dispose();
            }
            catch (MgAuthenticationFailedException mgAuthException)
            {
                logger.Warn("Test mapguide login fails", mgAuthException);
                // Bad credentials surface as SecurityException; any other failure is logged and
                // rethrown unchanged.
                throw new SecurityException(Properties.Resources.Exception_InvalidUsernameOrPassword, mgAuthException);
            }
            catch (Exception exception)
            {
                logger.Warn("Test mapguide login fails", exception);
                throw;
            }
            finally
            {
                try
                {
                    // Only a change of config file, compared ignoring case, triggers a restore;
                    // with no earlier setup the web tier is just marked uninitialised. A failure
                    // here is only logged, so it does not replace the test's own result.
                    if (!string.Equals(MapGuideUtil.CurrentConfigFile, originalSetup, StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (string.IsNullOrEmpty(originalSetup))
                        {
                            MapGuideUtil.IsMgWebTierInited = false;
                        }
                        else
                        {
                            MapGuideUtil.InitMgWebTier(originalSetup);
                        }
                    }
                }
                catch (Exception exception)
                {
                    logger.Warn("Fail to init original web tier", exception);
                }
            }
        }

        public static bool CheckLoginInfo(string username, string password)
        {
            // Both comparisons are case-sensitive, and the password is compared with the decrypted
            // stored value.
            return string.Equals(username, DefaultAdminUsername, StringComparison.InvariantCulture) &&
                   string.Equals(password, DefaultAdminPassword, StringComparison.InvariantCulture);
        }
    }
}
