namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("obqlazim", Namespace="", IsNullable=false)]
  public class obqlazimBindType {
    
    private double azimanglField;
    
    private double azimptlField;
    
    /// <remarks/>
    public double azimangl {
      get {
        return this.azimanglField;
      }
      set {
        this.azimanglField = value;
      }
    }
    
    /// <remarks/>
    public double azimptl {
      get {
        return this.azimptlField;
      }
      set {
        this.azimptlField = value;
      }
    }
  }
}
