namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("depthsys", Namespace="", IsNullable=false)]
  public class depthsysBindType {
    
    private string depthdnField;
    
    private System.Collections.Generic.List<FGDCDouble> depthresField;
    
    private string depthduField;
    
    private depthemBindType depthemField;
    
    /// <remarks/>
    public string depthdn {
      get {
        return this.depthdnField;
      }
      set {
        this.depthdnField = value;
      }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("depthres")]
    public System.Collections.Generic.List<FGDCDouble> depthres {
      get {
        return this.depthresField;
      }
      set {
        this.depthresField = value;
      }
    }
    
    /// <remarks/>
    public string depthdu {
      get {
        return this.depthduField;
      }
      set {
        this.depthduField = value;
      }
    }
    
    /// <remarks/>
    public depthemBindType depthem {
      get {
        return this.depthemField;
      }
      set {
        this.depthemField = value;
      }
    }
  }
}
