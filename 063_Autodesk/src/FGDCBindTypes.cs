#pragma warning disable 1591

using System.Xml.Serialization;

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(IncludeInSchema=false)]
public enum ItemChoiceBindType {
    
    sfequat,
    
    stdparll,
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(IncludeInSchema=false)]
public enum ItemChoiceBindType1 {
    
    sfprjorg,
    
    stdparll,
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(IncludeInSchema=false)]
public enum ItemChoiceBindType2 {
    
    formverd,
    
    formvern,
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(IncludeInSchema=false)]
public enum ItemsChoiceBindType {
    
    feast,
    
    fnorth,
    
    heightpt,
    
    landsat,
    
    latprjc,
    
    latprjo,
    
    longcm,
    
    longpc,
    
    obqlazim,
    
    obqlpt,
    
    otherprj,
    
    pathnum,
    
    sfctrlin,
    
    sfctrmer,
    
    sfequat,
    
    sfprjorg,
    
    stdparll,
    
    svlong,
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlRootAttribute("altenc", Namespace="", IsNullable=false)]
public enum altencBindType {
    
    [System.Xml.Serialization.XmlEnumAttribute("Explicit elevation coordinate included with horizontal coordinates")]
    Explicitelevationcoordinateincludedwithhorizontalcoordinates,
    
    [System.Xml.Serialization.XmlEnumAttribute("Implicit coordinate")]
    Implicitcoordinate,
    
    [System.Xml.Serialization.XmlEnumAttribute("Attribute values")]
    Attributevalues,
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlRootAttribute("bearrefd", Namespace="", IsNullable=false)]
public enum bearrefdBindType {
    
    North,
    
    South,
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlRootAttribute("bearrefm", Namespace="", IsNullable=false)]
public enum bearrefmBindType {
    
    Assumed,
    
    Grid,
    
    Magnetic,
    
    Astronomic,
    
    Geodetic,
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlRootAttribute("bearunit", Namespace="", IsNullable=false)]
public enum bearunitBindType {
    
    [System.Xml.Serialization.XmlEnumAttribute("Decimal degrees")]
    Decimaldegrees,
    
    [System.Xml.Serialization.XmlEnumAttribute("Decimal minutes")]
    Decimalminutes,
    
    [System.Xml.Serialization.XmlEnumAttribute("Decimal seconds")]
    Decimalseconds,
    
    [System.Xml.Serialization.XmlEnumAttribute("Degrees and decimal minutes")]
    Degreesanddecimalminutes,
    
    [System.Xml.Serialization.XmlEnumAttribute("Degrees, minutes, and decimal seconds")]
    Degreesminutesanddecimalseconds,
    
    Radians,
    
    Grads,
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlRootAttribute("depthem", Namespace="", IsNullable=false)]
public enum depthemBindType {
    
    [System.Xml.Serialization.XmlEnumAttribute("Explicit depth coordinate included with horizontal coordinates")]
    Explicitdepthcoordinateincludedwithhorizontalcoordinates,
    
    [System.Xml.Serialization.XmlEnumAttribute("Implicit coordinate")]
    Implicitcoordinate,
    
    [System.Xml.Serialization.XmlEnumAttribute("Attribute values")]
    Attributevalues,
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlRootAttribute("direct", Namespace="", IsNullable=false)]
public enum directBindType {
    
    Point,
    
    Vector,
    
    Raster,
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlRootAttribute("geogunit", Namespace="", IsNullable=false)]
public enum geogunitBindType {
    
    [System.Xml.Serialization.XmlEnumAttribute("Decimal degrees")]
    Decimaldegrees,
    
    [System.Xml.Serialization.XmlEnumAttribute("Decimal minutes")]
    Decimalminutes,
    
    [System.Xml.Serialization.XmlEnumAttribute("Decimal seconds")]
    Decimalseconds,
    
    [System.Xml.Serialization.XmlEnumAttribute("Degrees and decimal minutes")]
    Degreesanddecimalminutes,
    
    [System.Xml.Serialization.XmlEnumAttribute("Degrees, minutes, and decimal seconds")]
    Degreesminutesanddecimalseconds,
    
    Radians,
    
    Grads,
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlRootAttribute("gridsysn", Namespace="", IsNullable=false)]
public enum gridsysnBindType {
    
    [System.Xml.Serialization.XmlEnumAttribute("Universal Transverse Mercator")]
    UniversalTransverseMercator,
    
    [System.Xml.Serialization.XmlEnumAttribute("Universal Polar Stereographic")]
    UniversalPolarStereographic,
    
    [System.Xml.Serialization.XmlEnumAttribute("State Plane Coordinate System 1927")]
    StatePlaneCoordinateSystem1927,
    
    [System.Xml.Serialization.XmlEnumAttribute("State Plane Coordinate System 1983")]
    StatePlaneCoordinateSystem1983,
    
    [System.Xml.Serialization.XmlEnumAttribute("ARC Coordinate System")]
    ARCCoordinateSystem,
    
    [System.Xml.Serialization.XmlEnumAttribute("other grid system")]
    othergridsystem,
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlRootAttribute("mettc", Namespace="", IsNullable=false)]
public enum mettcBindType {
    
    [System.Xml.Serialization.XmlEnumAttribute("local time")]
    localtime,
    
    [System.Xml.Serialization.XmlEnumAttribute("local time with time differential factor")]
    localtimewithtimedifferentialfactor,
    
    [System.Xml.Serialization.XmlEnumAttribute("universal time")]
    universaltime,
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlRootAttribute("parity", Namespace="", IsNullable=false)]
public enum parityBindType {
    
    None,
    
    Odd,
    
    Even,
    
    Mark,
    
    Space,
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlRootAttribute("plance", Namespace="", IsNullable=false)]
public enum planceBindType {
    
    [System.Xml.Serialization.XmlEnumAttribute("coordinate pair")]
    coordinatepair,
    
    [System.Xml.Serialization.XmlEnumAttribute("distance and bearing")]
    distanceandbearing,
    
    [System.Xml.Serialization.XmlEnumAttribute("row and column")]
    rowandcolumn,
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlRootAttribute("progress", Namespace="", IsNullable=false)]
public enum progressBindType {
    
    Complete,
    
    [System.Xml.Serialization.XmlEnumAttribute("In work")]
    Inwork,
    
    Planned,
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlRootAttribute("rasttype", Namespace="", IsNullable=false)]
public enum rasttypeBindType {
    
    Point,
    
    Pixel,
    
    [System.Xml.Serialization.XmlEnumAttribute("Grid Cell")]
    GridCell,
    
    Voxel,
}

#pragma warning restore 1591
