// Stand-in for the map server's rendering service, as the web plot library (156) renders a plot's maps: a PNG of the
// requested size in the requested background colour (the map server's renderer, which draws the layers, is not here);
// and the members 156 calls on runtime maps and colours: the session a map was opened in, saving a map without its
// service, the layers as a list, a colour from a System.Drawing colour.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;

namespace OSGeo.MapGuide
{
    public partial class MgRenderingService : MgService
    {
        /// <summary>The map's extent within the envelope drawn as an image of the size and format (PNG, JPG, GIF; else PNG) over the background colour.</summary>
        public MgByteReader RenderMap(MgMap map, MgSelection selection, MgEnvelope extents, int width, int height, MgColor backgroundColor, string format, bool keepSelection)
        {
            if (map == null)
                throw new ArgumentNullException("map");
            if (width <= 0 || height <= 0)
                throw new ArgumentOutOfRangeException(width <= 0 ? "width" : "height");
            using (Bitmap image = new Bitmap(width, height, PixelFormat.Format32bppArgb))
            using (Graphics g = Graphics.FromImage(image))
            using (MemoryStream stream = new MemoryStream())
            {
                g.Clear(backgroundColor == null ? System.Drawing.Color.White
                    : System.Drawing.Color.FromArgb(backgroundColor.Alpha, backgroundColor.Red, backgroundColor.Green, backgroundColor.Blue));
                string upper = (format ?? string.Empty).ToUpperInvariant();
                ImageFormat imageFormat = upper == "JPG" || upper == "JPEG" ? ImageFormat.Jpeg : upper == "GIF" ? ImageFormat.Gif : ImageFormat.Png;
                image.Save(stream, imageFormat);
                return new MgByteReader(stream.ToArray(), imageFormat == ImageFormat.Png ? "image/png" : imageFormat == ImageFormat.Jpeg ? "image/jpeg" : "image/gif");
            }
        }
    }

    public partial class MgService
    {
        /// <summary>The session of the user the site connection that made the service was opened with; empty for none.</summary>
        internal string SessionId { get; set; }
    }

    public abstract partial class MgMapBase
    {
        /// <summary>The session the map was created or opened in (its resource service's); empty for none.</summary>
        protected internal string sessionId = string.Empty;

        public string GetSessionId()
        {
            return sessionId;
        }

        public string SessionId { get { return GetSessionId(); } }
    }

    public partial class MgMap
    {
        /// <summary>Saves the map under its name, as Save(resourceService) does.</summary>
        public void Save()
        {
            Save(null);
        }
    }

    public partial class MgLayerCollection : IList<MgLayerBase>
    {
        public bool IsReadOnly { get { return false; } }
    }

    public partial class MgColor
    {
        public MgColor(System.Drawing.Color color)
            : this(color.ToArgb().ToString("X8", CultureInfo.InvariantCulture))
        {
        }
    }
}
