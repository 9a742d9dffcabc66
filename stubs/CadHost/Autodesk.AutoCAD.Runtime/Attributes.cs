// Stand-in for the CAD program's Autodesk.AutoCAD.Runtime attributes and interfaces that tell the
// host which classes of a plug-in to start and which methods are commands.
using System;

namespace Autodesk.AutoCAD.Runtime
{
    /// <summary>Called by the host when the plug-in is loaded (Initialize) and when it exits (Terminate).</summary>
    public interface IExtensionApplication
    {
        void Initialize();
        void Terminate();
    }

    /// <summary>Names the plug-in's IExtensionApplication class; without it the host scans all types.</summary>
    [AttributeUsage(AttributeTargets.Assembly)]
    public sealed class ExtensionApplicationAttribute : Attribute
    {
        public ExtensionApplicationAttribute(Type type) { Type = type; }
        public Type Type { get; private set; }
    }

    /// <summary>Names a class holding commands; when an assembly has none, the host scans all types.</summary>
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public sealed class CommandClassAttribute : Attribute
    {
        public CommandClassAttribute(Type type) { Type = type; }
        public Type Type { get; private set; }
    }

    [Flags]
    public enum CommandFlags
    {
        Modal = 0,
        Redraw = 4, NoHistory = 0x100000, NoActionRecording = 0x400000,
        UsePickSet = 2,
        Session = 0x20000,
        NoUndoMarker = 8,
    }

    /// <summary>Registers a method as a command under its global name and group.</summary>
    [AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
    public sealed partial class CommandMethodAttribute : Attribute
    {
        public CommandMethodAttribute(string globalName) : this("", globalName, CommandFlags.Modal) { }

        public CommandMethodAttribute(string groupName, string globalName, CommandFlags flags)
        {
            GroupName = groupName;
            GlobalName = globalName;
            Flags = flags;
        }

        public CommandMethodAttribute(string groupName, string globalName, string localizedNameId, CommandFlags flags)
            : this(groupName, globalName, flags)
        {
            LocalizedNameId = localizedNameId;
        }

        public CommandMethodAttribute(string groupName, string globalName, string localizedNameId, CommandFlags flags,
            Type contextMenuExtensionType, string helpFileName, string helpTopic)
            : this(groupName, globalName, flags)
        {
            LocalizedNameId = localizedNameId;
        }

        public string GroupName { get; private set; }
        public string GlobalName { get; private set; }
        public string LocalizedNameId { get; private set; }
        public CommandFlags Flags { get; private set; }
    }
}
