using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
  /// <summary>
  /// This is the xml serialization class for symbolization.
  /// </summary>
  public class Symbolization : LayerDefinitionObject
  {
    #region init
    /// <summary>
    /// Default constructor.
    /// </summary>
    public Symbolization()
    {
    }

    /// <summary>
    /// This constructor take an XmlNode as an argument and it builds 
    /// object from an XmlNode.  
    /// </summary>
    /// <param name="node">XmlNode</param>
    public Symbolization(XmlNode node) : base(node)
    {
    }
    #endregion
    /// <param name="doc">the XmlDocument being constructed </param>
    /// <param name="node">the parent element to add to</param>
    public override void AddToDom(XmlDocument doc, XmlElement node)
    {
    }
    
    /// <summary>
    /// override clone method
    /// </summary>
    public override LayerDefinitionObject Clone()
    {
      // This class writes nothing, so the clone is always an empty Symbolization.
      XmlDocument doc = new XmlDocument();
      XmlElement documentElement = doc.CreateElement("Symbolization", "");
      doc.AppendChild(documentElement);

      this.AddToDom(doc, documentElement);

      return new Symbolization(documentElement);
    }
  }
}
