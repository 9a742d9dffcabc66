/*
 * Holds a user name, password and remember-password flag for map publishing, set through the
 * three-argument constructor or the property setters. The parameterless constructor starts with
 * empty strings and the flag off.
 */
using System;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.MapPublish
{
    /// <summary>
    /// Stores map publish information
    /// </summary>
    public class MapPublishSettings
    {
        private bool m_bRememberPassword;
        private string m_userName;
        private string m_password;

        /// <summary>
        /// Stores the arguments as given, so a null name or password is kept, unlike the empty
        /// strings the parameterless constructor uses.
        /// </summary>
        public MapPublishSettings(string userName, string password,
            [MarshalAs(UnmanagedType.U1)] bool rememberPassword)
        {
            m_bRememberPassword = rememberPassword;
            m_userName = userName;
            m_password = password;
        }
        public MapPublishSettings()
        {
            m_bRememberPassword = false;
            m_userName = String.Empty;
            m_password = String.Empty;
        }
        /// <summary>
        /// True if password should be saved between sessions, false if not
        /// </summary>
        public bool RememberPassword
        {
            // U1 marshals the flag as a single byte for native callers instead of the default
            // four-byte BOOL.
            [return: MarshalAs(UnmanagedType.U1)]
            get { return m_bRememberPassword;}
            [param : MarshalAs(UnmanagedType.U1)]
            set { m_bRememberPassword = value; }
        }
        /// <summary>
        /// User name
        /// </summary>
        public string UserName
        {
            get { return m_userName; }
            set { m_userName = value; }
        }
        /// <summary>
        /// Password
        /// </summary>
        public string Password
        {
            get { return m_password; }
            set { m_password = value; }
        }
    }
}
