namespace Autodesk.Map.Metadata.FGDC {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(IncludeInSchema=false)]
    public enum ItemChoiceType {
        /// <remarks/>
        sfequat,
        
        /// <remarks/>
        stdparll,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(IncludeInSchema=false)]
    public enum ItemChoiceType1 {
        /// <remarks/>
        sfprjorg,
        
        /// <remarks/>
        stdparll,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(IncludeInSchema=false)]
    public enum ItemChoiceType2 {
        /// <remarks/>
        formverd,
        
        /// <remarks/>
        formvern,
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(IncludeInSchema=false)]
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
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("direct", Namespace="", IsNullable=false)]
    public enum directType {
        
        /// <remarks/>
        Point,
        
        /// <remarks/>
        Vector,
        
        /// <remarks/>
        Raster,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("altenc", Namespace="", IsNullable=false)]
    public enum altencType {
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Explicit elevation coordinate included with horizontal coordinates")]
        Explicitelevationcoordinateincludedwithhorizontalcoordinates,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Implicit coordinate")]
        Implicitcoordinate,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Attribute values")]
        Attributevalues,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("depthem", Namespace="", IsNullable=false)]
    public enum depthemType {
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Explicit depth coordinate included with horizontal coordinates")]
        Explicitdepthcoordinateincludedwithhorizontalcoordinates,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Implicit coordinate")]
        Implicitcoordinate,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Attribute values")]
        Attributevalues,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("bearrefd", Namespace="", IsNullable=false)]
    public enum bearrefdType {
        
        /// <remarks/>
        North,
        
        /// <remarks/>
        South,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("bearrefm", Namespace="", IsNullable=false)]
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
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("bearunit", Namespace="", IsNullable=false)]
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
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("geogunit", Namespace="", IsNullable=false)]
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
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("gridsysn", Namespace="", IsNullable=false)]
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
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("mettc", Namespace="", IsNullable=false)]
    public enum mettcType {
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("local time")]
        localtime,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("local time with time differential factor")]
        localtimewithtimedifferentialfactor,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("universal time")]
        universaltime,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("parity", Namespace="", IsNullable=false)]
    public enum parityType {
        
        /// <remarks/>
        None,
        
        /// <remarks/>
        Odd,
        
        /// <remarks/>
        Even,
        
        /// <remarks/>
        Mark,
        
        /// <remarks/>
        Space,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("plance", Namespace="", IsNullable=false)]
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
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("progress", Namespace="", IsNullable=false)]
    public enum progressType {
        
        /// <remarks/>
        Complete,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("In work")]
        Inwork,
        
        /// <remarks/>
        Planned,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("rasttype", Namespace="", IsNullable=false)]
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
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("sdtstype", Namespace="", IsNullable=false)]
    public enum sdtstypeType {
        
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

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("upszone", Namespace="", IsNullable=false)]
    public enum upszoneType {
        
        /// <remarks/>
        A,
        
        /// <remarks/>
        B,
        
        /// <remarks/>
        Y,
        
        /// <remarks/>
        Z,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("vpftype", Namespace="", IsNullable=false)]
    public enum vpftypeType {
        
        /// <remarks/>
        Node,
        
        /// <remarks/>
        Edge,
        
        /// <remarks/>
        Face,
        
        /// <remarks/>
        Text,
    }
}
