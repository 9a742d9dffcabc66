using System;
using System.Collections.Generic;
using System.Drawing;

namespace Renritor.ImageResources.Web
{
    /// <summary>
    /// The product's named images the web pages show (Pics/&lt;name&gt;.&lt;type&gt;). The product's pictures
    /// did not come with it: each name the pages use stands as a blank placeholder.
    /// </summary>
    public static class Images
    {
        private static readonly Dictionary<string, Size> Named = new Dictionary<string, Size>(StringComparer.OrdinalIgnoreCase)
        {
            { "Workspace", new Size(16, 16) }
        };

        /// <summary>A blank image, for a name or file that has none.</summary>
        public static Bitmap Empty
        {
            get { return new Bitmap(1, 1); }
        }

        public static bool ImageExists(string name)
        {
            return Named.ContainsKey(name);
        }

        /// <summary>The image of the name (a new bitmap); null when there is none.</summary>
        public static Bitmap GetImage(string name)
        {
            Size size;
            return Named.TryGetValue(name, out size) ? new Bitmap(size.Width, size.Height) : null;
        }
    }
}
