// Stand-in for the CAD program's user profile settings (Autodesk.AutoCAD.ApplicationServices
// UserConfigurationManager, IConfigurationSection): profile sections keep their values in memory for
// the session.
using System;
using System.Collections.Generic;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public static partial class Application
    {
        public static UserConfigurationManager UserConfigurationManager { get; } = new UserConfigurationManager();
    }

    public interface IConfigurationSection : IDisposable
    {
        object ReadProperty(string name, object defaultValue);
        void WriteProperty(string name, object value);
        bool Contains(string name);
        bool ContainsSubsection(string name);
        IConfigurationSection CreateSubsection(string name);
        IConfigurationSection OpenSubsection(string name);
        void Close();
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

        public bool ContainsSubsection(string name) { return sections.ContainsKey(name); }

        public IConfigurationSection CreateSubsection(string name) { return OpenSubsection(name); }

        /// <summary>A subsection that does not exist yet is made when opened.</summary>
        public IConfigurationSection OpenSubsection(string name)
        {
            ConfigurationSection section;
            if (!sections.TryGetValue(name, out section))
                sections[name] = section = new ConfigurationSection();
            return section;
        }

        /// <summary>
        /// Closing or disposing a section does nothing here, and its values live only in memory for
        /// the session, where AutoCAD keeps them in the stored user profile.
        /// </summary>
        public void Close() { }

        public void Dispose() { }
    }
}
