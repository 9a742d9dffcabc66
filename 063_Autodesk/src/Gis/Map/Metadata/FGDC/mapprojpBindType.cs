namespace Autodesk.Map.Metadata.FGDC {
  
  /// <remarks/>
  [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
  [System.SerializableAttribute()]
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  [System.ComponentModel.DesignerCategoryAttribute("code")]
  [System.Xml.Serialization.XmlRootAttribute("mapprojp", Namespace="", IsNullable=false)]
  public class mapprojpBindType {
    
    private System.Collections.Generic.List<object> itemsField;
    
    private System.Collections.Generic.List<ItemsChoiceBindType> itemsElementNameField;
    
    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("sfctrmer", typeof(double))]
    [System.Xml.Serialization.XmlElementAttribute("landsat", typeof(string), DataType="positiveInteger")]
    [System.Xml.Serialization.XmlElementAttribute("latprjc", typeof(double))]
    [System.Xml.Serialization.XmlElementAttribute("latprjo", typeof(double))]
    [System.Xml.Serialization.XmlElementAttribute("longcm", typeof(double))]
    [System.Xml.Serialization.XmlElementAttribute("obqlazim", typeof(obqlazimBindType))]
    [System.Xml.Serialization.XmlElementAttribute("longpc", typeof(double))]
    [System.Xml.Serialization.XmlElementAttribute("sfprjorg", typeof(double))]
    [System.Xml.Serialization.XmlElementAttribute("stdparll", typeof(double))]
    [System.Xml.Serialization.XmlElementAttribute("svlong", typeof(double))]
    [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")]
    [System.Xml.Serialization.XmlElementAttribute("feast", typeof(double))]
    [System.Xml.Serialization.XmlElementAttribute("fnorth", typeof(double))]
    [System.Xml.Serialization.XmlElementAttribute("heightpt", typeof(double))]
    [System.Xml.Serialization.XmlElementAttribute("sfequat", typeof(double))]
    [System.Xml.Serialization.XmlElementAttribute("obqlpt", typeof(obqlptBindType))]
    [System.Xml.Serialization.XmlElementAttribute("otherprj", typeof(string))]
    [System.Xml.Serialization.XmlElementAttribute("pathnum", typeof(string), DataType="positiveInteger")]
    [System.Xml.Serialization.XmlElementAttribute("sfctrlin", typeof(double))]
    public System.Collections.Generic.List<object> Items {
      get {
        return this.itemsField;
      }
      set {
        this.itemsField = value;
      }
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("ItemsElementName")]
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public System.Collections.Generic.List<ItemsChoiceBindType> ItemsElementName {
      get {
        return this.itemsElementNameField;
      }
      set {
        this.itemsElementNameField = value;
      }
    }
  }
}
