namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("localp", Namespace="", IsNullable=false)]
  public class localpBindType {
    
    private string localpdField;
    
    private string localpgiField;

    /// <remarks/>
    public string localpd {
      get {
        return this.localpdField;
      }
      set {
        this.localpdField = value;
      }
    }
    
    /// <remarks/>
    public string localpgi {
      get {
        return this.localpgiField;
      }
      set {
        this.localpgiField = value;
      }
    }
  }
}
