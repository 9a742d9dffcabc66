/*
 * Stores one name/value string pair and converts it to XML and back. The constructor reads the
 * Name, Value and ExtendedData1 children. AddToDom writes Name and Value always, and ExtendedData1
 * only when it is non-empty. Clone serializes into a scratch document and rebuilds a new instance
 * from it.
 */
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
  /// <summary>
  /// Associates a string name with a string value
  /// </summary>
  public class NameStringPair : LayerDefinitionObject
  {
    #region init
    public NameStringPair()
    {
    }

    /// <summary>
    /// This constructor take an XmlNode as an argument and it builds 
    /// object from an XmlNode.  
    /// </summary>
    /// <param name="node">XmlNode</param>
    public NameStringPair(XmlNode node)
      : base(node)
    {
      // Unknown child names are ignored. A repeated Name or Value element overwrites the earlier
      // one.
      for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
      {
        switch (child.Name)
        {
          case "Name":
            CreateName(child);
            break;
          case "Value":
            CreateValue(child);
            break;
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
      // The write order is fixed at Name, Value, ExtendedData1. Because each Create method is
      // matched by element name, input order does not matter on reading.
      AddNameToDom(doc, node, "Name");
      AddValueToDom(doc, node, "Value");
      AddExtendedData1ToDom(doc, node, "ExtendedData1");
    }
    
    /// <summary>
    /// override clone method
    /// </summary>
    public override LayerDefinitionObject Clone()
    {
      // A copy made this way carries over only what AddToDom writes. Event subscribers are not
      // copied.
      XmlDocument doc = new XmlDocument();
      XmlElement documentElement = doc.CreateElement("NameStringPair", "");
      doc.AppendChild(documentElement);

      this.AddToDom(doc, documentElement);

      return new NameStringPair(documentElement);
    }

    // Name
    #region Name
    private string _Name_Default = "";
    private string _Name = "";
    private bool _Name_Required = true;

    public string Name
    {
      get
      {
        return _Name;
      }
      set
      {
        _Name = value;
        OnPropertyChanged("Name");
      }
    }

    private void AddNameToDom(XmlDocument doc, XmlElement parent, string name)
    {
      // _Name_Required is true, so the condition always holds. An empty name still yields an empty
      // Name element, and Value is treated the same way.
      if (_Name_Required || _Name != _Name_Default)
      {
        XmlElement child = doc.CreateElement(name, "");
        child.InnerText = Name;
        parent.AppendChild(child);
      }
    }

    private void CreateName(XmlNode node)
    {
      {
        this.Name = node.InnerText;
      }
    }
    #endregion

    // Value
    #region Value
    private string _Value_Default = "";
    private string _Value = "";
    private bool _Value_Required = true;

    public string Value
    {
      get
      {
        return _Value;
      }
      set
      {
        _Value = value;
        OnPropertyChanged("Value");
      }
    }

    private void AddValueToDom(XmlDocument doc, XmlElement parent, string name)
    {
      if (_Value_Required || _Value != _Value_Default)
      {
        XmlElement child = doc.CreateElement(name, "");
        child.InnerText = _Value;
        parent.AppendChild(child);
      }
    }

    private void CreateValue(XmlNode node)
    {
      {
        this.Value = node.InnerText;
      }
    }
    #endregion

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
        // Empty extended data produces no element. Reading back then leaves the field at "", which
        // matches.
        if (_ExtendedData1_Required || _ExtendedData1 != "")
        {
            XmlElement child = doc.CreateElement(name, "");
            // Setting InnerXml parses the stored string, so ExtendedData1 must hold well-formed
            // XML fragments or this line throws an XmlException.
            child.InnerXml = _ExtendedData1;
            parent.AppendChild(child);
        }
    }

    private void CreateExtendedData1(XmlNode node)
    {
        // InnerXml keeps the raw child markup rather than flattening it to text.
        ExtendedData1 = node.InnerXml;
    }
    #endregion
  }
}
