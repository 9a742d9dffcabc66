namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("coordrep", Namespace="", IsNullable=false)]
  public class coordrepBindType {
    
    private double absresField;
    
    private double ordresField;
    
    /// <remarks/>
    public double absres {
      get {
        return this.absresField;
      }
      set {
        this.absresField = value;
      }
    }
    
    /// <remarks/>
    public double ordres {
      get {
        return this.ordresField;
      }
      set {
        this.ordresField = value;
      }
    }
  }
}
