using System;
using System.Collections.Generic;
using System.Configuration;
using Renritor.Data.Provider;

namespace Renritor.Forms
{
    /// <summary>What a user signs in with: name, password, the system database and the workspace to open (may be empty).</summary>
    [Serializable]
    public class LoginInfo
    {
        public LoginInfo(string username, string password, ConnectionIdentifier connectionIdentifier, string workspace)
        {
            Username = username;
            Password = password;
            ConnectionIdentifier = connectionIdentifier;
            Workspace = workspace;
        }

        public string Username { get; private set; }
        public string Password { get; private set; }
        public ConnectionIdentifier ConnectionIdentifier { get; private set; }
        public string Workspace { get; private set; }
    }

    /// <summary>
    /// A plug-in that signs the user in without the login form (for example from the web server's
    /// own sign-in). The plug-ins are the types the setting LoginPlugIns lists (separated by ';').
    /// </summary>
    public abstract class AbstractLoginPlugIn
    {
        /// <summary>True when the plug-in can sign users in here.</summary>
        public abstract bool Initialize(object context);

        /// <summary>The sign-in of the named user, or null when the plug-in has none.</summary>
        public abstract LoginInfo GetLoginInfo(string userName);

        public static IList<AbstractLoginPlugIn> GetLoginPlugIns()
        {
            List<AbstractLoginPlugIn> plugIns = new List<AbstractLoginPlugIn>();
            string names = ConfigurationManager.AppSettings["LoginPlugIns"];
            if (string.IsNullOrEmpty(names))
                return plugIns;
            foreach (string name in names.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
                plugIns.Add((AbstractLoginPlugIn)Activator.CreateInstance(Type.GetType(name.Trim(), true)));
            return plugIns;
        }
    }

    /// <summary>Helpers of the product's web output.</summary>
    public static partial class Tools
    {
        /// <summary>The text as the inside of a JavaScript string literal.</summary>
        public static string ToJava(string text)
        {
            return System.Web.HttpUtility.JavaScriptStringEncode(text);
        }
    }
}
