// The add-on's native data-extension functions this part imports (NativeMethods: finding, removing and
// renaming a feature source's extensions; the C runtime's free), written over the feature source
// documents of the map server stand-in's library, read and written through 056's FeatureSource model.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Linq;
using OSGeo.MapGuide;
using FS = Autodesk.Gis.ObjectModels.FeatureSource;

internal static unsafe class NativeMethods
{
    private sealed class Document
    {
        public MgResourceIdentifier Id;
        public string Content;
        public FS.FeatureSource Model;
    }

    private static readonly Dictionary<string, Document> documents = new Dictionary<string, Document>();

    private static MgResourceService Resources()
    {
        MgSiteConnection site = new MgSiteConnection();
        site.Open(new MgUserInformation());
        return (MgResourceService)site.CreateService(MgServiceType.ResourceService);
    }

    /// <summary>The library's feature source of that name (its resource id, or the name the map gives
    /// it: the resource's name); null when there is none.</summary>
    internal static MgResourceIdentifier FindFeatureSource(string featureSourceName)
    {
        if (string.IsNullOrEmpty(featureSourceName))
            return null;
        MgResourceService resources = Resources();
        if (featureSourceName.Contains("://"))
        {
            MgResourceIdentifier id = new MgResourceIdentifier(featureSourceName);
            return resources.ResourceExists(id) ? id : null;
        }
        MgByteReader list = resources.EnumerateResources(new MgResourceIdentifier("Library://"), -1, MgResourceType.FeatureSource);
        foreach (XElement resourceId in XDocument.Parse(list.ToString()).Root.Elements("ResourceDocument").Elements("ResourceId"))
        {
            MgResourceIdentifier id = new MgResourceIdentifier(resourceId.Value);
            if (id.GetName() == featureSourceName)
                return id;
        }
        return null;
    }

    /// <summary>The feature source document of that name, as the library holds it (the same model
    /// while the library's content is unchanged); null when there is none.</summary>
    internal static FS.FeatureSource GetFeatureSource(string featureSourceName)
    {
        MgResourceIdentifier id = FindFeatureSource(featureSourceName);
        if (id == null)
            return null;
        string content = Resources().GetResourceContent(id).ToString();
        lock (documents)
        {
            Document doc;
            if (!documents.TryGetValue(id.ToString(), out doc) || doc.Content != content)
                documents[id.ToString()] = doc = new Document { Id = id, Content = content, Model = new FS.FeatureSource(content) };
            return doc.Model;
        }
    }

    /// <summary>Writes the feature source document back into the library.</summary>
    internal static bool SaveFeatureSource(string featureSourceName)
    {
        FS.FeatureSource model = GetFeatureSource(featureSourceName);
        if (model == null)
            return false;
        Document doc;
        lock (documents)
            doc = documents[FindFeatureSource(featureSourceName).ToString()];
        doc.Content = model.Serialize(true);
        byte[] bytes = System.Text.Encoding.UTF8.GetBytes(doc.Content);
        Resources().SetResource(doc.Id, new MgByteSource(bytes, bytes.Length).GetReader(), null);
        return true;
    }

    internal static FS.Extension FindExtensionModel(string featureSourceName, string extensionName)
    {
        FS.FeatureSource model = GetFeatureSource(featureSourceName);
        return model?.Extensions.FirstOrDefault(e => e.Name == extensionName);
    }

    public static MdfModel.Extension* FindExtension(string featureSourceName, string extensionName)
    {
        return (MdfModel.Extension*)MdfModel.Cells.Of(FindExtensionModel(featureSourceName, extensionName));
    }

    public static bool RemoveExtension(string featureSourceName, string extensionName)
    {
        FS.Extension extension = FindExtensionModel(featureSourceName, extensionName);
        if (extension == null)
            return false;
        GetFeatureSource(featureSourceName).Extensions.Remove(extension);
        return SaveFeatureSource(featureSourceName);
    }

    public static bool ChangeExtensionName(string featureSourceName, string oldExtensionName, string newExtensionName)
    {
        FS.Extension extension = FindExtensionModel(featureSourceName, oldExtensionName);
        if (extension == null || FindExtensionModel(featureSourceName, newExtensionName) != null)
            return false;
        extension.Name = newExtensionName;
        return SaveFeatureSource(featureSourceName);
    }

    /// <summary>Frees a buffer the native side allocated (HGlobal here).</summary>
    public static void free(void* pointer)
    {
        Marshal.FreeHGlobal(new IntPtr(pointer));
    }
}
