namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("distbrep", Namespace="", IsNullable=false)]
  public class distbrepBindType {
    
    private double distresField;
    
    private double bearresField;
    
    private bearunitBindType bearunitField;

    private bearrefdBindType bearrefdField;
    
    private bearrefmBindType bearrefmField;
    
    /// <remarks/>
    public double distres {
      get {
        return this.distresField;
      }
      set {
        this.distresField = value;
      }
    }
    
    /// <remarks/>
    public double bearres {
      get {
        return this.bearresField;
      }
      set {
        this.bearresField = value;
      }
    }
    
    /// <remarks/>
    public bearunitBindType bearunit {
      get {
        return this.bearunitField;
      }
      set {
        this.bearunitField = value;
      }
    }
    
    /// <remarks/>
    public bearrefdBindType bearrefd {
      get {
        return this.bearrefdField;
      }
      set {
        this.bearrefdField = value;
      }
    }
    
    /// <remarks/>
    public bearrefmBindType bearrefm {
      get {
        return this.bearrefmField;
      }
      set {
        this.bearrefmField = value;
      }
    }
  }
}
