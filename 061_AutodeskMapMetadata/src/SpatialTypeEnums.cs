namespace Autodesk.Map.Metadata
{
    [System.Serializable]
    [System.Xml.Serialization.XmlRoot("sdtstype", Namespace = "", IsNullable = false)]
    [System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42")]
    public enum sdtstypeType
    {
        Point,
        [System.Xml.Serialization.XmlEnum("Entity point")]
        Entitypoint,
        [System.Xml.Serialization.XmlEnum("Label point")]
        Labelpoint,
        [System.Xml.Serialization.XmlEnum("Area point")]
        Areapoint,
        [System.Xml.Serialization.XmlEnum("Node, planar graph")]
        Nodeplanargraph,
        [System.Xml.Serialization.XmlEnum("Node, network")]
        Nodenetwork,
        String,
        Link,
        [System.Xml.Serialization.XmlEnum("Complete chain")]
        Completechain,
        [System.Xml.Serialization.XmlEnum("Area chain")]
        Areachain,
        [System.Xml.Serialization.XmlEnum("Network chain, planar graph")]
        Networkchainplanargraph,
        [System.Xml.Serialization.XmlEnum("Network chain, nonplanar graph")]
        Networkchainnonplanargraph,
        [System.Xml.Serialization.XmlEnum("Circular arc, three point center")]
        Circulararcthreepointcenter,
        [System.Xml.Serialization.XmlEnum("Elliptical arc")]
        Ellipticalarc,
        [System.Xml.Serialization.XmlEnum("Uniform B-spline")]
        UniformBspline,
        [System.Xml.Serialization.XmlEnum("Piecewise Bezier")]
        PiecewiseBezier,
        [System.Xml.Serialization.XmlEnum("Ring with mixed composition")]
        Ringwithmixedcomposition,
        [System.Xml.Serialization.XmlEnum("Ring composed of strings")]
        Ringcomposedofstrings,
        [System.Xml.Serialization.XmlEnum("Ring composed of chains")]
        Ringcomposedofchains,
        [System.Xml.Serialization.XmlEnum("Ring composed of arcs")]
        Ringcomposedofarcs,
        [System.Xml.Serialization.XmlEnum("G-polygon")]
        Gpolygon,
        [System.Xml.Serialization.XmlEnum("GT-polygon composed of rings")]
        GTpolygoncomposedofrings,
        [System.Xml.Serialization.XmlEnum("GT-polygon composed of chains")]
        GTpolygoncomposedofchains,
        [System.Xml.Serialization.XmlEnum("Universe polygon composed of rings")]
        Universepolygoncomposedofrings,
        [System.Xml.Serialization.XmlEnum("Universe polygon composed of chains")]
        Universepolygoncomposedofchains,
        [System.Xml.Serialization.XmlEnum("Void polygon composed of rings")]
        Voidpolygoncomposedofrings,
        [System.Xml.Serialization.XmlEnum("Void polygon composed of chains")]
        Voidpolygoncomposedofchains,
    }

    [System.Serializable]
    [System.Xml.Serialization.XmlRoot("upszone", Namespace = "", IsNullable = false)]
    [System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42")]
    public enum upszoneType
    {
        A,
        B,
        Y,
        Z,
    }

    [System.Serializable]
    [System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42")]
    [System.Xml.Serialization.XmlRoot("vpftype", Namespace = "", IsNullable = false)]
    public enum vpftypeType
    {
        Node,
        Edge,
        Face,
        Text,
    }
}
