namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("planci", Namespace="", IsNullable=false)]
  public class planciBindType {
    
    private string planceField;
    
    private System.Collections.Generic.List<System.Collections.Generic.List<string>> param;
    
    private string planduField;

    /// <remarks/>
    public planciBindType()
    {
        this.planceField = string.Empty;
        this.param = new System.Collections.Generic.List<System.Collections.Generic.List<string>>();
        this.planduField = string.Empty;
    }
    
    /// <remarks/>
    public string plance {
      get {
        return this.planceField;
      }
      set {
        this.planceField = value;
      }
    }
    
    /// <remarks/>
    public System.Collections.Generic.List<System.Collections.Generic.List<string>> Param {
      get {
        return this.param;
      }
      set {
        this.param = value;
      }
    }
    
    /// <remarks/>
    public string plandu {
      get {
        return this.planduField;
      }
      set {
        this.planduField = value;
      }
    }
  }
}
