namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("utm", Namespace="", IsNullable=false)]
  public class utmBindType {
    
    private string utmzoneField;
    
    private transmerBindType transmerField;
    
    /// <remarks/>
    public string utmzone {
      get {
        return this.utmzoneField;
      }
      set {
        this.utmzoneField = value;
      }
    }
    
    /// <remarks/>
    public transmerBindType transmer {
      get {
        return this.transmerField;
      }
      set {
        this.transmerField = value;
      }
    }
  }
}
