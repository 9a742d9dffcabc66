/*
 * Turns toolbox and resource images into GDI+ images or WPF Image controls for activity types and
 * toolbox categories. Every WPF conversion goes through CreateSource and a GDI bitmap handle. The
 * Type and resource overloads of GetWPFImage always return an Image control, which may have no
 * source. The category overload returns null when no bitmap is found.
 */
using System;
using System.Drawing.Design;
using System.Reflection;
using System.IO;
using System.Windows.Interop;
using System.Runtime.InteropServices;
using System.Drawing;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using System.Windows.Controls;
using System.Windows.Media;

namespace Autodesk.Gis.Map.Workflow.Services
{
    public class ImageResourceHelper
    {
        [DllImport("gdi32.dll")]
        private static extern bool DeleteObject(IntPtr hObject);

        /// <summary>
        /// GetHbitmap creates a GDI object that the caller owns, so it is deleted in finally after
        /// the BitmapSource is built, whether or not building throws.
        /// </summary>
        private static System.Windows.Media.Imaging.BitmapSource CreateSource(Bitmap bitmap)
        {
            IntPtr hBitmap = bitmap.GetHbitmap();
            try
            {
                return System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(hBitmap, IntPtr.Zero, System.Windows.Int32Rect.Empty, System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions());
            }
            finally
            {
                DeleteObject(hBitmap);
            }
        }
        /// <summary>
        /// Uses the first ToolboxBitmapAttribute, inherited ones included; a type without one gives
        /// null.
        /// </summary>
        public static System.Drawing.Image GetDrawingImage(Type activityType)
        {
            System.Drawing.Image image = null;
            MemberInfo typeInfo = activityType;
            object[] objs = typeInfo.GetCustomAttributes(typeof(ToolboxBitmapAttribute), true);
            if (objs.Length > 0)
            {
                image = (objs[0] as ToolboxBitmapAttribute).GetImage(activityType);
            }
            return image;
        }

        /// <summary>
        /// Returns null when the assembly has no manifest resource with exactly that name.
        /// </summary>
        public static System.Drawing.Image GetDrawingImage(Assembly assem, string resName)
        {
            System.Drawing.Image image = null;
            Stream stream = assem.GetManifestResourceStream(resName);
            if (stream != null)
            {
                image = new System.Drawing.Bitmap(stream);
            }

            return image;
        }

        public static System.Windows.Controls.Image GetWPFImage(Type activityType)
        {
            System.Windows.Controls.Image wpfImage = new System.Windows.Controls.Image();
            System.Drawing.Image image = GetDrawingImage(activityType);
            Bitmap bitmap = image as Bitmap;
            if (bitmap != null)
            {
                System.Windows.Media.Imaging.BitmapSource source = CreateSource(bitmap);
                wpfImage.Source = source;
            }

            return wpfImage;
        }

        /// <summary>
        /// The stream and the bitmap are disposed as soon as the BitmapSource has been built.
        /// </summary>
        public static System.Windows.Controls.Image GetWPFImage(Assembly assem, string resName)
        {
            System.Windows.Controls.Image wpfImage = new System.Windows.Controls.Image();
            Stream stream = assem.GetManifestResourceStream(resName);
            if (stream != null)
            {
                using (stream)
                using (Bitmap bitmap = new System.Drawing.Bitmap(stream))
                if (bitmap != null)
                {
                    System.Windows.Media.Imaging.BitmapSource source = CreateSource(bitmap);
                    wpfImage.Source = source;
                }
            }

            return wpfImage;
        }

        /// <summary>
        /// A category image is used first, and it yields nothing unless it is a Bitmap. Otherwise
        /// the resource name is the assembly's simple name, the text of its full name before the
        /// first comma, plus a dot and CategoryImagePath. For example, MyAssembly with
        /// Images.Cat.bmp gives MyAssembly.Images.Cat.bmp.
        /// </summary>
        public static System.Windows.Controls.Image GetWPFImage(Type activityType, MapToolboxCategory category)
        {
            System.Windows.Controls.Image wpfImage = null;
            Bitmap bitmap = null;
            if (category.CategoryImage != null)
            {
                bitmap = category.CategoryImage as Bitmap;
            }
            else
            {
                Assembly assem = activityType.Assembly;
                string[] strs = assem.FullName.Split(',');
                Stream stream = assem.GetManifestResourceStream(strs[0] + "." + category.CategoryImagePath);
                if (stream != null)
                {
                    bitmap = new System.Drawing.Bitmap(stream);
                }
            }

            if (bitmap != null)
            {
                System.Windows.Media.Imaging.BitmapSource source = CreateSource(bitmap);
                wpfImage = new System.Windows.Controls.Image();
                wpfImage.Source = source;
                wpfImage.Width = 24;
                wpfImage.Height = 24;
                // Shifts the image 4 units to the left and keeps the other margin sides as they
                // were.
                wpfImage.Margin = new System.Windows.Thickness(-4, wpfImage.Margin.Top, wpfImage.Margin.Right, wpfImage.Margin.Bottom);
            }

            return wpfImage;
        }
    }
}
