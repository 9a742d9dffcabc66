using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
  /// <summary>
  /// Adds an opaque ExtendedData1 element after the symbol element written by the base class.
  /// </summary>
  public class PointSymbolization2D : PointSymbolization
  {
    #region init
    /// <summary>
    /// Default constructor.
    /// </summary>
    public PointSymbolization2D()
    {
    }

    /// <summary>
    /// This constructor take an XmlNode as an argument and it builds 
    /// object from an XmlNode.  
    /// </summary>
    /// <param name="node">XmlNode</param>
    public PointSymbolization2D(XmlNode node) : base(node)
    {
      // The node is walked a second time. The base constructor already read the symbol elements
      // from it.
      for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
      {
        switch (child.Name)
        {
          case "ExtendedData1":
            CreateExtendedData1(child);
            break;
        }
      }
    }
    #endregion

    /// <param name="doc">the XmlDocument being constructed </param>
    /// <param name="node">the parent element to add to</param>
    public override void AddToDom(XmlDocument doc, XmlElement node)
    {
      // Base Class
      base.AddToDom(doc, node);
      AddExtendedData1ToDom(doc, node, "ExtendedData1");
    }
    
    /// <summary>
    /// override clone method
    /// </summary>
    public override LayerDefinitionObject Clone()
    {
      XmlDocument doc = new XmlDocument();
      XmlElement documentElement = doc.CreateElement("PointSymbolization2D", "");
      doc.AppendChild(documentElement);

      this.AddToDom(doc, documentElement);

      return new PointSymbolization2D(documentElement);
    }

    // ExtendedData1
    #region ExtendedData1
    private string _ExtendedData1 = "";
    private bool _ExtendedData1_Required = false;

    public string ExtendedData1
    {
      get
      {
        return _ExtendedData1;
      }
      set
      {
        _ExtendedData1 = value;
        OnPropertyChanged("ExtendedData1");
      }
    }

    private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
    {
        if (_ExtendedData1_Required || _ExtendedData1 != "")
        {
            XmlElement child = doc.CreateElement(name, "");
            child.InnerXml = _ExtendedData1;
            parent.AppendChild(child);
        }
    }

    private void CreateExtendedData1(XmlNode node)
    {
        ExtendedData1 = node.InnerXml;
    }
    #endregion
  }
}
