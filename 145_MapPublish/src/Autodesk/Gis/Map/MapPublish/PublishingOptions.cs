using System.Drawing;
using System.Windows;
using System.Windows.Forms;
using Bitmap = System.Drawing.Bitmap;
using ColorPalette = System.Drawing.Imaging.ColorPalette;
using ColorBlend = System.Drawing.Drawing2D.ColorBlend;
using PixelFormat = System.Drawing.Imaging.PixelFormat;

namespace Autodesk.Gis.Map.MapPublish
{
    /// <summary>
    /// How to handle content that already exists at the publishing target
    /// </summary>
    public enum PublishingOptions : int
    {
        /// <summary>
        /// Explicit values fix the stored integers, so reordering or renumbering members would
        /// change how saved or passed settings are read.
        /// </summary>
        Overwrite = 0,
        NewCopy = 1,
        /// <summary>
        /// Cancel publishes nothing.
        /// </summary>
        Cancel = 2,
    }
}
