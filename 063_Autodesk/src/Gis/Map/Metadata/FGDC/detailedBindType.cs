namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("detailed", Namespace="", IsNullable=false)]
  public class detailedBindType {
    
    private enttypBindType enttypField;
    
    private System.Collections.Generic.List<attrBindType> attrField;
    
    /// <remarks/>
    public enttypBindType enttyp {
      get {
        return this.enttypField;
      }
      set {
        this.enttypField = value;
      }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("attr")]
    public System.Collections.Generic.List<attrBindType> attr {
      get {
        return this.attrField;
      }
      set {
        this.attrField = value;
      }
    }
  }
}
