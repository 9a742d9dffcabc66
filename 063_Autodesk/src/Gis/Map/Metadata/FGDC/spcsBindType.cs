namespace Autodesk.Map.Metadata.FGDC {

  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("spcs", Namespace="", IsNullable=false)]
  public class spcsBindType {
    
    private string spcszoneField;
    
    private object itemField;
    
    /// <remarks/>
    public string spcszone {
      get {
        return this.spcszoneField;
      }
      set {
        this.spcszoneField = value;
      }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("polycon", typeof(polyconBindType))]
    [System.Xml.Serialization.XmlElementAttribute("obqmerc", typeof(obqmercBindType))]
    [System.Xml.Serialization.XmlElementAttribute("transmer", typeof(transmerBindType))]
    [System.Xml.Serialization.XmlElementAttribute("lambertc", typeof(lambertcBindType))]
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
