// The map add-on's product icons, shown by its Windows Forms and WPF windows. The icon itself is a
// blank placeholder (Map.ico).
using System.IO;
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace Autodesk.Gis.Map.ToolUtils
{
    public static class Icons
    {
        private static Stream OpenMapIcon()
        {
            return typeof(Icons).Assembly.GetManifestResourceStream("Autodesk.Gis.Map.ToolUtils.Map.ico");
        }

        /// <summary>
        /// The map icon for Windows Forms windows.
        /// </summary>
        public static System.Drawing.Icon MapIcon
        {
            get
            {
                using (Stream stream = OpenMapIcon())
                    return new System.Drawing.Icon(stream);
            }
        }

        /// <summary>
        /// The map icon for WPF windows.
        /// </summary>
        public static ImageSource MapWpfIcon
        {
            get { return BitmapFrame.Create(OpenMapIcon(), BitmapCreateOptions.None, BitmapCacheOption.OnLoad); }
        }
    }
}
