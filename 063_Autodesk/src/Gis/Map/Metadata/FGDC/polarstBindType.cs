namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("polarst", Namespace="", IsNullable=false)]
  public class polarstBindType {
    
    private double svlongField;
    
    private double itemField;
    
    private ItemChoiceBindType1 itemElementNameField;
    
    private double feastField;
    
    private double fnorthField;
    
    /// <remarks/>
    public double svlong {
      get {
        return this.svlongField;
      }
      set {
        this.svlongField = value;
      }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("stdparll", typeof(double))]
    [System.Xml.Serialization.XmlElementAttribute("sfprjorg", typeof(double))]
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
    public ItemChoiceBindType1 ItemElementName {
      get {
        return this.itemElementNameField;
      }
      set {
        this.itemElementNameField = value;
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
