namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("ups", Namespace="", IsNullable=false)]
  public class upsBindType {
    
    private upszoneBindType upszoneField;
    
    private polarstBindType polarstField;
    
    /// <remarks/>
    public upszoneBindType upszone {
      get {
        return this.upszoneField;
      }
      set {
        this.upszoneField = value;
      }
    }
    
    /// <remarks/>
    public polarstBindType polarst {
      get {
        return this.polarstField;
      }
      set {
        this.polarstField = value;
      }
    }
  }
}
