// Autodesk.Map.Metadata.Common: the map add-on's shared metadata library (a tree of composite items, the catalog's
// shared constants and paths), for their callers in 058-060.
using System;
using System.Collections.ObjectModel;
using System.IO;
using Autodesk.Map.Metadata.Common.Collections;

namespace Autodesk.Map.Metadata.Common
{
    /// <summary>An item of a tree (a catalog resource): its name, its parent and its children.</summary>
    public interface IComposite
    {
        string DisplayName { get; }
        IComposite Parent { get; }
        bool HasChildren { get; }
        GenericCollection<IComposite> Items { get; }
    }

    public static class CommonUtility
    {
        /// <summary>Decimal places kept for the numbers written into metadata (coordinates, projection parameters).</summary>
        public const int PRECISION = 6;

        /// <summary>
        /// A file's path as others on the network reach it: a path that already names a share stays; a local path is
        /// given in full (this machine maps no network drives, whose paths would take their share's name).
        /// </summary>
        public static string LocalPathToUNC(string localPath)
        {
            if (string.IsNullOrEmpty(localPath) || localPath.StartsWith(@"\\")) return localPath;
            return Path.GetFullPath(localPath);
        }
    }
}

namespace Autodesk.Map.Metadata.Common.Collections
{
    /// <summary>A list of items of one kind.</summary>
    public class GenericCollection<T> : Collection<T>
    {
    }
}
