/*
 * Describes a rule for point features: the Rule base holds the legend label, filter and text
 * label, and this class adds a 2D point symbolization and extended data. In the XmlNode
 * constructor the base reads its own children first, then this class reads its own. Serialization
 * follows the same layering. The child symbolization's ModelChanged is forwarded through this
 * object, so listeners on the rule hear about nested edits.
 */
using System;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
  public class PointRule : Rule
  {
    #region init
    /// <summary>
    /// Default constructor.
    /// </summary>
    public PointRule()
    {
    }

    /// <summary>
    /// This constructor take an XmlNode as an argument and it builds 
    /// object from an XmlNode.  
    /// </summary>
    /// <param name="node">XmlNode</param>
    public PointRule(XmlNode node)
      : base(node)
    {
      // Only these two names are handled here. LegendLabel, Filter and Label were already consumed
      // by the Rule constructor.
      for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
      {
        switch (child.Name)
        {
          case "PointSymbolization2D":
            CreatePointSymbolization2D(child);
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
      // Base Class
      base.AddToDom(doc, node);
      // These are written after the base elements. A missing symbolization is simply omitted.
      AddPointSymbolization2DToDom(doc, node, "PointSymbolization2D");
      AddExtendedData1ToDom(doc, node, "ExtendedData1");
    }
    
    /// <summary>
    /// override clone method
    /// </summary>
    public override LayerDefinitionObject Clone()
    {
      XmlDocument doc = new XmlDocument();
      XmlElement documentElement = doc.CreateElement("PointRule", "");
      doc.AppendChild(documentElement);

      this.AddToDom(doc, documentElement);

      return new PointRule(documentElement);
    }

    // PointSymbolization2D
    #region PointSymbolization2D
    private PointSymbolization2D _PointSymbolization2D = null;

    public PointSymbolization2D PointSymbolization2D
    {
      get
      {
        return _PointSymbolization2D;
      }
      set
      {
        // The old child's forwarding handler is removed before the swap, so a replaced
        // symbolization no longer raises events through this rule. Removal with a new delegate
        // works because delegates compare equal by target and method.
        if (_PointSymbolization2D != null)
          _PointSymbolization2D.ModelChanged -= new EventHandler(OnChildModelChanged);

        _PointSymbolization2D = value;
        OnPropertyChanged("PointSymbolization2D");

        if (_PointSymbolization2D != null)
          _PointSymbolization2D.ModelChanged += new EventHandler(OnChildModelChanged);
      }
    }

    private void AddPointSymbolization2DToDom(XmlDocument doc, XmlElement parent, string name)
    {
      // The wrapper element is appended to the parent before the child fills it in, so the child
      // writes its elements inside PointSymbolization2D.
      if (_PointSymbolization2D != null)
      {
        XmlElement child = doc.CreateElement(name, "");
        parent.AppendChild(child);
        _PointSymbolization2D.AddToDom(doc, child);
      }
    }

    private void CreatePointSymbolization2D(XmlNode node)
    {
      // The setter runs here, so a parsed symbolization is hooked for change forwarding just like
      // one assigned in code.
      this.PointSymbolization2D = new PointSymbolization2D(node);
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
