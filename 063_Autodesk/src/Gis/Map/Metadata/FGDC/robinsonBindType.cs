namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("robinson", Namespace="", IsNullable=false)]
  public class robinsonBindType {
    
    private double longpcField;
    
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
