// FGDC content standard (FGDC-STD-001-1998) elements that the catalog fills from files, data stores and coordinate
// systems (060, Autodesk.Map.Catalog.Resource) and no other file holds: XmlSerializer classes with only
// the elements those parts write.
using System.Xml.Serialization;

namespace Autodesk.Map.Metadata
{
    /// <summary>
    /// XmlRoot names the element only when the class is serialized on its own. Nested in another
    /// class, the element takes the property's name. An empty Namespace writes it unqualified.
    /// </summary>
    [XmlRoot("spdoinfo", Namespace = "", IsNullable = false)]
    public class spdoinfoType
    {
        /// <summary>
        /// A null string property is left out when written; properties are written in the order
        /// they are declared.
        /// </summary>
        public string direct { get; set; }
        /// <summary>
        /// Item is typed object so it can stay null, which omits ptvctinf. Only a ptvctinfType
        /// value can be written here.
        /// </summary>
        [XmlElement("ptvctinf", typeof(ptvctinfType))]
        public object Item { get; set; }
    }

    [XmlRoot("ptvctinf", Namespace = "", IsNullable = false)]
    public class ptvctinfType
    {
        /// <summary>
        /// XmlElement on an array writes each item as its own sdtsterm element directly inside
        /// ptvctinf, with no wrapping element. On read, repeated sdtsterm elements fill the array.
        /// </summary>
        [XmlElement("sdtsterm", typeof(sdtstermType))]
        public object[] Items { get; set; }
    }

    [XmlRoot("sdtsterm", Namespace = "", IsNullable = false)]
    public class sdtstermType
    {
        public string sdtstype { get; set; }
        /// <summary>
        /// A string, so the count is written exactly as the caller formatted it.
        /// </summary>
        public string ptvctcnt { get; set; }
    }

    [XmlRoot("eainfo", Namespace = "", IsNullable = false)]
    public class eainfoType
    {
        /// <summary>
        /// The same flattening applies: each array entry becomes one detailed element.
        /// </summary>
        [XmlElement("detailed", typeof(detailedType))]
        public object[] Items { get; set; }
    }

    [XmlRoot("detailed", Namespace = "", IsNullable = false)]
    public class detailedType
    {
        /// <summary>
        /// enttyp is written before the attr elements, following declaration order.
        /// </summary>
        public enttypType enttyp { get; set; }
        /// <summary>
        /// Each attribute becomes one attr element; a null array writes none.
        /// </summary>
        [XmlElement("attr")]
        public attrType[] attr { get; set; }
    }

    [XmlRoot("enttyp", Namespace = "", IsNullable = false)]
    public class enttypType
    {
        public string enttypl { get; set; }
        public string enttypd { get; set; }
        public string enttypds { get; set; }
    }

    [XmlRoot("attr", Namespace = "", IsNullable = false)]
    public class attrType
    {
        /// <summary>
        /// attrlabl, attrdef and attrdefs are written in this order, and each is omitted when null.
        /// </summary>
        public string attrlabl { get; set; }
        public string attrdef { get; set; }
        public string attrdefs { get; set; }
    }

    [XmlRoot("horizsys", Namespace = "", IsNullable = false)]
    public class horizsysType
    {
        /// <summary>
        /// The entries may mix both kinds, and each entry's runtime type picks its element name: a
        /// geographType writes geograph, a planarType writes planar. Entries keep array order and
        /// all come before geodetic.
        /// </summary>
        [XmlElement("geograph", typeof(geographType))]
        [XmlElement("planar", typeof(planarType))]
        public object[] Items { get; set; }
        public geodeticType geodetic { get; set; }
    }

    [XmlRoot("geograph", Namespace = "", IsNullable = false)]
    public class geographType
    {
        /// <summary>
        /// Doubles are value types, so they are always written, even as 0; one missing on read
        /// stays 0, and absent and 0 can't be told apart.
        /// </summary>
        public double latres { get; set; }
        public double longres { get; set; }
        public string geogunit { get; set; }
    }

    [XmlRoot("planar", Namespace = "", IsNullable = false)]
    public class planarType
    {
        /// <summary>
        /// A single choice: mapprojType writes mapproj, gridsysType writes gridsys, and null writes
        /// neither; planci follows it.
        /// </summary>
        [XmlElement("mapproj", typeof(mapprojType))]
        [XmlElement("gridsys", typeof(gridsysType))]
        public object Item { get; set; }
        public planciType planci { get; set; }
    }

    [XmlRoot("planci", Namespace = "", IsNullable = false)]
    public class planciType
    {
        public string plandu { get; set; }
    }

    [XmlRoot("geodetic", Namespace = "", IsNullable = false)]
    public class geodeticType
    {
        public string horizdn { get; set; }
        public string ellips { get; set; }
        public double semiaxis { get; set; }
        /// <summary>
        /// Written like the other doubles, so an unset value appears as 0.
        /// </summary>
        public double denflat { get; set; }
    }

    [XmlRoot("mapproj", Namespace = "", IsNullable = false)]
    public class mapprojType
    {
        /// <summary>
        /// The name is written before the projection element it describes.
        /// </summary>
        public string mapprojn { get; set; }
        /// <summary>
        /// One projection per mapproj, chosen by the runtime type of Item among these twenty types.
        /// For example, a lambertcType value is written as lambertc.
        /// </summary>
        [XmlElement("albers", typeof(albersType))]
        [XmlElement("azimequi", typeof(azimequiType))]
        [XmlElement("equicon", typeof(equiconType))]
        [XmlElement("equirect", typeof(equirectType))]
        [XmlElement("gnomonic", typeof(gnomonicType))]
        [XmlElement("lambertc", typeof(lambertcType))]
        [XmlElement("lamberta", typeof(lambertaType))]
        [XmlElement("mercator", typeof(mercatorType))]
        [XmlElement("modsak", typeof(modsakType))]
        [XmlElement("miller", typeof(millerType))]
        [XmlElement("obqmerc", typeof(obqmercType))]
        [XmlElement("orthogr", typeof(orthogrType))]
        [XmlElement("polarst", typeof(polarstType))]
        [XmlElement("polycon", typeof(polyconType))]
        [XmlElement("robinson", typeof(robinsonType))]
        [XmlElement("sinusoid", typeof(sinusoidType))]
        [XmlElement("spaceobq", typeof(spaceobqType))]
        [XmlElement("stereo", typeof(stereoType))]
        [XmlElement("transmer", typeof(transmerType))]
        [XmlElement("vdgrin", typeof(vdgrinType))]
        public object Item { get; set; }
    }

    [XmlRoot("gridsys", Namespace = "", IsNullable = false)]
    public class gridsysType
    {
        public string gridsysn { get; set; }
        /// <summary>
        /// Only a utmType value can be written here.
        /// </summary>
        [XmlElement("utm", typeof(utmType))]
        public object Item { get; set; }
    }

    [XmlRoot("utm", Namespace = "", IsNullable = false)]
    public class utmType
    {
        public string utmzone { get; set; }
        /// <summary>
        /// Nested under utm, this writes a transmer element by the property's name, using the same
        /// class as mapproj's transmer choice.
        /// </summary>
        public transmerType transmer { get; set; }
    }

    [XmlRoot("albers", Namespace = "", IsNullable = false)]
    public class albersType
    {
        /// <summary>
        /// Flattened: two values write two stdparll elements in a row, one value writes one.
        /// </summary>
        [XmlElement("stdparll")]
        public double[] stdparll { get; set; }
        public double longcm { get; set; }
        public double latprjo { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("azimequi", Namespace = "", IsNullable = false)]
    public class azimequiType
    {
        public double longcm { get; set; }
        public double latprjo { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("equicon", Namespace = "", IsNullable = false)]
    public class equiconType
    {
        [XmlElement("stdparll")]
        public double[] stdparll { get; set; }
        public double longcm { get; set; }
        public double latprjo { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("equirect", Namespace = "", IsNullable = false)]
    public class equirectType
    {
        /// <summary>
        /// Unlike albers, equicon and lambertc, this is a single double, always written exactly
        /// once.
        /// </summary>
        public double stdparll { get; set; }
        public double longcm { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("gnomonic", Namespace = "", IsNullable = false)]
    public class gnomonicType
    {
        public double longpc { get; set; }
        public double latprjc { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("lambertc", Namespace = "", IsNullable = false)]
    public class lambertcType
    {
        [XmlElement("stdparll")]
        public double[] stdparll { get; set; }
        public double longcm { get; set; }
        public double latprjo { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("lamberta", Namespace = "", IsNullable = false)]
    public class lambertaType
    {
        public double longpc { get; set; }
        public double latprjc { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("mercator", Namespace = "", IsNullable = false)]
    public class mercatorType
    {
        /// <summary>
        /// Both alternatives are double, so the value's type can't pick the element.
        /// XmlChoiceIdentifier makes the serializer take the name from ItemElementName, which must
        /// be set together with Item. On read, the serializer fills ItemElementName from the
        /// element it found.
        /// </summary>
        [XmlElement("sfequat", typeof(double))]
        [XmlElement("stdparll", typeof(double))]
        [XmlChoiceIdentifier("ItemElementName")]
        public object Item { get; set; }
        /// <summary>
        /// XmlIgnore keeps the selector from being written as an element of its own.
        /// </summary>
        [XmlIgnore]
        public ItemChoiceType ItemElementName { get; set; }
        public double longcm { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("modsak", Namespace = "", IsNullable = false)]
    public class modsakType
    {
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("miller", Namespace = "", IsNullable = false)]
    public class millerType
    {
        public double longcm { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("obqmerc", Namespace = "", IsNullable = false)]
    public class obqmercType
    {
        /// <summary>
        /// Only a double can be written here, as sfctrlin; null omits it.
        /// </summary>
        [XmlElement("sfctrlin", typeof(double))]
        public object Item { get; set; }
        public double latprjo { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("orthogr", Namespace = "", IsNullable = false)]
    public class orthogrType
    {
        public double longpc { get; set; }
        public double latprjc { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("polarst", Namespace = "", IsNullable = false)]
    public class polarstType
    {
        public double svlong { get; set; }
        /// <summary>
        /// Chosen the same way as in mercator, but through the ItemChoiceType1 selector, after
        /// svlong and before the false coordinates.
        /// </summary>
        [XmlElement("sfprjorg", typeof(double))]
        [XmlElement("stdparll", typeof(double))]
        [XmlChoiceIdentifier("ItemElementName")]
        public object Item { get; set; }
        [XmlIgnore]
        public ItemChoiceType1 ItemElementName { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("polycon", Namespace = "", IsNullable = false)]
    public class polyconType
    {
        public double longcm { get; set; }
        public double latprjo { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("robinson", Namespace = "", IsNullable = false)]
    public class robinsonType
    {
        public double longpc { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("sinusoid", Namespace = "", IsNullable = false)]
    public class sinusoidType
    {
        public double longcm { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("spaceobq", Namespace = "", IsNullable = false)]
    public class spaceobqType
    {
        /// <summary>
        /// Both are strings, so they are written as given and omitted when null.
        /// </summary>
        public string landsat { get; set; }
        public string pathnum { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("stereo", Namespace = "", IsNullable = false)]
    public class stereoType
    {
        public double longpc { get; set; }
        public double latprjc { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("transmer", Namespace = "", IsNullable = false)]
    public class transmerType
    {
        /// <summary>
        /// sfctrmer comes first, in declaration order, whether transmer sits under mapproj or under
        /// utm.
        /// </summary>
        public double sfctrmer { get; set; }
        public double longcm { get; set; }
        public double latprjo { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }

    [XmlRoot("vdgrin", Namespace = "", IsNullable = false)]
    public class vdgrinType
    {
        public double longcm { get; set; }
        public double feast { get; set; }
        public double fnorth { get; set; }
    }
}
