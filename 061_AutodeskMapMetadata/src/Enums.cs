namespace Autodesk.Map.Metadata {
    using System.Xml.Serialization;
    using Autodesk.Map.Metadata;

    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(IncludeInSchema=false)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    public enum ItemChoiceType {
        
        /// <remarks/>
        sfequat,
        /// <remarks>The scale factor at the equator under the name 060 gives it.</remarks>
        factor = sfequat,
        
        /// <remarks/>
        stdparll,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(IncludeInSchema=false)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    public enum ItemChoiceType1 {
        
        /// <remarks/>
        sfprjorg,
        /// <remarks>The scale factor at the projection origin under the name 060 gives it.</remarks>
        factor = sfprjorg,
        
        /// <remarks/>
        stdparll,
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(IncludeInSchema = false)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    public enum ItemsChoiceType {

        /// <remarks/>
        feast,

        /// <remarks/>
        fnorth,

        /// <remarks/>
        heightpt,

        /// <remarks/>
        landsat,

        /// <remarks/>
        latprjc,

        /// <remarks/>
        latprjo,

        /// <remarks/>
        longcm,

        /// <remarks/>
        longpc,

        /// <remarks/>
        obqlazim,

        /// <remarks/>
        obqlpt,

        /// <remarks/>
        otherprj,

        /// <remarks/>
        pathnum,

        /// <remarks/>
        sfctrlin,

        /// <remarks/>
        sfctrmer,

        /// <remarks/>
        sfequat,

        /// <remarks/>
        sfprjorg,

        /// <remarks/>
        stdparll,

        /// <remarks/>
        svlong,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlRootAttribute("rasttype", Namespace="", IsNullable=false)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    public enum rasttypeType {
        
        /// <remarks/>
        Point,
        
        /// <remarks/>
        Pixel,

        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Grid Cell")]
        GridCell,
        
        /// <remarks/>
        Voxel,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlRootAttribute("gridsysn", Namespace="", IsNullable=false)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    public enum gridsysnType {
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Universal Transverse Mercator")]
        UniversalTransverseMercator,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Universal Polar Stereographic")]
        UniversalPolarStereographic,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("State Plane Coordinate System 1927")]
        StatePlaneCoordinateSystem1927,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("State Plane Coordinate System 1983")]
        StatePlaneCoordinateSystem1983,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("ARC Coordinate System")]
        ARCCoordinateSystem,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("other grid system")]
        othergridsystem,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlRootAttribute("bearrefd", Namespace="", IsNullable=false)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    public enum bearrefdType {
        
        /// <remarks/>
        North,
        
        /// <remarks/>
        South,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlRootAttribute("bearrefm", Namespace="", IsNullable=false)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    public enum bearrefmType {
        
        /// <remarks/>
        Assumed,
        
        /// <remarks/>
        Grid,
        
        /// <remarks/>
        Magnetic,
        
        /// <remarks/>
        Astronomic,
        
        /// <remarks/>
        Geodetic,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlRootAttribute("geogunit", Namespace="", IsNullable=false)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    public enum geogunitType {
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Decimal degrees")]
        Decimaldegrees,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Decimal minutes")]
        Decimalminutes,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Decimal seconds")]
        Decimalseconds,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Degrees and decimal minutes")]
        Degreesanddecimalminutes,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Degrees, minutes, and decimal seconds")]
        Degreesminutesanddecimalseconds,
        
        /// <remarks/>
        Radians,
        
        /// <remarks/>
        Grads,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlRootAttribute("bearunit", Namespace="", IsNullable=false)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    public enum bearunitType {
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Decimal degrees")]
        Decimaldegrees,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Decimal minutes")]
        Decimalminutes,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Decimal seconds")]
        Decimalseconds,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Degrees and decimal minutes")]
        Degreesanddecimalminutes,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Degrees, minutes, and decimal seconds")]
        Degreesminutesanddecimalseconds,
        
        /// <remarks/>
        Radians,
        
        /// <remarks/>
        Grads,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlRootAttribute("plance", Namespace="", IsNullable=false)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    public enum planceType {
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("coordinate pair")]
        coordinatepair,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("distance and bearing")]
        distanceandbearing,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("row and column")]
        rowandcolumn,
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlRootAttribute("direct", Namespace="", IsNullable=false)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    public enum directType {
        
        /// <remarks/>
        Point,
        
        /// <remarks/>
        Vector,
        
        /// <remarks/>
        Raster,
    }

}
