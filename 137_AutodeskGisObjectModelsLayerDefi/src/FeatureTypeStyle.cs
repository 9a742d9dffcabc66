/*
 * Abstract base for the entries of a scale range's style collection; its AddToDom adds no XML,
 * leaving all output to subclasses.
 */
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public abstract class FeatureTypeStyle : LayerDefinitionObject
    {
        public FeatureTypeStyle() { }

        public FeatureTypeStyle(XmlNode node) : base(node) 
        {
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
        }
    }
}
