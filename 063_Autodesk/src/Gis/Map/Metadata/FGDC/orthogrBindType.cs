namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("orthogr", Namespace="", IsNullable=false)]
  public class orthogrBindType {
    
    private double longpcField;
    
    private double latprjcField;
    
    private double feastField;
    
    private double fnorthField;
    
    /// <remarks/>
    public double longpc {
      get {
        return this.longpcField;
      }
      set {
        this.longpcField = value;
      }
    }
    
    /// <remarks/>
    public double latprjc {
      get {
        return this.latprjcField;
      }
      set {
        this.latprjcField = value;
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
