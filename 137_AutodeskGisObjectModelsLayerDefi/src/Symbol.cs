/*
 * Holds the sizing, rotation and insertion-point settings common to all point symbols, and
 * converts them to and from XML. Concrete symbols call the XmlNode constructor first, which fills
 * these fields from matching children, and then read their own. In AddToDom they call this method
 * first, so these elements come first in the output. Sizes, rotation and insertion points are kept
 * as strings, while Unit, SizeContext and MaintainAspect are parsed into typed values.
 */
using System;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
  /// <summary>
  /// Each property follows one pattern: a default, a backing value and a required flag. A value is
  /// written when it is required or differs from its default.
  /// </summary>
  public abstract class Symbol : LayerDefinitionObject
  {
    #region init
    /// <summary>
    /// Default constructor.
    /// </summary>
    public Symbol()
    {
    }

    /// <summary>
    /// This constructor take an XmlNode as an argument and it builds 
    /// object from an XmlNode.  
    /// </summary>
    /// <param name="node">XmlNode</param>
    public Symbol(XmlNode node) : base(node)
    {
      // Children that don't match these eight names are skipped here and left for the subclass
      // constructor.
      for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
      {
        switch (child.Name)
        {
          case "Unit":
            CreateUnit(child);
            break;
          case "SizeContext":
            CreateSizeContext(child);
            break;
          case "SizeX":
            CreateSizeX(child);
            break;
          case "SizeY":
            CreateSizeY(child);
            break;
          case "Rotation":
            CreateRotation(child);
            break;
          case "MaintainAspect":
            CreateMaintainAspect(child);
            break;
          case "InsertionPointX":
            CreateInsertionPointX(child);
            break;
          case "InsertionPointY":
            CreateInsertionPointY(child);
            break;
        }
      }
    }
    #endregion
    /// <param name="doc">the XmlDocument being constructed </param>
    /// <param name="node">the parent element to add to</param>
    public override void AddToDom(XmlDocument doc, XmlElement node)
    {
      // Unit, SizeContext, SizeX and SizeY are required and always written. Rotation,
      // MaintainAspect and InsertionPointX/Y appear only when changed from their defaults.
      AddUnitToDom(doc, node, "Unit");
      AddSizeContextToDom(doc, node, "SizeContext");
      AddSizeXToDom(doc, node, "SizeX");
      AddSizeYToDom(doc, node, "SizeY");
      AddRotationToDom(doc, node, "Rotation");
      AddMaintainAspectToDom(doc, node, "MaintainAspect");
      AddInsertionPointXToDom(doc, node, "InsertionPointX");
      AddInsertionPointYToDom(doc, node, "InsertionPointY");
    }
    

    // Unit
    #region Unit
    private LengthUnit _Unit_Default = LengthUnit.Centimeters;
    private LengthUnit _Unit = LengthUnit.Centimeters;
    private bool _Unit_Required = true;

    public LengthUnit Unit
    {
      get
      {
        return _Unit;
      }
      set
      {
        _Unit = value;
        OnPropertyChanged("Unit");
      }
    }

    private void AddUnitToDom(XmlDocument doc, XmlElement parent, string name)
    {
      // Because the flag is true, Unit is written even when it is still Centimeters.
      if (_Unit_Required || _Unit != _Unit_Default)
      {
        XmlElement child = doc.CreateElement(name, "");
        child.InnerText = this._Unit.ToString();
        parent.AppendChild(child);
      }
    }

    private void CreateUnit(XmlNode node)
    {
      // Enum.Parse matches names case-sensitively and throws ArgumentException for text that is
      // not a LengthUnit name. For example, "Centimeters" round-trips, but "centimeters" fails.
      this.Unit = (LengthUnit)Enum.Parse(this._Unit.GetType(), node.InnerText);
    }
    #endregion

    // SizeContext
    #region SizeContext
    private SizeContext _SizeContext_Default = SizeContext.DeviceUnits;
    private SizeContext _SizeContext = SizeContext.DeviceUnits;
    private bool _SizeContext_Required = true;

    public SizeContext SizeContext
    {
      get
      {
        return _SizeContext;
      }
      set
      {
        _SizeContext = value;
        OnPropertyChanged("SizeContext");
      }
    }

    private void AddSizeContextToDom(XmlDocument doc, XmlElement parent, string name)
    {
      if (_SizeContext_Required || _SizeContext != _SizeContext_Default)
      {
        XmlElement child = doc.CreateElement(name, "");
        child.InnerText = this._SizeContext.ToString();
        parent.AppendChild(child);
      }
    }

    private void CreateSizeContext(XmlNode node)
    {
      {
        // The same parsing rule applies as for Unit: only exact SizeContext member names are
        // accepted.
        this.SizeContext = (SizeContext)Enum.Parse(this._SizeContext.GetType(), node.InnerText);
      }
    }
    #endregion

    // SizeX
    #region SizeX
    private string _SizeX_Default = "0.3";
    private string _SizeX = "0.3";
    private bool _SizeX_Required = true;

    public string SizeX
    {
      get
      {
        return _SizeX;
      }
      set
      {
        _SizeX = value;
        OnPropertyChanged("SizeX");
      }
    }

    private void AddSizeXToDom(XmlDocument doc, XmlElement parent, string name)
    {
      // SizeX and SizeY are compared as strings, not numbers. Both are required, so they are
      // written regardless.
      if (_SizeX_Required || _SizeX != _SizeX_Default)
      {
        XmlElement child = doc.CreateElement(name, "");
        child.InnerText = _SizeX;
        parent.AppendChild(child);
      }
    }

    private void CreateSizeX(XmlNode node)
    {
      {
        this.SizeX = node.InnerText;
      }
    }
    #endregion

    // SizeY
    #region SizeY
    private string _SizeY_Default = "0.3";
    private string _SizeY = "0.3";
    private bool _SizeY_Required = true;

    public string SizeY
    {
      get
      {
        return _SizeY;
      }
      set
      {
        _SizeY = value;
        OnPropertyChanged("SizeY");
      }
    }

    private void AddSizeYToDom(XmlDocument doc, XmlElement parent, string name)
    {
      if (_SizeY_Required || _SizeY != _SizeY_Default)
      {
        XmlElement child = doc.CreateElement(name, "");
        child.InnerText = _SizeY;
        parent.AppendChild(child);
      }
    }

    private void CreateSizeY(XmlNode node)
    {
      {
        this.SizeY = node.InnerText;
      }
    }
    #endregion

    // Rotation
    #region Rotation
    private string _Rotation_Default = "0.0";
    private string _Rotation = "0.0";
    private bool _Rotation_Required = false;

    public string Rotation
    {
      get
      {
        return _Rotation;
      }
      set
      {
        _Rotation = value;
        OnPropertyChanged("Rotation");
      }
    }

    private void AddRotationToDom(XmlDocument doc, XmlElement parent, string name)
    {
      // The comparison is textual, so a Rotation of "0" differs from the default "0.0" and is
      // written even though it is numerically equal.
      if (_Rotation_Required || _Rotation != _Rotation_Default)
      {
        XmlElement child = doc.CreateElement(name, "");
        child.InnerText = _Rotation;
        parent.AppendChild(child);
      }
    }

    private void CreateRotation(XmlNode node)
    {
      {
        this.Rotation = node.InnerText;
      }
    }
    #endregion

    // MaintainAspect
    #region MaintainAspect
    private bool _MaintainAspect_Default = true;
    private bool _MaintainAspect = true;
    private bool _MaintainAspect_Required = false;

    public bool MaintainAspect
    {
      get
      {
        return _MaintainAspect;
      }
      set
      {
        _MaintainAspect = value;
        OnPropertyChanged("MaintainAspect");
      }
    }

    private void AddMaintainAspectToDom(XmlDocument doc, XmlElement parent, string name)
    {
      // With a default of true and no required flag, this element only ever appears with the value
      // false.
      if (_MaintainAspect_Required || _MaintainAspect != _MaintainAspect_Default)
      {
        XmlElement child = doc.CreateElement(name, "");
        // bool.ToString gives "False", and lowering it yields "false", the spelling XML boolean
        // content uses.
        child.InnerText = this._MaintainAspect.ToString().ToLower();
        parent.AppendChild(child);
      }
    }

    private void CreateMaintainAspect(XmlNode node)
    {
      {
        // Boolean.Parse ignores case and surrounding whitespace, so both "false" and "False" load.
        // Any other text throws a FormatException.
        this.MaintainAspect = Boolean.Parse(node.InnerText);
      }
    }
    #endregion

    // InsertionPointX
    #region InsertionPointX
    private string _InsertionPointX_Default = "0.5";
    private string _InsertionPointX = "0.5";
    private bool _InsertionPointX_Required = false;

    public string InsertionPointX
    {
      get
      {
        return _InsertionPointX;
      }
      set
      {
        _InsertionPointX = value;
        OnPropertyChanged("InsertionPointX");
      }
    }

    private void AddInsertionPointXToDom(XmlDocument doc, XmlElement parent, string name)
    {
      // The insertion points default to "0.5" and are written only when their text differs from
      // it. InsertionPointY below behaves the same way.
      if (_InsertionPointX_Required || _InsertionPointX != _InsertionPointX_Default)
      {
        XmlElement child = doc.CreateElement(name, "");
        child.InnerText = _InsertionPointX;
        parent.AppendChild(child);
      }
    }

    private void CreateInsertionPointX(XmlNode node)
    {
      {
        this.InsertionPointX = node.InnerText;
      }
    }
    #endregion

    // InsertionPointY
    #region InsertionPointY
    private string _InsertionPointY_Default = "0.5";
    private string _InsertionPointY = "0.5";
    private bool _InsertionPointY_Required = false;

    public string InsertionPointY
    {
      get
      {
        return _InsertionPointY;
      }
      set
      {
        _InsertionPointY = value;
        OnPropertyChanged("InsertionPointY");
      }
    }

    private void AddInsertionPointYToDom(XmlDocument doc, XmlElement parent, string name)
    {
      if (_InsertionPointY_Required || _InsertionPointY != _InsertionPointY_Default)
      {
        XmlElement child = doc.CreateElement(name, "");
        child.InnerText = _InsertionPointY;
        parent.AppendChild(child);
      }
    }

    private void CreateInsertionPointY(XmlNode node)
    {
      {
        this.InsertionPointY = node.InnerText;
      }
    }
    #endregion
  }
}
