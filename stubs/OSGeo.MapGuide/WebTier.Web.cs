// Stand-in for the map server's web tier (MapGuideApi.MgInitializeWebTier with its webconfig.ini, the
// site with its sessions, web layouts) and the site's errors. The server runs in the process: the
// ini names its address (which must be this machine), its users ([ServerUsers] name = password;
// the platform stand-in's user information keeps no password, so only the name is checked) and the
// folder whose files make up its library (Repository, relative to the ini: Library/Path/Name.Type).
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Xml.Linq;

namespace OSGeo.MapGuide
{
    public static class MapGuideApi
    {
        private static readonly object Sync = new object();
        private static string initializedPath;

        internal static Dictionary<string, Dictionary<string, string>> Config { get; private set; }

        /// <summary>Reads the web tier's configuration and loads the server's library from its folder (once per file).</summary>
        public static void MgInitializeWebTier(string configFile)
        {
            lock (Sync)
            {
                string path = Path.GetFullPath(configFile);
                if (path == initializedPath)
                    return;
                if (!File.Exists(path))
                    throw new MgException("Web tier configuration not found: " + configFile);
                Config = ReadIni(path);
                string repository = Setting("GeneralProperties", "Repository");
                if (!string.IsNullOrEmpty(repository))
                    LoadLibrary(Path.Combine(Path.GetDirectoryName(path), repository));
                initializedPath = path;
            }
        }

        internal static string Setting(string section, string key)
        {
            Dictionary<string, string> values;
            string value;
            return Config != null && Config.TryGetValue(section, out values) && values.TryGetValue(key, out value) ? value : null;
        }

        private static Dictionary<string, Dictionary<string, string>> ReadIni(string path)
        {
            var sections = new Dictionary<string, Dictionary<string, string>>(StringComparer.OrdinalIgnoreCase);
            Dictionary<string, string> current = null;
            foreach (string raw in File.ReadAllLines(path))
            {
                string line = raw.Trim();
                if (line.Length == 0 || line[0] == ';' || line[0] == '#')
                    continue;
                if (line[0] == '[' && line.EndsWith("]"))
                {
                    string name = line.Substring(1, line.Length - 2).Trim();
                    if (!sections.TryGetValue(name, out current))
                        sections[name] = current = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                    continue;
                }
                int eq = line.IndexOf('=');
                if (eq > 0 && current != null)
                    current[line.Substring(0, eq).Trim()] = line.Substring(eq + 1).Trim();
            }
            return sections;
        }

        private static void LoadLibrary(string folder)
        {
            string library = Path.Combine(folder, MgRepositoryType.Library);
            if (!Directory.Exists(library))
                return;
            var service = new MgResourceService();
            foreach (string file in Directory.GetFiles(library, "*.*", SearchOption.AllDirectories))
            {
                string relative = file.Substring(library.Length).TrimStart(Path.DirectorySeparatorChar).Replace(Path.DirectorySeparatorChar, '/');
                service.SetResource(new MgResourceIdentifier(MgRepositoryType.Library + "://" + relative), new MgByteReader(File.ReadAllText(file), MgMimeType.Xml), null);
            }
        }
    }

    public partial class MgUserInformation
    {
        /// <summary>The user of an existing session.</summary>
        public MgUserInformation(string sessionId)
        {
            SessionId = sessionId;
        }

        public string SessionId { get; private set; }
    }

    /// <summary>The site: signs a user in and creates and destroys the sessions.</summary>
    public class MgSite : MgGuardDisposable
    {
        private static readonly HashSet<string> Sessions = new HashSet<string>();
        private MgUserInformation user;

        public void Open(MgUserInformation userInformation)
        {
            string address = MapGuideApi.Setting("SiteConnectionProperties", "IpAddress");
            IPAddress ip;
            if (address == null || !IPAddress.TryParse(address, out ip) || !IPAddress.IsLoopback(ip))
                throw new MgConnectionFailedException("Cannot connect to the site server at " + address);
            if (!string.IsNullOrEmpty(userInformation.SessionId))
            {
                lock (Sessions)
                    if (!Sessions.Contains(userInformation.SessionId))
                        throw new MgAuthenticationFailedException("Session not found: " + userInformation.SessionId);
            }
            else if (MapGuideApi.Setting("ServerUsers", userInformation.UserName ?? string.Empty) == null)
            {
                throw new MgUserNotFoundException("User not found: " + userInformation.UserName);
            }
            user = userInformation;
        }

        /// <summary>A new session of the signed-in user, named as the server names them (id, locale, server).</summary>
        public string CreateSession()
        {
            if (user == null)
                throw new MgAuthenticationFailedException("The site is not open.");
            string session = Guid.NewGuid().ToString() + "_en_7F0000010AFC0AFB0AFA";
            lock (Sessions)
                Sessions.Add(session);
            return session;
        }

        public void DestroySession(string session)
        {
            lock (Sessions)
                Sessions.Remove(session);
        }

        /// <summary>Closes the connection: the site must be opened again before the next call.</summary>
        public void Close()
        {
            user = null;
        }
    }

    /// <summary>A web layout resource: the map it shows.</summary>
    public class MgWebLayout : MgResource
    {
        private readonly XDocument document;

        public MgWebLayout(MgResourceService resourceService, MgResourceIdentifier webLayout)
        {
            document = XDocument.Parse(resourceService.GetResourceContent(webLayout).ToString());
        }

        public string GetMapDefinition()
        {
            foreach (XElement map in document.Root.Elements("Map"))
                return (string)map.Element("ResourceId") ?? string.Empty;
            return string.Empty;
        }
    }

    public class MgHttpHeader : MgDisposable
    {
    }

    public class MgGeometryTypeInfo : MgSerializable
    {
    }

    public partial class MgDateTime
    {
        /// <summary>Now.</summary>
        public MgDateTime()
        {
            Value = DateTime.Now;
        }
    }

    public class MgConnectionFailedException : MgException
    {
        public MgConnectionFailedException(string message) : base(message) { }
    }

    public class MgAuthenticationFailedException : MgException
    {
        public MgAuthenticationFailedException(string message) : base(message) { }
    }

    public class MgUserNotFoundException : MgException
    {
        public MgUserNotFoundException(string message) : base(message) { }
    }

    public class MgInvalidPasswordException : MgException
    {
        public MgInvalidPasswordException(string message) : base(message) { }
    }

    public class MgFdoException : MgException
    {
        public MgFdoException(string message) : base(message) { }
    }
}
