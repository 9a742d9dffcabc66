/// <remarks/>
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlRootAttribute("vpftype", Namespace="", IsNullable=false)]
public enum vpftypeBindType {
    
    /// <remarks/>
    Node,
    
    /// <remarks/>
    Edge,
    
    /// <remarks/>
    Face,
    
    /// <remarks/>
    Text,
}
