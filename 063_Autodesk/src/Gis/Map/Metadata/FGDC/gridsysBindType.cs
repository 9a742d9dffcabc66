namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("gridsys", Namespace="", IsNullable=false)]
  public class gridsysBindType {
    
    private gridsysnBindType gridsysnField;
    
    private object itemField;
    
    /// <remarks/>
    public gridsysnBindType gridsysn {
      get {
        return this.gridsysnField;
      }
      set {
        this.gridsysnField = value;
      }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("utm", typeof(utmBindType))]
    [System.Xml.Serialization.XmlElementAttribute("arcsys", typeof(arcsysBindType))]
    [System.Xml.Serialization.XmlElementAttribute("othergrd", typeof(string))]
    [System.Xml.Serialization.XmlElementAttribute("ups", typeof(upsBindType))]
    [System.Xml.Serialization.XmlElementAttribute("spcs", typeof(spcsBindType))]
    public object Item {
      get {
        return this.itemField;
      }
      set {
        this.itemField = value;
      }
    }
  }
}
