/// <remarks/>
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlRootAttribute("sdtstype", Namespace="", IsNullable=false)]
public enum sdtstypeBindType {
    
    /// <remarks/>
    Point,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Entity point")]
    Entitypoint,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Label point")]
    Labelpoint,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Area point")]
    Areapoint,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Node, planar graph")]
    Nodeplanargraph,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Node, network")]
    Nodenetwork,
    
    /// <remarks/>
    String,
    
    /// <remarks/>
    Link,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Complete chain")]
    Completechain,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Area chain")]
    Areachain,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Network chain, planar graph")]
    Networkchainplanargraph,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Network chain, nonplanar graph")]
    Networkchainnonplanargraph,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Circular arc, three point center")]
    Circulararcthreepointcenter,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Elliptical arc")]
    Ellipticalarc,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Uniform B-spline")]
    UniformBspline,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Piecewise Bezier")]
    PiecewiseBezier,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Ring with mixed composition")]
    Ringwithmixedcomposition,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Ring composed of strings")]
    Ringcomposedofstrings,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Ring composed of chains")]
    Ringcomposedofchains,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Ring composed of arcs")]
    Ringcomposedofarcs,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("G-polygon")]
    Gpolygon,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("GT-polygon composed of rings")]
    GTpolygoncomposedofrings,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("GT-polygon composed of chains")]
    GTpolygoncomposedofchains,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Universe polygon composed of rings")]
    Universepolygoncomposedofrings,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Universe polygon composed of chains")]
    Universepolygoncomposedofchains,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Void polygon composed of rings")]
    Voidpolygoncomposedofrings,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Void polygon composed of chains")]
    Voidpolygoncomposedofchains,
}
