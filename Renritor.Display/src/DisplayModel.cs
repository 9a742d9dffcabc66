using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization;
using System.Xml.Serialization;
using Renritor.Display.DisplayModelManagement.Schema;

namespace Renritor.Display.DisplayModelManagement
{
    /// <summary>A map of a display model, kept as a resource of the map server's library.</summary>
    public interface IDisplayModelMap
    {
        string ResourceId { get; }

        /// <summary>The map as the display model's document holds it.</summary>
        DisplayModelMap Definition { get; }

        /// <summary>The map's layers, in drawing order.</summary>
        IList<IDisplayModelMapLayer> Layers { get; }

        /// <summary>Adds the other map's layers, drawn after this map's own.</summary>
        void Merge(IDisplayModelMap other);
    }

    /// <summary>A layer of a display model map: the feature class it draws.</summary>
    public interface IDisplayModelMapLayer
    {
        string FeatureClassName { get; }

        /// <summary>Whether the layer draws vector features (not a raster).</summary>
        bool IsVectorLayer { get; }

        DisplayModelMapLayerType DisplayModelMapLayerType { get; }
    }

    /// <summary>A display model (a ModelForm XML document): its maps, by position or by name.</summary>
    public interface IDisplayModel
    {
        string ResourceId { get; }

        IList<IDisplayModelMap> Maps { get; }

        /// <summary>The map of that name (any case); null where there is none.</summary>
        IDisplayModelMap this[string mapName] { get; }
    }

    /// <summary>A place display models are loaded from.</summary>
    public interface IDisplayModelRepository
    {
        string RepositoryDirectory { get; }

        /// <summary>Loads the display model of a resource id; DisplayModelException where it cannot.</summary>
        IDisplayModel Load(string resourceId);
    }

    /// <summary>Makes the repository of display model documents kept in a directory.</summary>
    public static class DisplayModelsRepositoryFactory
    {
        public static IDisplayModelRepository Create(string repositoryDirectory)
        {
            return new DirectoryDisplayModelRepository(repositoryDirectory);
        }
    }

    /// <summary>A display model could not be loaded or used.</summary>
    [Serializable]
    public class DisplayModelException : System.Exception
    {
        public DisplayModelException(string message) : base(message) { }

        public DisplayModelException(string message, System.Exception inner) : base(message, inner) { }

        protected DisplayModelException(SerializationInfo info, StreamingContext context) : base(info, context) { }

        /// <summary>The resource the exception is about; null where it names none.</summary>
        public string ResourceId { get; protected set; }
    }

    /// <summary>
    /// Display model documents kept as files in a directory: a resource id
    /// ("Library://Folder/Name.DisplayModel" or a plain name) is read from "Name.xml" there.
    /// </summary>
    internal sealed class DirectoryDisplayModelRepository : IDisplayModelRepository
    {
        private static readonly XmlSerializer Serializer = new XmlSerializer(typeof(DisplayModelDocument));

        public DirectoryDisplayModelRepository(string repositoryDirectory)
        {
            RepositoryDirectory = repositoryDirectory;
        }

        public string RepositoryDirectory { get; private set; }

        public IDisplayModel Load(string resourceId)
        {
            if (string.IsNullOrEmpty(resourceId))
                throw new ArgumentNullException("resourceId");
            string name = resourceId;
            int slash = name.LastIndexOf('/');
            if (slash >= 0)
                name = name.Substring(slash + 1);
            int dot = name.IndexOf('.');
            if (dot > 0)
                name = name.Substring(0, dot);
            string path = Path.Combine(RepositoryDirectory ?? string.Empty, name + ".xml");
            if (!File.Exists(path))
                throw new ResourceDoesNotExistException(resourceId);
            try
            {
                using (Stream stream = File.OpenRead(path))
                {
                    DisplayModelDocument document = (DisplayModelDocument)Serializer.Deserialize(stream);
                    return new DisplayModel(resourceId, document);
                }
            }
            catch (InvalidOperationException ex)
            {
                throw new ResourceInvalidException(resourceId, ex);
            }
        }
    }

    internal sealed class DisplayModel : IDisplayModel
    {
        public DisplayModel(string resourceId, DisplayModelDocument document)
        {
            ResourceId = resourceId;
            Maps = new List<IDisplayModelMap>();
            foreach (DisplayModelMap map in document.Maps)
                Maps.Add(new DisplayModelMapItem(resourceId, map));
        }

        public string ResourceId { get; private set; }

        public IList<IDisplayModelMap> Maps { get; private set; }

        public IDisplayModelMap this[string mapName]
        {
            get
            {
                foreach (IDisplayModelMap map in Maps)
                    if (string.Equals(map.Definition.Name, mapName, StringComparison.OrdinalIgnoreCase))
                        return map;
                return null;
            }
        }
    }

    internal sealed class DisplayModelMapItem : IDisplayModelMap
    {
        public DisplayModelMapItem(string modelResourceId, DisplayModelMap definition)
        {
            ResourceId = modelResourceId + "#" + definition.Name;
            Definition = definition;
            Layers = new List<IDisplayModelMapLayer>();
            foreach (DisplayModelMapLayerType layer in definition.Layers)
                Layers.Add(new DisplayModelMapLayer(layer));
        }

        public string ResourceId { get; private set; }

        public DisplayModelMap Definition { get; private set; }

        public IList<IDisplayModelMapLayer> Layers { get; private set; }

        public void Merge(IDisplayModelMap other)
        {
            if (null == other)
                throw new ArgumentNullException("other");
            foreach (IDisplayModelMapLayer layer in other.Layers)
            {
                Definition.Layers.Add(layer.DisplayModelMapLayerType);
                Layers.Add(new DisplayModelMapLayer(layer.DisplayModelMapLayerType));
            }
        }
    }

    internal sealed class DisplayModelMapLayer : IDisplayModelMapLayer
    {
        public DisplayModelMapLayer(DisplayModelMapLayerType definition)
        {
            DisplayModelMapLayerType = definition;
        }

        public string FeatureClassName { get { return DisplayModelMapLayerType.FeatureClass; } }

        public bool IsVectorLayer { get { return !DisplayModelMapLayerType.Raster; } }

        public DisplayModelMapLayerType DisplayModelMapLayerType { get; private set; }
    }
}

namespace Renritor.Display.DisplayModelManagement.Schema
{
    /// <summary>The ModelForm XML document of a display model.</summary>
    [XmlRoot("DisplayModel")]
    public class DisplayModelDocument
    {
        [XmlElement("Map")]
        public List<DisplayModelMap> Maps = new List<DisplayModelMap>();
    }

    /// <summary>A map of the document as its definition reads.</summary>
    public class DisplayModelMap : DisplayModelMapType
    {
    }

    /// <summary>A map's definition: its name, coordinate system code and layers.</summary>
    public class DisplayModelMapType
    {
        [XmlAttribute]
        public string Name;

        [XmlAttribute]
        public string CoordinateSystem;

        [XmlElement("Layer")]
        public List<DisplayModelMapLayerType> Layers = new List<DisplayModelMapLayerType>();

        /// <summary>The layers as an array (the elements are the map's own).</summary>
        [XmlIgnore]
        public DisplayModelMapLayerType[] DisplayModelMapLayer { get { return Layers.ToArray(); } }
    }

    /// <summary>A layer of a map in the document: the feature class it draws and its map layer.</summary>
    public class DisplayModelMapLayerType
    {
        [XmlAttribute]
        public string FeatureClass;

        [XmlAttribute]
        public bool Raster;

        /// <summary>The filter the layer's features are read with (empty for all).</summary>
        [XmlAttribute]
        public string Filter;

        /// <summary>The feature source (data connection) the layer reads from.</summary>
        [XmlAttribute]
        public string FeatureSourceResourceId;

        [XmlElement]
        public MapLayerType MapLayer = new MapLayerType();
    }

    /// <summary>How the layer is shown on the map.</summary>
    public class MapLayerType
    {
        [XmlAttribute]
        public string Name;

        [XmlAttribute]
        public bool Visible = true;
    }
}

namespace Renritor.Display.DisplayModelManagement
{
    /// <summary>A display model resource and what went wrong with it.</summary>
    [Serializable]
    public class DisplayModelResourceException : DisplayModelException
    {
        public DisplayModelResourceException(string message, string resourceId) : base(message) { ResourceId = resourceId; }

        public DisplayModelResourceException(string message, string resourceId, System.Exception inner) : base(message, inner) { ResourceId = resourceId; }

        protected DisplayModelResourceException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    /// <summary>The path of a display model is longer than the repository takes.</summary>
    [Serializable]
    public class DisplayModelPathTooLongException : DisplayModelResourceException
    {
        public DisplayModelPathTooLongException(string resourceId) : base("The display model's path is too long: " + resourceId, resourceId) { }

        protected DisplayModelPathTooLongException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    /// <summary>The display model resource does not exist.</summary>
    [Serializable]
    public class ResourceDoesNotExistException : DisplayModelResourceException
    {
        public ResourceDoesNotExistException(string resourceId) : base("The display model does not exist: " + resourceId, resourceId) { }

        protected ResourceDoesNotExistException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    /// <summary>A display model resource of that id exists already.</summary>
    [Serializable]
    public class ResourceExistsException : DisplayModelResourceException
    {
        public ResourceExistsException(string resourceId) : base("The display model exists already: " + resourceId, resourceId) { }

        protected ResourceExistsException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    /// <summary>The display model resource cannot be read.</summary>
    [Serializable]
    public class ResourceInvalidException : DisplayModelResourceException
    {
        public ResourceInvalidException(string resourceId, System.Exception inner) : base("The display model cannot be read: " + resourceId, resourceId, inner) { }

        protected ResourceInvalidException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    /// <summary>The display model document does not follow its schema.</summary>
    [Serializable]
    public class ValidationException : DisplayModelResourceException
    {
        public ValidationException(string resourceId) : base("The display model is not valid: " + resourceId, resourceId) { }

        protected ValidationException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }
}
