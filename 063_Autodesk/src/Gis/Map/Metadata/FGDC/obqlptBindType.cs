namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("obqlpt", Namespace="", IsNullable=false)]
  public class obqlptBindType {
    
    private System.Collections.Generic.List<FGDCDouble> obqllatField;
    
    private System.Collections.Generic.List<FGDCDouble> obqllongField;
    
    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("obqllat")]
    public System.Collections.Generic.List<FGDCDouble> obqllat {
      get {
        return this.obqllatField;
      }
      set {
        this.obqllatField = value;
      }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("obqllong")]
    public System.Collections.Generic.List<FGDCDouble> obqllong {
      get {
        return this.obqllongField;
      }
      set {
        this.obqllongField = value;
      }
    }
  }
}
