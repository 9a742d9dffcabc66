// Stand-in for the CAD program's system objects (Autodesk.AutoCAD.Runtime.SystemObjects): its
// system variables, the dictionary of runtime classes, the service dictionary and the module loader.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.AutoCAD.Runtime
{
    public static class SystemObjects
    {
        private static readonly SystemVariableCollection variables = new SystemVariableCollection();
        private static readonly Dictionary classes = new Dictionary();
        private static readonly Dictionary services = new Dictionary();
        private static readonly DynamicLinker linker = new DynamicLinker();

        public static SystemVariableCollection Variables { get { return variables; } }

        /// <summary>The runtime classes of the drawing objects, by their class names (AcDbLine, ...).</summary>
        public static Dictionary ClassDictionary
        {
            get
            {
                // Filled on first read with the non-abstract DBObject types of this stub's own
                // assembly only, whereas AutoCAD's class dictionary holds every registered runtime
                // class.
                if (classes.Count == 0)
                    foreach (Type type in typeof(DBObject).Assembly.GetTypes().Where(t => typeof(DBObject).IsAssignableFrom(t) && !t.IsAbstract))
                        classes.Add(RXClass.GetClass(type));
                return classes;
            }
        }

        public static Dictionary ServiceDictionary { get { return services; } }

        public static DynamicLinker DynamicLinker { get { return linker; } }
    }

    /// <summary>A runtime dictionary of named objects.</summary>
    public class Dictionary : IEnumerable
    {
        private readonly List<KeyValuePair<string, object>> entries = new List<KeyValuePair<string, object>>();

        internal void Add(RXClass rxClass) { entries.Add(new KeyValuePair<string, object>(rxClass.Name, rxClass)); }

        public int Count { get { return entries.Count; } }

        public bool Contains(string name) { return entries.Any(e => e.Key == name); }

        public object At(string name) { return entries.Where(e => e.Key == name).Select(e => e.Value).FirstOrDefault(); }

        public object At(int index) { return entries[index].Value; }

        public DictionaryEnumerator GetEnumerator() { return new DictionaryEnumerator(entries); }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class DictionaryEnumerator : IEnumerator
    {
        private readonly List<KeyValuePair<string, object>> entries;
        private int index = -1;

        internal DictionaryEnumerator(List<KeyValuePair<string, object>> entries) { this.entries = entries; }

        public string Key { get { return entries[index].Key; } }

        public object Current { get { return entries[index].Value; } }

        public bool MoveNext() { return ++index < entries.Count; }

        public void Reset() { index = -1; }
    }

    /// <summary>Loads program modules; the stand-in has no native modules, so a load fails.</summary>
    public partial class DynamicLinker
    {
        /// <summary>
        /// No module is ever loaded in this stub: the call returns false and prints a message only
        /// when printErrors is set, where AutoCAD loads the named module.
        /// </summary>
        public bool LoadModule(string fileName, bool printErrors, bool workingDirectory)
        {
            if (printErrors)
                CadHost.Host.Show("Unable to load " + fileName);
            return false;
        }

        public bool IsModuleLoaded(string name) { return false; }

        public bool UnloadModule(string fileName, bool forceUnload) { return false; }
    }
}
