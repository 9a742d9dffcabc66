// Stand-in for the map server platform API's selection as the map interface (133) reads and writes it:
// its FeatureSet XML (layers by object id, their classes and the feature ids, written as plain numbers),
// the classes of a layer, and feature ids of 64 bits.
using System;
using System.Linq;
using System.Xml.Linq;

namespace OSGeo.MapGuide
{
    public partial class MgSelectionBase
    {
        public virtual void AddFeatureIdInt64(MgLayerBase layer, string className, long identifier)
        {
            ids.Add(Tuple.Create(layer, className, identifier));
        }

        /// <summary>The class names of the layer (by object id) that hold selected features.</summary>
        public virtual MgStringCollection GetClasses(string layerId)
        {
            var classes = new MgStringCollection();
            foreach (string name in ids.Where(i => i.Item1.GetObjectId() == layerId).Select(i => i.Item2).Distinct())
                classes.Add(name);
            return classes;
        }

        /// <summary>The selection as a FeatureSet document.</summary>
        public virtual string ToXml()
        {
            var featureSet = new XElement("FeatureSet");
            foreach (var layer in ids.GroupBy(i => i.Item1))
                featureSet.Add(new XElement("Layer", new XAttribute("id", layer.Key.GetObjectId()),
                    layer.GroupBy(i => i.Item2).Select(c => new XElement("Class", new XAttribute("id", c.Key),
                        c.Select(i => new XElement("ID", i.Item3))))));
            return featureSet.ToString(SaveOptions.DisableFormatting);
        }

        /// <summary>
        /// Replaces the selection by the FeatureSet document's (empty text: nothing selected); layers are
        /// those of the selection's map with the document's object ids, the others are left out.
        /// </summary>
        public virtual void FromXml(string xmlText)
        {
            ids.Clear();
            if (string.IsNullOrEmpty(xmlText))
                return;
            MgLayerCollection layers = ((MgMap)Map).GetLayers();
            foreach (XElement layerElement in XElement.Parse(xmlText).Elements("Layer"))
            {
                MgLayerBase layer = layers.FirstOrDefault(l => l.GetObjectId() == (string)layerElement.Attribute("id"));
                if (layer == null)
                    continue;
                foreach (XElement classElement in layerElement.Elements("Class"))
                    foreach (XElement id in classElement.Elements("ID"))
                        ids.Add(Tuple.Create(layer, (string)classElement.Attribute("id"), long.Parse(id.Value)));
            }
        }
    }

    public partial class MgServiceType
    {
        public const int MgResourceService = ResourceService;
        public const int MgFeatureService = FeatureService;
    }

    public partial class MgCoordinateSystemMeasure
    {
        public double GetDistance(double x1, double y1, double x2, double y2)
        {
            return GetDistance(new MgCoordinate(x1, y1, 0, false), new MgCoordinate(x2, y2, 0, false));
        }
    }
}
