/*
 * Holds one point symbol, which can be any of five concrete symbol types, and maps it to and from
 * XML. On reading, the child element's name (Mark, Image, Font, W2D or Block) picks which symbol
 * class parses it. On writing, AddSymbolToDom reverses that mapping using the symbol's type name,
 * then lets the symbol fill the element. The Symbol setter keeps the current symbol's ModelChanged
 * forwarded to this object's listeners.
 */
using System;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
  public class PointSymbolization : Symbolization
  {
    #region init
    /// <summary>
    /// Default constructor.
    /// </summary>
    public PointSymbolization()
    {
    }

    /// <summary>
    /// This constructor take an XmlNode as an argument and it builds 
    /// object from an XmlNode.  
    /// </summary>
    /// <param name="node">XmlNode</param>
    public PointSymbolization(XmlNode node) : base(node)
    {
      // If several symbol elements are present, each one replaces the previous symbol, so only the
      // last survives.
      for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
      {
        switch (child.Name)
        {
          case "Mark":
            CreateMark(child);
            break;
          case "Image":
            CreateImage(child);
            break;
          case "Font":
            CreateFont(child);
            break;
          case "W2D":
            CreateW2D(child);
            break;
          case "Block":
            CreateBlock(child);
            break;
        }
      }
    }
    #endregion

    /// <param name="doc">the XmlDocument being constructed </param>
    /// <param name="node">the parent element to add to</param>
    public override void AddToDom(XmlDocument doc, XmlElement node)
    {
      // add base nodes
      base.AddToDom(doc, node);
      // Symbolization.AddToDom writes nothing, so the output here is just the single symbol
      // element, if there is one.
      AddSymbolToDom(doc, node);
    }
    
    /// <summary>
    /// override clone method
    /// </summary>
    public override LayerDefinitionObject Clone()
    {
      XmlDocument doc = new XmlDocument();
      XmlElement documentElement = doc.CreateElement("PointSymbolization", "");
      doc.AppendChild(documentElement);

      this.AddToDom(doc, documentElement);

      return new PointSymbolization(documentElement);
    }

    // Symbol Attribute
    #region Symbol Attribute
    private Symbol _Symbol = null;

    public Symbol Symbol
    {
      get
      {
        return _Symbol;
      }
      set
      {
        // The old symbol is unhooked before the swap and the new one hooked after it, so exactly
        // one symbol forwards its changes at any time.
        if (_Symbol != null)
          _Symbol.ModelChanged -= new EventHandler(OnChildModelChanged);

        _Symbol = value;
        OnPropertyChanged("Symbol");

        if (_Symbol != null)
          _Symbol.ModelChanged += new EventHandler(OnChildModelChanged);
      }
    }

    // Symbol element
    #region Symbol element

    private void AddSymbolToDom(XmlDocument doc, XmlElement parent)
    {
      if (_Symbol != null)
      {
        // Determine node name
        string symbolName = this.Symbol.ToString();
        // The element name is derived from the text after the last '.' in ToString(). For
        // BlockSymbol, which does not override ToString, this is its type name, so
        // "…LayerDefinition.BlockSymbol" becomes "BlockSymbol" and then "Block".
        symbolName = symbolName.Substring(symbolName.LastIndexOf(".") + 1);
        string name = "";
        switch (symbolName)
        {
          case "MarkSymbol":
            name = "Mark";
            break;
          case "ImageSymbol":
            name = "Image";
            break;
          case "FontSymbol":
            name = "Font";
            break;
          // The W2DSymbolX type maps to the element name W2D, matching CreateW2D on the read side.
          case "W2DSymbolX":
            name = "W2D";
            break;
          case "BlockSymbol":
            name = "Block";
            break;
        }

        // The element is attached before the symbol writes its children into it.
        XmlElement child = doc.CreateElement(name, "");
        parent.AppendChild(child);

        _Symbol.AddToDom(doc, child);
      }
    }

    private void CreateMark(XmlNode node)
    {
      // Each Create method constructs the matching concrete symbol from the element, and assigns
      // it through the setter so change forwarding is wired up.
      this.Symbol = new MarkSymbol(node);
    }

    private void CreateImage(XmlNode node)
    {
      this.Symbol = new ImageSymbol(node);
    }

    private void CreateFont(XmlNode node)
    {
      this.Symbol = new FontSymbol(node);
    }

    private void CreateW2D(XmlNode node)
    {
      this.Symbol = new W2DSymbolX(node);
    }

    private void CreateBlock(XmlNode node)
    {
      this.Symbol = new BlockSymbol(node);
    }
    #endregion
    #endregion
  }
}
