/// <remarks/>
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlRootAttribute("upszone", Namespace="", IsNullable=false)]
public enum upszoneBindType {
    
    /// <remarks/>
    A,
    
    /// <remarks/>
    B,
    
    /// <remarks/>
    Y,
    
    /// <remarks/>
    Z,
}
