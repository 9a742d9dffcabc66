namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("local", Namespace="", IsNullable=false)]
  public class localBindType {
    
    private string localdesField;
    
    private string localgeoField;

    /// <remarks/>
    public string localdes {
      get {
        return this.localdesField;
      }
      set {
        this.localdesField = value;
      }
    }
    
    /// <remarks/>
    public string localgeo {
      get {
        return this.localgeoField;
      }
      set {
        this.localgeoField = value;
      }
    }
  }
}
