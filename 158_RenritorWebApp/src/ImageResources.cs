/*
 * Serves image requests as an HTTP handler. The request path decides whether the picture comes
 * from a file on disk or, for paths in the "pics" folder, from the built-in Images set, with
 * Images.Empty as the fallback. The file extension decides the format the picture is encoded in
 * before it is written to the response.
 */
using System;
using System.Web.SessionState;
using System.Web;
using Renritor.ImageResources.Web;
using System.IO;
using System.Drawing.Imaging;
using System.Drawing;

namespace Renritor.Web.App
{
    public class ImageResources : IHttpHandler, IRequiresSessionState
    {
        const string PNG = "png";
        const string GIF = "gif";
        const string BMP = "bmp";
        const string JPG = "jpg";
        const string JPEG = "jpeg";

        public void ProcessRequest(HttpContext context)
        {
            var requestFile = context.Request.FilePath;
            // Strips the application path and the slash after it: with ApplicationPath "/app" and
            // FilePath "/app/pics/a.png", TrimEnd gives "/app", and length 4 plus 1 leaves
            // "pics/a.png". At the root, "/" trims to "" and only the leading slash is removed.
            var requestFileRelative = requestFile.Substring(context.Request.ApplicationPath.TrimEnd('/').Length + 1);
            var serverFilePath = context.Server.MapPath(requestFile);
            var lastSlashIndex = requestFileRelative.LastIndexOf('/');
            var fileSubFolder = lastSlashIndex == -1 ? String.Empty : requestFileRelative.Substring(0, lastSlashIndex);
            var fileName = Path.GetFileNameWithoutExtension(serverFilePath);
            // Substring(1) drops the leading dot, so ".PNG" becomes "PNG"; the comparisons below
            // lowercase it.
            var fileExtension = Path.GetExtension(serverFilePath).Substring(1);

            Bitmap bmp = null;
            Image loadedImage = null;

            if (fileSubFolder.ToLowerInvariant() != "pics")
            {
                if (File.Exists(serverFilePath))
                {
                    loadedImage = Image.FromFile(serverFilePath);
                    // A file that loads as an Image type other than Bitmap gives null here and is
                    // replaced by Images.Empty below.
                    bmp = loadedImage as Bitmap;
                }
                else
                {
                    bmp = Images.Empty;
                }
            }
            else if (Images.ImageExists(fileName))
            {
                bmp = Images.GetImage(fileName);
            }

            if (bmp == null)
            {
                bmp = Images.Empty;
            }

            // Only the image loaded from disk is disposed here; images taken from Images are not.
            using (loadedImage)
            using (MemoryStream stream = new MemoryStream())
            {
                // An extension other than gif, bmp, png, jpg or jpeg writes no content and sets no
                // content type.
                if (GIF.Equals(fileExtension.ToLower()))
                {
                    context.Response.ContentType = "image/gif";
                    bmp.Save(stream, ImageFormat.Gif);
                    stream.WriteTo(context.Response.OutputStream);
                    context.Response.OutputStream.Flush();
                }
                else if (BMP.Equals(fileExtension.ToLower()))
                {
                    context.Response.ContentType = "image/bmp";
                    bmp.Save(stream, ImageFormat.Bmp);
                    stream.WriteTo(context.Response.OutputStream);
                    context.Response.OutputStream.Flush();
                }
                else if (PNG.Equals(fileExtension.ToLower()))
                {
                    context.Response.ContentType = "image/png";
                    bmp.Save(stream, ImageFormat.Png);
                    stream.WriteTo(context.Response.OutputStream);
                    context.Response.OutputStream.Flush();
                }
                else if (JPG.Equals(fileExtension.ToLower()) || JPEG.Equals(fileExtension.ToLower()))
                {
                    context.Response.ContentType = "image/jpeg";
                    bmp.Save(stream, ImageFormat.Jpeg);
                    stream.WriteTo(context.Response.OutputStream);
                    context.Response.OutputStream.Flush();
                }
            }
        }

        /// <summary>
        /// The handler keeps no per-request data in fields, and returning true lets ASP.NET reuse
        /// one instance across requests.
        /// </summary>
        public bool IsReusable
        {
            get
            {
                return true;
            }
        }
    }
}
