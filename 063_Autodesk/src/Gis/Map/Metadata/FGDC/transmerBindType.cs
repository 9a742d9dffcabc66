namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("transmer", Namespace="", IsNullable=false)]
  public class transmerBindType {
    
    private double sfctrmerField;
    
    private double longcmField;
    
    private double latprjoField;
    
    private double feastField;
    
    private double fnorthField;
    
    /// <remarks/>
    public double sfctrmer {
      get {
        return this.sfctrmerField;
      }
      set {
        this.sfctrmerField = value;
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
    public double latprjo {
      get {
        return this.latprjoField;
      }
      set {
        this.latprjoField = value;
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
