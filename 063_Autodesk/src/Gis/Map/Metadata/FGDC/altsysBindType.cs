namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("altsys", Namespace="", IsNullable=false)]
  public class altsysBindType {
    
    private string altdatumField;
    
    private System.Collections.Generic.List<FGDCDouble> altresField;
    
    private string altunitsField;

    private altencBindType altencField;
    
    /// <remarks/>
    public string altdatum {
      get {
        return this.altdatumField;
      }
      set {
        this.altdatumField = value;
      }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("altres")]
    public System.Collections.Generic.List<FGDCDouble> altres {
      get {
        return this.altresField;
      }
      set {
        this.altresField = value;
      }
    }
    
    /// <remarks/>
    public string altunits {
      get {
        return this.altunitsField;
      }
      set {
        this.altunitsField = value;
      }
    }
    
    /// <remarks/>
    public altencBindType altenc {
      get {
        return this.altencField;
      }
      set {
        this.altencField = value;
      }
    }
  }
}
