using System;
using Renritor.Map;

namespace Renritor.CommandRegistry.API
{
    /// <summary>Flags of a command.</summary>
    [Flags]
    public enum TBCommandFlags
    {
        None = 0
    }

    /// <summary>
    /// Marks a method of a commands object as a command: its name, the resource key of its
    /// caption, flags, its id, its map flags, and whether it shows checked.
    /// </summary>
    [AttributeUsage(AttributeTargets.Method)]
    public sealed class TBCommandAttribute : Attribute
    {
        public TBCommandAttribute(string name, string resourceKey, TBCommandFlags flags, string guid, MapCommandFlags mapFlags, bool checkable)
        {
            Name = name;
            ResourceKey = resourceKey;
            Flags = flags;
            Guid = new Guid(guid);
            MapFlags = mapFlags;
            Checkable = checkable;
        }

        public string Name { get; private set; }
        public string ResourceKey { get; private set; }
        public TBCommandFlags Flags { get; private set; }
        public Guid Guid { get; private set; }
        public MapCommandFlags MapFlags { get; private set; }
        public bool Checkable { get; private set; }
    }

    /// <summary>An exception a command threw; a handler sets Handled to keep it from going on.</summary>
    public class UnhandledExceptionEventArgs : EventArgs
    {
        public UnhandledExceptionEventArgs(System.Exception exception)
        {
            Exception = exception;
        }

        public System.Exception Exception { get; private set; }

        public bool Handled { get; set; }
    }
}
