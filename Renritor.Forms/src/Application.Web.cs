using System;
using System.Collections.Generic;
using Renritor.Settings;

namespace Renritor.Forms
{
    /// <summary>What a session's application holds for the web site: its shared values, settings and web page state.</summary>
    public partial class Application
    {
        private readonly SharedValues sharedValues = new SharedValues();
        private readonly ApplicationSettings settings = new ApplicationSettings();
        private readonly WebState web = new WebState();
        private readonly Renritor.Services.ServiceContainer services = new Renritor.Services.ServiceContainer();

        public Renritor.Services.ServiceContainer Services
        {
            get { return services; }
        }

        /// <summary>Values the web pages and the session's logic share by name (map server session, workspace, ...).</summary>
        public SharedValues SharedValues
        {
            get { return sharedValues; }
        }

        public ApplicationSettings Settings
        {
            get { return settings; }
        }

        public WebState Web
        {
            get { return web; }
        }

        /// <summary>The application's open documents (the open workspace's).</summary>
        public Documents Documents
        {
            get { return new Documents(this); }
        }

        /// <summary>The session's map interface; null until one is loaded.</summary>
        public Renritor.Map.MapInterface MapInterface { get; set; }

        /// <summary>The product's root folder (the one holding the assemblies' bin folder), with its trailing separator.</summary>
        public string RootDirectory
        {
            get { return System.IO.Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory.TrimEnd(System.IO.Path.DirectorySeparatorChar)) + System.IO.Path.DirectorySeparatorChar; }
        }
    }

    /// <summary>The open documents of an application by name, and the active one.</summary>
    public partial class Documents : IEnumerable<Document>
    {
        private readonly Application application;

        public Documents(Application application)
        {
            this.application = application;
        }

        /// <summary>The document the user works in; null when none is open.</summary>
        public Document Active
        {
            get { return application.Document; }
            set
            {
                if (value == null || value != application.Document)
                    throw new ArgumentException("The document is not open in this application.");
            }
        }

        /// <summary>The open document of the name; null when none.</summary>
        public Document this[string name]
        {
            get { return application.Document != null && string.Equals(application.Document.Name, name, StringComparison.OrdinalIgnoreCase) ? application.Document : null; }
        }

        /// <summary>Opens the workspace of the document of the name, without a window, as the application's document.</summary>
        public Document Open(string name, DocumentViews views, object window, bool withoutWindow)
        {
            if (!application.OpenWorkspace(name))
                throw new InvalidOperationException(application.InitErrors.Description);
            return application.Document;
        }

        /// <summary>Has the web page show the active document's map again.</summary>
        public void Refresh()
        {
            application.Web.AddJavaScriptCode("if (typeof(Refresh) == 'function') { Refresh(); }");
        }

        public IEnumerator<Document> GetEnumerator()
        {
            if (application.Document != null)
                yield return application.Document;
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>Named string values of a session; an unset one is empty.</summary>
    public class SharedValues
    {
        private readonly Dictionary<string, string> values = new Dictionary<string, string>();

        public string GetValue(string key)
        {
            lock (values)
            {
                string value;
                return values.TryGetValue(key, out value) ? value : string.Empty;
            }
        }

        public bool ContainsKey(string key)
        {
            lock (values)
                return values.ContainsKey(key);
        }

        public void SetValue(string key, string value)
        {
            lock (values)
                values[key] = value;
        }
    }

    /// <summary>The session's web viewer and the script code its logic adds to the next page.</summary>
    public partial class WebState
    {
        private readonly List<string> javaScriptCode = new List<string>();

        public WebViewerType WebViewerType { get; set; }

        public void AddJavaScriptCode(string code)
        {
            lock (javaScriptCode)
                javaScriptCode.Add(code);
        }

        /// <summary>The code added since the last call, which clears it.</summary>
        public string TakeJavaScriptCode()
        {
            lock (javaScriptCode)
            {
                string code = string.Join("\n", javaScriptCode.ToArray());
                javaScriptCode.Clear();
                return code;
            }
        }
    }

    /// <summary>The map server viewer a workspace is shown in.</summary>
    public enum WebViewerType
    {
        MapGuide2006 = 0,
        Ajax = 1,
        Fusion = 2,
        NonWeb = 3,
        /// <summary>The HTML5 viewer.</summary>
        GeosynHtml5 = 4,
        /// <summary>The DWF viewer (the 2006 viewer's kind).</summary>
        WebViewerDWF = MapGuide2006,
        /// <summary>The flexible layout as the position finder's page names it.</summary>
        FusionCustomized = Fusion,
        /// <summary>The viewer with the map tool bar (the AJAX viewer's).</summary>
        Map = Ajax
    }
}
