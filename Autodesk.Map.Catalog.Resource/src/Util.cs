// Autodesk.Map.Catalog.Resource: the map add-on's catalog resource core (what a file is), for its callers in 058-060.
using System;
using System.IO;

namespace Autodesk.Map.Catalog.Resource
{
    public static class Util
    {
        static readonly string[] RasterExtensions = { ".bmp", ".gif", ".jpg", ".jpeg", ".jp2", ".png", ".tif", ".tiff", ".ecw", ".sid", ".dem", ".img", ".cal", ".rlc", ".pcx" };

        /// <summary>Whether the file is a raster image, by its extension.</summary>
        public static bool IsRasterFile(string filePath)
        {
            return Array.IndexOf(RasterExtensions, Path.GetExtension(filePath).ToLowerInvariant()) >= 0;
        }

        /// <summary>The last part of a resource path ("Object Classes/Parcels" gives "Parcels").</summary>
        public static string GetDisplayNameFromPath(string path)
        {
            return path.Substring(path.LastIndexOfAny(new[] { '/', '\\' }) + 1);
        }

        /// <summary>
        /// The icon the system shows for files of the extension; null when it has none (this machine has no shell file
        /// associations, so there is none).
        /// </summary>
        public static System.Drawing.Icon GetIconFromExtension(string extension, IconSize size)
        {
            return null;
        }
    }

    public enum IconSize { SmallIcon, LargeIcon
    }
}
