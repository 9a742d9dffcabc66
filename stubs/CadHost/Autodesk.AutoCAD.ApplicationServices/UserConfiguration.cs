// Stand-in for the CAD program's user profile settings (Application.UserConfigurationManager,
// IConfigurationSection): sections of named values, kept for the life of the process.
using System;
using System.Collections.Generic;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public static partial class Application
    {
        public static UserConfigurationManager UserConfigurationManager { get; } = new UserConfigurationManager();
    }

    public sealed class UserConfigurationManager
    {
        private readonly ConfigurationSection currentProfile = new ConfigurationSection();

        public IConfigurationSection OpenCurrentProfile() { return currentProfile; }
    }

    public interface IConfigurationSection : IDisposable
    {
        bool ContainsSubsection(string name);
        IConfigurationSection CreateSubsection(string name);
        IConfigurationSection OpenSubsection(string name);
        object ReadProperty(string name, object defaultValue);
        void WriteProperty(string name, object value);
        void Close();
    }

    internal sealed class ConfigurationSection : IConfigurationSection
    {
        private readonly Dictionary<string, ConfigurationSection> subsections = new Dictionary<string, ConfigurationSection>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<string, object> properties = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        public bool ContainsSubsection(string name) { return subsections.ContainsKey(name); }

        public IConfigurationSection CreateSubsection(string name)
        {
            if (!subsections.ContainsKey(name))
                subsections[name] = new ConfigurationSection();
            return subsections[name];
        }

        /// <summary>A subsection that does not exist opens as null.</summary>
        public IConfigurationSection OpenSubsection(string name)
        {
            ConfigurationSection section;
            return subsections.TryGetValue(name, out section) ? section : null;
        }

        public object ReadProperty(string name, object defaultValue)
        {
            object value;
            return properties.TryGetValue(name, out value) ? value : defaultValue;
        }

        public void WriteProperty(string name, object value) { properties[name] = value; }

        public void Close() { }

        public void Dispose() { }
    }
}
