namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("geodetic", Namespace="", IsNullable=false)]
  public class geodeticBindType {
    
    private string horizdnField;
    
    private string ellipsField;
    
    private double semiaxisField;
    
    private double denflatField;
    
    /// <remarks/>
    public string horizdn {
      get {
        return this.horizdnField;
      }
      set {
        this.horizdnField = value;
      }
    }
    
    /// <remarks/>
    public string ellips {
      get {
        return this.ellipsField;
      }
      set {
        this.ellipsField = value;
      }
    }
    
    /// <remarks/>
    public double semiaxis {
      get {
        return this.semiaxisField;
      }
      set {
        this.semiaxisField = value;
      }
    }
    
    /// <remarks/>
    public double denflat {
      get {
        return this.denflatField;
      }
      set {
        this.denflatField = value;
      }
    }
  }
}
