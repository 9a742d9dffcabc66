namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("vdgrin", Namespace="", IsNullable=false)]
  public class vdgrinBindType {
    
    private double longcmField;
    
    private double feastField;
    
    private double fnorthField;
    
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
