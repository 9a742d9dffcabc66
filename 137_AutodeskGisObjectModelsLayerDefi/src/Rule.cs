/*
 * Holds the parts shared by every kind of rule: a legend label, a filter string and an optional
 * text label symbol. Subclasses call this XmlNode constructor first, then read their own children.
 * In AddToDom they call this method before writing their own elements. Rule does not implement
 * Clone, so each concrete rule supplies its own. A change to the Label symbol is re-raised as this
 * rule's ModelChanged.
 */
using System;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
  /// <summary>
  /// Abstract base class for:
  /// AreaRule, LineRule, PointRule
  /// </summary>
  public abstract class Rule : LayerDefinitionObject
  {
    #region init
    /// <summary>
    /// Default constructor.
    /// </summary>
    public Rule()
    {
    }

    /// <summary>
    /// This constructor take an XmlNode as an argument and it builds 
    /// object from an XmlNode.  
    /// </summary>
    /// <param name="node">XmlNode</param>
    public Rule(XmlNode node)
      : base(node)
    {
      // Unrecognised children are left for the subclass constructor, which walks the same node
      // list again.
      for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
      {
        switch (child.Name)
        {
          case "LegendLabel":
            CreateLegendLabel(child);
            break;
          case "Filter":
            CreateFilter(child);
            break;
          case "Label":
            CreateLabel(child);
            break;
        }
      }

    }
    #endregion

    /// <param name="doc">the XmlDocument being constructed </param>
    /// <param name="node">the parent element to add to</param>
    public override void AddToDom(XmlDocument doc, XmlElement node)
    {
      // The order is always LegendLabel, Filter, Label, and these elements precede anything a
      // subclass writes.
      AddLegendLabelToDom(doc, node, "LegendLabel");
      AddFilterToDom(doc, node, "Filter");
      AddLabelToDom(doc, node, "Label");
    } 

    // LegendLabel
    #region LegendLabel
    private string _LegendLabel_Default = "";
    private string _LegendLabel = "";
    private bool _LegendLabel_Required = true;

    public string LegendLabel
    {
      get
      {
        return _LegendLabel;
      }
      set
      {
        _LegendLabel = value;
        OnPropertyChanged("LegendLabel");
      }
    }

    private void AddLegendLabelToDom(XmlDocument doc, XmlElement parent, string name)
    {
      // LegendLabel is required, so even an empty label is written as an empty element.
      if (_LegendLabel_Required || _LegendLabel != _LegendLabel_Default)
      {
        XmlElement child = doc.CreateElement(name, "");
        child.InnerText = _LegendLabel;
        parent.AppendChild(child);
      }
    }

    private void CreateLegendLabel(XmlNode node)
    {
      
        this.LegendLabel = node.InnerText;
    }
    #endregion

    // Filter
    #region Filter
    private string _Filter_Default = "";
    private string _Filter = "";
    private bool _Filter_Required = false;

    public string Filter
    {
      get
      {
        return _Filter;
      }
      set
      {
        _Filter = value;
        OnPropertyChanged("Filter");
      }
    }

    private void AddFilterToDom(XmlDocument doc, XmlElement parent, string name)
    {
      // Filter is optional with an empty default. An empty filter is omitted, and reading a
      // document without one leaves it at "".
      if (_Filter_Required || _Filter != _Filter_Default)
      {
        XmlElement child = doc.CreateElement(name, "");
        child.InnerText = _Filter;
        parent.AppendChild(child);
      }
    }

    private void CreateFilter(XmlNode node)
    {
      {
        this.Filter = node.InnerText;
      }
    }
    #endregion

    // Label
    #region Label
    private TextSymbol _Label = null;

    public TextSymbol Label
    {
      get
      {
        return _Label;
      }
      set
      {
        // Swapping labels moves the forwarding handler from the old symbol to the new one, so
        // edits to a discarded label stop reaching this rule's listeners.
        if (_Label != null)
          _Label.ModelChanged -= new EventHandler(OnChildModelChanged);

        _Label = value;
        OnPropertyChanged("Label");

        if (_Label != null)
          _Label.ModelChanged += new EventHandler(OnChildModelChanged);
      }
    }

    private void AddLabelToDom(XmlDocument doc, XmlElement parent, string name)
    {
      // A null label writes nothing. Otherwise a Label wrapper element is created and the
      // TextSymbol writes its contents inside it.
      if (this.Label != null)
      {
        XmlElement child = doc.CreateElement(name, "");
        parent.AppendChild(child);
        this.Label.AddToDom(doc, child);
      }
    }

    private void CreateLabel(XmlNode node)
    {
      this.Label = new TextSymbol(node);
    }
    #endregion
  }
}
