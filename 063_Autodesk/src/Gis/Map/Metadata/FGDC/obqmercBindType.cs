namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("obqmerc", Namespace="", IsNullable=false)]
  public class obqmercBindType {
    
    private double sfctrlinField;
    
    private object itemField;
    
    private double latprjoField;
    
    private double feastField;
    
    private double fnorthField;
    
    /// <remarks/>
    public double sfctrlin {
      get {
        return this.sfctrlinField;
      }
      set {
        this.sfctrlinField = value;
      }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("obqlazim", typeof(obqlazimBindType))]
    [System.Xml.Serialization.XmlElementAttribute("obqlpt", typeof(obqlptBindType))]
    public object Item {
      get {
        return this.itemField;
      }
      set {
        this.itemField = value;
      }
    }
    
    /// <remarks/>
    public double latprjo {
      get {
        return this.latprjoField;
      }
      set {
        this.latprjoField = value;
      }
    }
    
    /// <remarks/>
    public double feast {
      get {
        return this.feastField;
      }
      set {
        this.feastField = value;
      }
    }
    
    /// <remarks/>
    public double fnorth {
      get {
        return this.fnorthField;
      }
      set {
        this.fnorthField = value;
      }
    }
  }
}
