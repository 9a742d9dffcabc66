namespace Autodesk.Map.Metadata.FGDC {

  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("mercator", Namespace="", IsNullable=false)]
  public class mercatorBindType {
    
    private double itemField;
    
    private ItemChoiceBindType itemElementNameField;
    
    private double longcmField;
    
    private double feastField;
    
    private double fnorthField;
    
    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("stdparll", typeof(double))]
    [System.Xml.Serialization.XmlElementAttribute("sfequat", typeof(double))]
    [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
    public double Item {
      get {
        return this.itemField;
      }
      set {
        this.itemField = value;
      }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public ItemChoiceBindType ItemElementName {
      get {
        return this.itemElementNameField;
      }
      set {
        this.itemElementNameField = value;
      }
    }
    
    /// <remarks/>
    public double longcm {
      get {
        return this.longcmField;
      }
      set {
        this.longcmField = value;
      }
    }
    
    /// <remarks/>
    public double feast {
      get {
        return this.feastField;
      }
      set {
        this.feastField = value;
      }
    }
    
    /// <remarks/>
    public double fnorth {
      get {
        return this.fnorthField;
      }
      set {
        this.fnorthField = value;
      }
    }
  }
}
