/*
 * Reads and writes menu customization packages stored as OPC zip files through
 * System.IO.Packaging. Callers name parts by relative names, which CreateMenuPartUri turns into
 * part URIs; new parts get a content type and a package-level relationship chosen by file
 * extension. A per-part modification-date table lives beside the package: it is loaded from an XML
 * part on open, updated as parts are created or rewritten, and written back into that part when a
 * package opened with write access is closed or disposed. A package must be opened before most
 * calls, and many failures come back as false or null rather than exceptions. Static helpers open
 * a short-lived package to read an image or to copy parts between two packages, disposing it when
 * done.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Packaging;
using System.Collections.Specialized;
using System.Xml;
using System.Globalization;
using System.Drawing;
using System.Windows.Media.Imaging;

namespace Autodesk.AutoCAD.Customization
{
    public sealed class MenuPackage : IDisposable
    {
        /// <summary>
        /// Relationship types attached at package level when parts are created;
        /// GetPartListByType(RelationshipCUI), for example, lists the .cui parts made through
        /// CreatePartStream.
        /// </summary>
        internal const string RelationshipCUI = "CUI";
        internal const string RelationshipImage = "Image";
        /// <summary>
        /// Part names are relative; CreateMenuPartUri turns Header.cui into the part URI
        /// /Header.cui.
        /// </summary>
        public const string Header                        = "Header.cui";
        public const string WorkspaceRoot                 = "WorkspaceRoot.cui";
        internal const string MenuGroup                   = "MenuGroup.cui";
        internal const string AcceleratorRoot             = "AcceleratorRoot.cui";
        internal const string OverrideRoot                = "OverrideRoot.cui";
        internal const string MouseButtonRoot             = "MouseButtonRoot.cui";
        internal const string PopMenuRoot                 = "PopMenuRoot.cui";
        internal const string ToolbarRoot                 = "ToolbarRoot.cui";
        internal const string DoubleClickRoot             = "DoubleClickRoot.cui";
        internal const string QuickPropertiesRoot         = "QuickPropertiesRoot.cui";
        internal const string RolloverTooltipRoot         = "RolloverTooltipRoot.cui";
        internal const string LSPFiles                    = "LSPFiles.cui";
        public const string RibbonRoot                    = "RibbonRoot.cui";
        public const string QuickAccessToolbarRoot        = "QuickAccessToolbarRoot.cui";
        internal const string ToolPanelRoot               = "ToolPanelRoot.cui";
        internal const string PanelSetRoot                = "PanelSetRoot.cui";
        internal const string ScreenMenuRoot              = "ScreenMenuRoot.cui";
        internal const string ImageMenuRoot               = "ImageMenuRoot.cui";
        internal const string TabletMenuRoot              = "TabletMenuRoot.cui";
        internal const string DigitizerButtonRoot         = "DigitizerButtonRoot.cui";
        /// <summary>
        /// Carries no extension; in this class it is used only as a key in the dates table, stamped
        /// when an existing image part is opened for rewriting.
        /// </summary>
        internal const string VirtualMNRRoot              = "VirtualMNRRoot";

        /// <summary>
        /// XML part holding the dates table: a MenuPackageParts root with one PartData element per
        /// entry, whose PartData_Name and PartData_Modified attributes hold the part URI and the
        /// date.
        /// </summary>
        private const string ModifiedDatesPart            = "Menu_Package_Info.xml";
        private const string MenuPackageParts             = "MenuPackageParts";
        private const string PartData                     = "PartData";
        private const string PartData_NameAttribute       = "PartData_Name";
        private const string PartData_ModifiedAttribute   = "PartData_Modified";

        /// <summary>
        /// Null whenever the package is closed; IsOpen tests only this field.
        /// </summary>
        ZipPackage                     _package;
        /// <summary>
        /// Modification dates keyed by part URI, rebuilt empty on every open and saved to
        /// ModifiedDatesPart only on a close with write access; the dates are set by this class,
        /// not read from the zip entries.
        /// </summary>
        IDictionary<Uri, DateTime>     _modificationDates;

        public MenuPackage()
        {
            _package = null;
        }

        public void Dispose()
        {
            ClosePackage();
        }

        internal bool CreatePackage(string zipfile)
        {
            if (IsOpen)
            {
                ClosePackage();
            }

            try
            {
                // FileMode.Create replaces any existing file, which is why no dates are loaded
                // here.
                var package = Package.Open(zipfile, FileMode.Create, FileAccess.ReadWrite);
                // Package.Open returns a ZipPackage; if it did not, the as-cast leaves the field
                // null and IsOpen reports failure.
                _package = package as ZipPackage;

                CreateModificationDateDict();
            }
            catch (Exception)
            {
                _package = null;
            }

            return IsOpen;
        }

        public bool OpenPackageForRead(string zipfile)
        {
            if (IsOpen)
            {
                ClosePackage();
            }

            try
            {
                // FileShare.Read lets other readers open the same file at the same time.
                var package = Package.Open(zipfile, FileMode.Open, FileAccess.Read, FileShare.Read);
                _package = package as ZipPackage;

                CreateModificationDateDict();

                // A malformed dates part makes this throw, and the catch then closes the package
                // so the whole open fails.
                PopulateModificationDates();
            }
            catch (Exception)
            {
                if (_package != null)
                {
                    _package.Close();
                }
                _package = null;
            }

            return IsOpen;
        }

        internal bool OpenPackageForWrite(string zipfile)
        {
            if (IsOpen)
            {
                ClosePackage();
            }

            try
            {
                // FileMode.Open requires the file to exist already; CreatePackage makes a new one.
                var package = Package.Open(zipfile, FileMode.Open, FileAccess.ReadWrite);
                _package = package as ZipPackage;

                CreateModificationDateDict();

                PopulateModificationDates();
            }
            catch (Exception)
            {
                if (_package != null)
                {
                    _package.Close();
                }
                _package = null;
            }

            return IsOpen;
        }

        internal bool IsOpen
        {
            get
            {
                return _package != null;
            }
        }

        public bool HasPart(string partname)
        {
            if (partname == null)
            {
                throw new ArgumentNullException("partname", "MenuPackage.HasPart()");
            }

            if (!IsOpen)
            {
                return false;
            }

            bool bHasPart = false;

            try
            {
                // An invalid part name makes CreateMenuPartUri throw, which is caught and reported
                // as false.
                Uri partUri = CreateMenuPartUri(partname);
                bHasPart = _package.PartExists(partUri);
            }
            catch (Exception)
            {
            }

            return bHasPart;
        }

        internal void DeletePart(string partname)
        {
            if (partname == null)
            {
                throw new ArgumentNullException("partname", "MenuPackage.DeletePart()");
            }

            if (!IsOpen) 
            {
                return; 
            }

            try
            {
                Uri partUri = CreateMenuPartUri(partname);
                // Package-level relationships that target the part are removed too, so
                // GetPartListByType stops listing it; their ids are gathered first so the
                // relationship collection is not changed while it is being enumerated.
                _package.DeletePart(partUri);
                _modificationDates.Remove(partUri);

                List<string> relIds = new List<string>();
                foreach (PackageRelationship rs in _package.GetRelationships())
                {
                    if (rs.TargetMode == TargetMode.Internal
                        && PackUriHelper.ComparePartUri(PackUriHelper.ResolvePartUri(new Uri("/", UriKind.Relative), rs.TargetUri), partUri) == 0)
                    {
                        relIds.Add(rs.Id);
                    }
                }
                foreach (string id in relIds)
                {
                    _package.DeleteRelationship(id);
                }
            }
            catch (Exception)
            {
            }
        }

        internal StringCollection GetPartList()
        {
            if (!IsOpen) 
            { 
                return null; 
            }

            StringCollection list = new StringCollection();
            PackagePartCollection parts = _package.GetParts();
            string partname;
            foreach (PackagePart part in parts)
            {
                partname = part.Uri.OriginalString;
                // Names containing .rels are left out; the dates part Menu_Package_Info.xml is not
                // filtered and appears in the list.
                if (!partname.Contains(".rels"))
                {
                    list.Add(partname);
                }
            }

            return list;
        }

        internal StringCollection GetPartListByType(string rel)
        {
            if (!IsOpen) 
            { 
                return null; 
            }

            StringCollection list = new StringCollection();
            // Only package-level relationships are searched, which is where CreatePartStream adds
            // them.
            PackageRelationshipCollection rels = _package.GetRelationshipsByType(rel);
            string partname;
            foreach (PackageRelationship rs in rels)
            {
                if (rs != null)
                {
                    // The target string is returned as stored in the relationship, without
                    // normalizing.
                    partname = rs.TargetUri.OriginalString;
                    list.Add(partname);
                }
            }

            return list;
        }

        public bool TryGetPartModifiedDate(string partname, out DateTime modDate)
        {
            if (partname == null)
            {
                throw new ArgumentNullException("partname", "MenuPackage.TryGetPartModifiedDate()");
            }

            if (!IsOpen) 
            {
                throw new IOException("MenuPackage.TryGetPartModifiedDate(), package not open");
            }

            Uri uri = CreateMenuPartUri(partname);
            // Only the in-memory table is consulted, so a part that exists but was never stamped
            // returns false.
            return _modificationDates.TryGetValue(uri, out modDate);
        }

        internal DateTime PartModifiedDate(string partname)
        {
            DateTime modDate = DateTime.Now;
            // A null name or a closed package still throws through TryGetPartModifiedDate.
            if (!TryGetPartModifiedDate(partname, out modDate))
            {
                throw new IOException("MenuPackage.PartModifiedDate(), date stamp does not exist");
            }

            return modDate;
        }

        internal void UpdatePartModifiedDate(string partname)
        {
            if (partname == null)
            {
                throw new ArgumentNullException("partname", "MenuPackage.UpdatePartModifiedDate()");
            }

            if (!IsOpen) 
            {
                throw new IOException("MenuPackage.UpdatePartModifiedDate(), package not open");
            }

            Uri uri = CreateMenuPartUri(partname);
            // Inserts or overwrites, so a repeated call just moves the stamp to the current local
            // time.
            if (_modificationDates.ContainsKey(uri))
            {
                _modificationDates[uri] = DateTime.Now;
            }
            else
            {
                _modificationDates.Add(uri, DateTime.Now);
            }
        }

        public Stream GetPartStreamForRead(string partname)
        {
            if (partname == null)
            {
                throw new ArgumentNullException("partname", "MenuPackage.GetPartStreamForRead()");
            }

            if (!IsOpen) 
            {
                throw new IOException("MenuPackage.GetPartStreamForRead(), package not open");
            }

            Stream partStream = null;

            try
            {
                Uri partUri = CreateMenuPartUri(partname);
                // A missing part yields null rather than an exception; the caller owns a returned
                // stream and must close it.
                if (!_package.PartExists(partUri)) 
                { 
                    return null; 
                }

                PackagePart part = _package.GetPart(partUri);
                if (part == null) 
                { 
                    return null; 
                }

                partStream = part.GetStream(FileMode.Open, FileAccess.Read);
            }
            catch (Exception)
            {
                partStream = null;
            }

            return partStream;
        }

        internal Stream GetPartStreamForWrite(string partname, bool createIfNotFound)
        {
            if (partname == null)
            {
                throw new ArgumentNullException("partname", "MenuPackage.GetPartStreamForWrite()");
            }

            if (!IsOpen) 
            {
                throw new IOException("MenuPackage.GetPartStreamForWrite(), package not open");
            }

            Stream partStream = null;

            try
            {
                Uri partUri = CreateMenuPartUri(partname);
                // For a missing part, createIfNotFound chooses between a new part, stamped in the
                // dates table, and null.
                if (!_package.PartExists(partUri))
                {
                    if (createIfNotFound)
                    {
                       return CreatePartStream(partname);
                    }
                    else
                    {
                        return null;
                    }
                }

                PackagePart part = _package.GetPart(partUri);
                if (part == null) 
                {
                    return null; 
                }

                // Rewriting an existing image stamps the VirtualMNRRoot key, not the image's own
                // entry; replacing icon.bmp, for example, updates VirtualMNRRoot's date.
                if (part.ContentType.IndexOf("image") >= 0)
                {
                    UpdatePartModifiedDate(VirtualMNRRoot);
                }

                partStream = part.GetStream(FileMode.Open, FileAccess.Write);
                // Truncating makes the new content replace the old instead of overwriting only its
                // first bytes.
                partStream.SetLength(0);
            }
            catch (Exception)
            {
                partStream = null;
            }

            return partStream;
        }

        internal Stream CreatePartStream(string partname)
        {
            if (partname == null)
            {
                throw new ArgumentNullException("partname", "MenuPackage.CreatePartStream()");
            }

            if (!IsOpen) 
            {
                throw new IOException("MenuPackage.CreatePartStream(), package not open");
            }

            Stream partStream = null;

            try
            {
                Uri partUri = CreateMenuPartUri(partname);
                if (_package.PartExists(partUri))
                {
                    // Thrown inside the try, so the caller gets null rather than this exception.
                    throw new IOException("MenuPackage.CreatePartStream(), package part already exists");
                }

                string contentType    = null;
                string relationship   = null;
                // Content type and relationship follow the extension, case-insensitively: Logo.BMP
                // gets image/bmp with an Image relationship, Header.cui gets text/xml with a CUI
                // relationship, and .xml or other names get no relationship, so GetPartListByType
                // never lists them.
                if (partname.EndsWith(".bmp", StringComparison.OrdinalIgnoreCase))
                {
                    contentType = "image/bmp";
                    relationship = RelationshipImage;
                }
                else if (partname.EndsWith(".ico", StringComparison.OrdinalIgnoreCase))
                {
                    contentType = "image/vnd.microsoft.icon";
                    relationship = RelationshipImage;
                }
                else if (partname.EndsWith(".dib", StringComparison.OrdinalIgnoreCase))
                {
                    contentType = "image/x-dib";
                    relationship = RelationshipImage;
                }
                else if (partname.EndsWith(".rle", StringComparison.OrdinalIgnoreCase))
                {
                    contentType = "image/rle";
                    relationship = RelationshipImage;
                }
                else if (partname.EndsWith(".cui", StringComparison.OrdinalIgnoreCase))
                {
                    contentType = "text/xml";
                    relationship = RelationshipCUI;
                }
                else if (partname.EndsWith(".xml", StringComparison.OrdinalIgnoreCase))
                {
                    contentType = "text/xml";
                }
                else
                {
                    contentType = "text/plain";
                }

                PackagePart part = _package.CreatePart(partUri, contentType, CompressionOption.Maximum);
                if (relationship != null)
                {
                    _package.CreateRelationship(partUri, TargetMode.Internal, relationship);
                }

                partStream = part.GetStream(FileMode.OpenOrCreate, FileAccess.Write);

                // New parts are stamped at once, so they are saved with the other dates when a
                // writable package closes.
                _modificationDates[partUri] = DateTime.Now;
            }
            catch (Exception)
            {
                partStream = null;
            }

            return partStream;
        }

        /// <summary>
        /// Values 0 to 3 cross the interop layer as ushort; the later names are aliases for the
        /// same values.
        /// </summary>
        public enum ImageType
        {
            eUnknown            = 0,
            eResourceImage      = 1,
            ePackageLooseFile   = 2,
            eFSLooseFile        = 3,
            // The editor's names for these kinds.
            eResId = eResourceImage,
            Package = ePackageLooseFile,
            kPackageLoose = ePackageLooseFile,
            File = eFSLooseFile,
        }

        public static ImageType GetImageType(string imgMoniker)
        {
            return GetImageType(imgMoniker, null);
        }

        internal static ImageType GetImageType(string imgMoniker, string resolver)
        {
            if (String.IsNullOrEmpty(imgMoniker))
            {
                return ImageType.eUnknown;
            }

            // Only the segment after the last backslash is checked for a dot: for C:\icons\a.bmp,
            // endPathIndex is 8 and name is \a.bmp, which keeps the backslash and contains a dot.
            int endPathIndex    = imgMoniker.LastIndexOf('\\');

            string name = endPathIndex >= 0 ? imgMoniker.Substring(endPathIndex) : imgMoniker;

            // A moniker whose last segment has no dot, such as MYICON, is taken as a resource
            // name.
            if (name.IndexOf('.') < 0) 
            {
                return ImageType.eResourceImage; 
            }

            // A moniker containing the package extension constant points into a package; it is
            // unknown when nothing follows the extension and a package loose file otherwise.
            if (imgMoniker.Contains(CustomizationSection.EXTENSION_OPC))
            {
                int index = imgMoniker.LastIndexOf(CustomizationSection.EXTENSION_OPC);
                name      = imgMoniker.Substring(index + CustomizationSection.EXTENSION_OPC.Length);
                if (string.IsNullOrEmpty(name)) 
                {
                    return ImageType.eUnknown; 
                }

                name = name.TrimStart(new char[] { '\\' });
                return ImageType.ePackageLooseFile;
            }
            else if (endPathIndex > 0)
            {
                return ImageType.eFSLooseFile;
            }
            else
            {
                // A bare name is joined to resolver and classified again; the recursive call
                // passes a null resolver, so it stops after one level, e.g. a.bmp with resolver
                // C:\icons becomes C:\icons\a.bmp and eFSLooseFile.
                string resolvPath = imgMoniker;
                if (!String.IsNullOrEmpty(resolver))
                {
                    return GetImageType(Path.Combine(resolver, resolvPath), null);
                }
                return ImageType.eFSLooseFile;
            }
        }

        internal static Bitmap GetBitmapFromPackage(string packageName, string imageName)
        {
            MenuPackage menuPackage = new MenuPackage();
            if (!menuPackage.OpenPackageForRead(packageName))
            {
                return null;
            }

            if (!menuPackage.HasPart(imageName))
            {
                menuPackage.Dispose();
                return null;
            }
                
            Bitmap bmp = null;
            try
            {
                Stream stream = menuPackage.GetPartStreamForRead(imageName);
                if (stream != null)
                {
                    // GDI+ needs the source stream for the life of a Bitmap built from it, so the
                    // pixels are copied into a new Bitmap before the package is disposed.
                    using (Bitmap loaded = new Bitmap(stream))
                    {
                        bmp = new Bitmap(loaded);
                    }
                }
            }
            finally
            {
                // The package is disposed even if decoding throws.
                menuPackage.Dispose();
            }
            return bmp;
        }

        internal static BitmapImage GetBitmapImageFromPackage(string packageName, string imageName)
        {
            MenuPackage menuPackage = new MenuPackage();
            if (!menuPackage.OpenPackageForRead(packageName))
            {
                return null;
            }

            if (!menuPackage.HasPart(imageName))
            {
                menuPackage.Dispose();
                return null;
            }
                
            BitmapImage bitmap = null;
            Stream stream = menuPackage.GetPartStreamForRead(imageName);
            if (stream != null)
            {
                bitmap = new BitmapImage();
                bitmap.BeginInit();
                // OnLoad makes EndInit read the whole stream, so the image stays usable after the
                // package is disposed below.
                bitmap.CacheOption = BitmapCacheOption.OnLoad;
                stream.Seek(0, SeekOrigin.Begin);
                bitmap.StreamSource = stream;
                bitmap.EndInit();
            }

            menuPackage.Dispose();
            return bitmap;
        }

        /// <summary>
        /// Details of one image for listing: normalized name, decoded bitmap, byte size and a
        /// width-by-height string.
        /// </summary>
        internal class ImageInfo
        {
            public  ImageInfo(string n, Stream s)
            {
                if (s != null)
                {
                    Name = NormalizeUri(n);
                    // A stream that does not decode as an image leaves Bitmap and Dimension null
                    // while Name and Size are still set.
                    try { Bitmap = new Bitmap(s); }
                    catch (Exception) { }
                    Size = s.Length;
                    if (Bitmap != null)
                    {
                        Dimension = String.Format("{0}x{1}", Bitmap.Width.ToString(), Bitmap.Height.ToString());
                    }
                }
            }

            public  ImageInfo(string n, Bitmap b)
            {
                if (b != null)
                {
                    // The bitmap is copied so the caller may dispose the original; Size is 0
                    // because no byte stream is involved.
                    Bitmap = new Bitmap(b);
                    Name = NormalizeUri(n);
                    Size = 0;
                    Dimension = String.Format("{0}x{1}", Bitmap.Width.ToString(), Bitmap.Height.ToString());
                }
            }

            string NormalizeUri(string s)
            {
                // For example /My%20Icon.bmp becomes My Icon.bmp.
                s = s.TrimStart(new char[] { '/' });
                s = Uri.UnescapeDataString(s);
                return s;
            }

            public string   Name        { get; private set; }
            public Bitmap   Bitmap      { get; private set; }
            public long     Size        { get; private set; }
            public string   Dimension   { get; private set; }
        }

        internal static bool CopyPartsBetweenPackages(string fromPackage, string toPackage, string[] partNames, bool overwrite)
        {
            // Empty package paths or an empty name array return false before anything is opened.
            if (String.IsNullOrEmpty(fromPackage)
                || String.IsNullOrEmpty(toPackage)
                || partNames.Length <= 0)
            {
                return false;
            }

            // Open source package for read
            //
            MenuPackage srcPackage = new MenuPackage();
            if (!srcPackage.OpenPackageForRead(fromPackage))
            {
                return false;
            }

            // Open destination package for write
            //
            MenuPackage destPackage = new MenuPackage();
            if (!destPackage.OpenPackageForWrite(toPackage))
            {
                srcPackage.Dispose();
                return false;
            }

            // For each part that needs to be wrote
            // get the source and destination streams
            // and write to destination
            //
            Stream srcStream;
            Stream destStream;
            foreach (var p in partNames)
            {
                // Without overwrite, parts already present in the destination are skipped.
                if (overwrite || !destPackage.HasPart(p))
                {
                    srcStream = srcPackage.GetPartStreamForRead(p);
                    if (srcStream == null)
                    {
                        // Parts absent from the source, or whose destination stream cannot be
                        // obtained, are skipped without failing the call; true only means both
                        // packages opened.
                        continue;
                    }

                    destStream = destPackage.GetPartStreamForWrite(p, true);
                    if (destStream == null)
                    {
                        srcStream.Close();
                        continue;
                    }

                    // The whole part is buffered; Read may return fewer bytes than asked, so the
                    // loop keeps reading until the buffer is full or the stream ends, and only
                    // total bytes are written.
                    var bytes = new byte[srcStream.Length];
                    int total = 0;
                    int read;
                    while (total < bytes.Length && (read = srcStream.Read(bytes, total, bytes.Length - total)) > 0)
                    {
                        total += read;
                    }
                    destStream.Write(bytes, 0, total);

                    srcStream.Close();
                    destStream.Close();
                }
            }

            srcPackage.Dispose();
            // Disposing the destination saves its dates table, which includes stamps for the parts
            // this copy created.
            destPackage.Dispose();

            return true;
        }

        private void ClosePackage()
        {
            if (_package != null)
            { 
                // Only a package opened with write access saves its dates, and this must happen
                // before Close so the XML part is stored in the file.
                if (_package.FileOpenAccess == FileAccess.ReadWrite || _package.FileOpenAccess == FileAccess.Write)
                {
                    WriteModificationDates();
                }
                _package.Close(); 
                _package = null; 
            }
        }

        private Uri CreateMenuPartUri(string partname)
        {
            // Header.cui, for example, becomes /Header.cui; a name that is not a valid part name
            // makes CreatePartUri throw.
            Uri relativePartUri = new Uri(partname, UriKind.Relative);
            return PackUriHelper.CreatePartUri(relativePartUri);
        }

        private void CreateModificationDateDict()
        {
            _modificationDates = new Dictionary<Uri, DateTime>();
        }

        private void PopulateModificationDates()
        {
            using (Stream stream = GetPartStreamForRead(ModifiedDatesPart))
            {
                // A package without a dates part gets an empty table, not an error.
                if (stream == null) 
                { 
                    return; 
                }

                using (XmlReader reader = XmlReader.Create(stream))
                {
                    // Moves to the root element and then to its first PartData child; each loop
                    // pass reads that element's two attributes.
                    reader.ReadToFollowing(MenuPackageParts);
                    reader.ReadToDescendant(PartData);

                    while (!reader.EOF)
                    {
                        var name = reader.GetAttribute(PartData_NameAttribute);
                        var date = reader.GetAttribute(PartData_ModifiedAttribute);

                        Uri uri = CreateMenuPartUri(name);
                        // Parsed with the invariant culture, matching the round-trip format
                        // WriteModificationDates uses.
                        DateTime modDate = DateTime.Parse(date, DateTimeFormatInfo.InvariantInfo);

                        // Add throws on a duplicate name, which fails the whole open.
                        _modificationDates.Add(uri, modDate);

                        reader.ReadToNextSibling(PartData);
                        // When no PartData sibling remains, ReadToNextSibling leaves the reader on
                        // the parent's end tag, which ends the loop.
                        if (reader.Name == MenuPackageParts || reader.NodeType == XmlNodeType.EndElement)
                        {
                            break;
                        }
                    }
                }
            }
        }

        private void WriteModificationDates()
        {
            Stream stream = null;
            try
            {
                // Truncates an existing dates part or creates one; creating it also puts the dates
                // part's own URI into the table before the table is written.
                stream = GetPartStreamForWrite(ModifiedDatesPart, true);
                if (stream == null) 
                { 
                    return; 
                }

                XmlWriterSettings settings = new XmlWriterSettings();
                settings.Indent = true;

                using (XmlWriter writer = XmlWriter.Create(stream, settings))
                {
                    writer.WriteStartDocument();
                    writer.WriteStartElement(MenuPackageParts);

                    foreach (KeyValuePair<Uri, DateTime> pair in _modificationDates)
                    {
                        writer.WriteStartElement(PartData);
                        writer.WriteAttributeString(PartData_NameAttribute, pair.Key.OriginalString);
                        // The o format is round-trip and culture-independent, so
                        // PopulateModificationDates can read it back with DateTime.Parse.
                        writer.WriteAttributeString(PartData_ModifiedAttribute, pair.Value.ToString("o", DateTimeFormatInfo.InvariantInfo));
                        writer.WriteEndElement();
                    }

                    writer.WriteEndElement();
                    writer.WriteEndDocument();
                }
            }
            finally
            {
                // The stream is closed even if writing fails; the writer is disposed first, so its
                // buffered output reaches the stream.
                if (stream != null)
                {
                    stream.Close();
                }
            }
        }
    }
}
