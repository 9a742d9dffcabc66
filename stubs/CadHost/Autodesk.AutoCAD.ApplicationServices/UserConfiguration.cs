// Stand-in for the CAD program's user profile settings (Autodesk.AutoCAD.ApplicationServices
// UserConfigurationManager, IConfigurationSection) and its main window: profile sections keep their
// values in memory for the session.
using System;
using System.Collections.Generic;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed class Window
    {
        public IntPtr Handle { get { return IntPtr.Zero; } }
    }

    public interface IConfigurationSection : IDisposable
    {
        object ReadProperty(string name, object defaultValue);
        void WriteProperty(string name, object value);
        bool Contains(string name);
        IConfigurationSection OpenSubsection(string name);
    }

    public sealed class UserConfigurationManager
    {
        private readonly ConfigurationSection profiles = new ConfigurationSection();

        public string CurrentProfile { get; private set; } = "<<Unnamed Profile>>";

        public IConfigurationSection OpenCurrentProfile() { return profiles.OpenSubsection(CurrentProfile); }

        /// <summary>A dialog's settings, kept under its type name.</summary>
        public IConfigurationSection OpenDialogSection(object dialog)
        {
            return OpenCurrentProfile().OpenSubsection("Dialogs").OpenSubsection(dialog.GetType().FullName);
        }

        public void SetCurrentProfile(string name)
        {
            CurrentProfile = name;
            Application.SetSystemVariable("CPROFILE", name);
        }
    }

    internal sealed class ConfigurationSection : IConfigurationSection
    {
        private readonly Dictionary<string, object> values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<string, ConfigurationSection> sections = new Dictionary<string, ConfigurationSection>(StringComparer.OrdinalIgnoreCase);

        public object ReadProperty(string name, object defaultValue)
        {
            object value;
            return values.TryGetValue(name, out value) ? value : defaultValue;
        }

        public void WriteProperty(string name, object value) { values[name] = value; }

        public bool Contains(string name) { return values.ContainsKey(name) || sections.ContainsKey(name); }

        public IConfigurationSection OpenSubsection(string name)
        {
            ConfigurationSection section;
            if (!sections.TryGetValue(name, out section))
                sections[name] = section = new ConfigurationSection();
            return section;
        }

        public void Dispose() { }
    }
}
