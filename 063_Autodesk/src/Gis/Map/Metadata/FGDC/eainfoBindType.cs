namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("eainfo", Namespace="", IsNullable=false)]
  public class eainfoBindType {
    
    private System.Collections.Generic.List<object> itemsField;

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("detailed", typeof(detailedBindType))]
    [System.Xml.Serialization.XmlElementAttribute("overview", typeof(overviewBindType))]
    public System.Collections.Generic.List<object> Items {
      get {
        return this.itemsField;
      }
      set {
        this.itemsField = value;
      }
    }
  }
}
