/*
 * Creates file-based feature sources and reads back facts about existing ones through the MapGuide
 * feature and resource services. CreateDataStoreAndApplySchema picks a provider from the file
 * extension and creates the source with a schema and coordinate system. GetProviderName parses a
 * feature source's resource XML for its provider, GetFileName uses that provider to choose which
 * connection parameter holds the path, and IsFileBasedConnectionReadOnly checks that path on disk.
 * Each of these steps fetches and parses the resource content again. IsConnected answers only for
 * an AcMapFeatureService instance and reports false for any other MgFeatureService.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Autodesk.Gis.Map;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Platform.Internal
{
    public static class FeatureServiceExtensions
    {
        /// <summary>
        /// Provider names and extensions used below. Extensions are compared after lowercasing, and
        /// provider strings are matched with Contains rather than equality.
        /// </summary>
        public static readonly string SDFProvider = "OSGeo.SDF";
        public static readonly string SDFExtension = ".sdf";

        public static readonly string SqliteProvider = "OSGeo.SQLite";
        public static readonly string SqliteExtension = ".sqlite";

        public static readonly string SHPProvider = "OSGeo.SHP";
        public static readonly string SHPExtension = ".shp";

        public static readonly string PostgreSQLProvider = "PostgreSQL";

        /// <summary>
        /// The provider comes from the file extension alone. Anything other than .sdf or .shp falls
        /// back to SQLite, including .sqlite, a missing extension or any unknown one. For example,
        /// "Roads.SHP" lowercases to ".shp" and selects OSGeo.SHP.
        /// </summary>
        public static void CreateDataStoreAndApplySchema(this MgFeatureService featureService, string fileName, MgResourceIdentifier resId, 
            string coordSysWKT, MgFeatureSchema featureSchema)
        {
            // Every data store created here gets one spatial context under this fixed name,
            // carrying the caller's WKT.
            const string DefaultSpatialContextName = "Default Spatial Context";

            var ext = new FileInfo(fileName);

            string providerName = FeatureServiceExtensions.SqliteProvider;

            // Lowercasing lets ".SDF" or ".Shp" match the lowercase constants.
            string extension = ext.Extension.ToLower();
            if (extension == FeatureServiceExtensions.SDFExtension)
            {
                providerName = FeatureServiceExtensions.SDFProvider;
            }
            else if (extension == FeatureServiceExtensions.SHPExtension)
            {
                providerName = FeatureServiceExtensions.SHPProvider;
            }

            MgFileFeatureSourceParams fileParams =
                new MgFileFeatureSourceParams(providerName, DefaultSpatialContextName, coordSysWKT, featureSchema);

            fileParams.FileName = fileName;

            featureService.CreateFeatureSource(resId, fileParams);
        }

        /// <summary>
        /// Returns the text of the Provider child of the resource XML root. If that element is
        /// missing, Element returns null and reading Value throws.
        /// </summary>
        public static string GetProviderName(this MgFeatureService featureService,
            MgResourceService resourceService, string resourceId)
        {
            MgByteReader fsReader = resourceService.GetResourceContent(new MgResourceIdentifier(resourceId));
            string xResource = fsReader.ToString();
            XDocument doc = XDocument.Parse(xResource);
            return doc.Root.Element("Provider").Value;
        }

        public static string GetFileName(this MgFeatureService featureService,
            MgResourceService resourceService, string resourceId)
        {
            string connProvider = FeatureServiceExtensions.GetProviderName(featureService, resourceService, resourceId);

            //this function is only implemented for SDF, SHP and SQLite connection strings.
            if (string.IsNullOrEmpty(connProvider) ||
                (!connProvider.Contains(SDFProvider) && !connProvider.Contains(SqliteProvider) && !connProvider.Contains(SHPProvider)))
            {
                return string.Empty;
            }

            MgByteReader fsReader = resourceService.GetResourceContent(new MgResourceIdentifier(resourceId));
            string xResource = fsReader.ToString();
            // SHP connections keep their path in the DefaultFileLocation parameter, while SDF and
            // SQLite keep it in File.
            string attributeName = connProvider.Contains(SHPProvider) ? "DefaultFileLocation" : "File";

            XDocument doc = XDocument.Parse(xResource);
            // Flattens each Parameter's children, keeps the Parameter whose Name child equals
            // attributeName, and returns its Value child. If no Parameter matches, First throws
            // InvalidOperationException.
            string filename = doc.Root.Elements("Parameter")
                             .SelectMany(el => el.Elements(),
                                 (el, p) => new { el, p })
                             .Where(p => p.p.Name == "Name" && p.p.Value == attributeName)
                             .Select(p => p.el.Element("Value").Value)
                             .First();

            return filename;
        }
        /// <summary>
        /// Returns true only when a file path is found, the file exists and it has the read-only
        /// attribute. Non-file providers and missing files give false.
        /// </summary>
        public static bool IsFileBasedConnectionReadOnly(this MgFeatureService featureService,
            MgResourceService resourceService, string resourceId)
        {
            string fileName = FeatureServiceExtensions.GetFileName(featureService, resourceService, resourceId);

            if (!string.IsNullOrEmpty(fileName))
            {
                FileInfo ext = new FileInfo(fileName);
                if (ext.Exists)
                {
                    return ext.IsReadOnly;
                }
            }

            return false;
        }
        /// <summary>
        /// Connection state is available only through AcMapFeatureService. For any other service
        /// type, false is returned without checking anything.
        /// </summary>
        public static bool IsConnected(this MgFeatureService featureService, MgResourceIdentifier resourceId)
        {
            AcMapFeatureService service = featureService as AcMapFeatureService;
            if (service == null)
            {
                return false;
            }
            return service.IsConnectedInternal(resourceId);
        }
    }
}
