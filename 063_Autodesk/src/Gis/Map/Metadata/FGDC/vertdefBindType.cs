namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("vertdef", Namespace="", IsNullable=false)]
  public class vertdefBindType {
    
    private altsysBindType altsysField;
    
    private depthsysBindType depthsysField;
    
    /// <remarks/>
    public altsysBindType altsys {
      get {
        return this.altsysField;
      }
      set {
        this.altsysField = value;
      }
    }
    
    /// <remarks/>
    public depthsysBindType depthsys {
      get {
        return this.depthsysField;
      }
      set {
        this.depthsysField = value;
      }
    }
  }
}
