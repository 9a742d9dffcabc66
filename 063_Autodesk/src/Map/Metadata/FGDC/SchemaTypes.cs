// FGDC content standard (FGDC-STD-001-1998) elements that the handler's dialogs read and write and no other file
// holds: XmlSerializer classes with only those elements, and the dialogs' list-bound forms of them.
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Autodesk.Map.Metadata.FGDC
{
    // Elements the generated classes name as member types and no code reads into.
    [XmlRoot("citeinfo", Namespace = "", IsNullable = false)] public class citeinfoBindType { }
    /// <summary>
    /// Having no members, each of these types serializes as just the empty element named in its
    /// XmlRoot.
    /// </summary>
    [XmlRoot("enttyp", Namespace = "", IsNullable = false)] public class enttypBindType { }
    [XmlRoot("attr", Namespace = "", IsNullable = false)] public class attrBindType { }
    [XmlRoot("overview", Namespace = "", IsNullable = false)] public class overviewBindType { }
    [XmlRoot("distinfo", Namespace = "", IsNullable = false)] public class distinfoBindType { }
    [XmlRoot("metainfo", Namespace = "", IsNullable = false)] public class metainfoBindType { }
    [XmlRoot("idinfo", Namespace = "", IsNullable = false)] public class idinfoType { }
    [XmlRoot("dataqual", Namespace = "", IsNullable = false)] public class dataqualType { }
    [XmlRoot("spref", Namespace = "", IsNullable = false)] public class sprefType { }
    [XmlRoot("eainfo", Namespace = "", IsNullable = false)] public class eainfoType { }
    /// <summary>
    /// distinfoBindType and distinfoType share the distinfo root name, so either type reads and
    /// writes the same element.
    /// </summary>
    [XmlRoot("distinfo", Namespace = "", IsNullable = false)] public class distinfoType { }

    /// <summary>Spatial data organization information (spdoinfo).</summary>
    [XmlRoot("spdoinfo", Namespace = "", IsNullable = false)]
    public class spdoinfoType
    {
        /// <summary>
        /// A null string leaves its element out of the written XML.
        /// </summary>
        public string indspref { get; set; }
        public directType direct { get; set; }
        /// <summary>
        /// The element name follows Item's runtime type, ptvctinf or rastinfo. Any other type makes
        /// the serializer throw InvalidOperationException.
        /// </summary>
        [XmlElement("ptvctinf", typeof(ptvctinfType))]
        [XmlElement("rastinfo", typeof(rastinfoType))]
        public object Item { get; set; }
    }

    /// <summary>Point and vector object information: SDTS terms or a VPF term.</summary>
    public class ptvctinfType
    {
        /// <summary>
        /// Items may mix sdtsterm and vpfterm entries. Each entry's type picks its element name,
        /// and array order is kept.
        /// </summary>
        [XmlElement("sdtsterm", typeof(sdtstermType))]
        [XmlElement("vpfterm", typeof(vpftermType))]
        public object[] Items { get; set; }
    }

    public class sdtstermType
    {
        public string sdtstype { get; set; }
        public string ptvctcnt { get; set; }
    }

    public class vpftermType
    {
        public string vpflevel { get; set; }
        /// <summary>
        /// Each vpfinfo entry is written directly under vpfterm with no wrapping element, and a
        /// null array writes none.
        /// </summary>
        [XmlElement("vpfinfo")]
        public vpfinfoType[] vpfinfo { get; set; }
    }

    public class vpfinfoType
    {
        public string vpftype { get; set; }
        public string ptvctcnt { get; set; }
    }

    /// <summary>Raster object information.</summary>
    public class rastinfoType
    {
        public string rasttype { get; set; }
        /// <summary>
        /// Counts are kept as strings, so the text is neither checked nor converted.
        /// </summary>
        public string rowcount { get; set; }
        public string colcount { get; set; }
        public string vrtcount { get; set; }
    }

    /// <summary>Attribute domain values: enumerated values, a range, a codeset or an unrepresentable domain.</summary>
    [XmlRoot("attrdomv", Namespace = "", IsNullable = false)]
    public class attrdomvType
    {
        /// <summary>
        /// A plain string in Items is written as a udom element holding that text.
        /// </summary>
        [XmlElement("edom", typeof(edomType))]
        [XmlElement("rdom", typeof(rdomType))]
        [XmlElement("codesetd", typeof(codesetdType))]
        [XmlElement("udom", typeof(string))]
        public object[] Items { get; set; }
    }

    public class edomType
    {
        public string edomv { get; set; }
        public string edomvd { get; set; }
        public string edomvds { get; set; }
    }

    public class rdomType
    {
        public string rdommin { get; set; }
        public string rdommax { get; set; }
        public string attrunit { get; set; }
        public string attrmres { get; set; }
        /// <summary>
        /// The serializer writes attrmres only while attrmresSpecified is true, and reading sets
        /// the flag when the element is present.
        /// </summary>
        [XmlIgnore]
        public bool attrmresSpecified { get; set; }
    }

    public class codesetdType
    {
        public string codesetn { get; set; }
        public string codesets { get; set; }
    }

    /// <summary>Standard order process: a non-digital form or digital forms, then fees, ordering instructions and turnaround.</summary>
    [XmlRoot("stdorder", Namespace = "", IsNullable = false)]
    public class stdorderType
    {
        /// <summary>
        /// A string entry becomes nondig and a digformType entry becomes digform. Members are
        /// written in declaration order, so fees, ordering and turnarnd follow the items.
        /// </summary>
        [XmlElement("nondig", typeof(string))]
        [XmlElement("digform", typeof(digformType))]
        public object[] Items { get; set; }
        public string fees { get; set; }
        public string ordering { get; set; }
        public string turnarnd { get; set; }
    }

    public class digformType
    {
        public digtinfoType digtinfo { get; set; }
        /// <summary>
        /// digtopt becomes a wrapper element whose onlinopt and offoptn children follow array
        /// order, each named by its entry's type.
        /// </summary>
        [XmlArrayItem("onlinopt", typeof(onlinoptType))]
        [XmlArrayItem("offoptn", typeof(offoptnType))]
        public object[] digtopt { get; set; }
    }

    /// <summary>A digital form as the standard order dialog's navigators edit it.</summary>
    public class digformBindType
    {
        /// <summary>
        /// The default is Date, the first member, until DigFormItemType is set.
        /// </summary>
        public enum CheckedItemType { Date, Number }

        /// <summary>
        /// A new digital form starts with one blank online option and one blank offline option,
        /// never with empty lists.
        /// </summary>
        public digformBindType()
        {
            onItems = new List<onlinoptBindType> { new onlinoptBindType() };
            offItems = new List<offoptnBindType> { new offoptnBindType() };
        }

        public CheckedItemType DigFormItemType { get; set; }
        public string formname { get; set; }
        public string formspec { get; set; }
        public string formcont { get; set; }
        public string filedec { get; set; }
        public string transize { get; set; }
        /// <summary>The format version (a date or a number, as DigFormItemType says).</summary>
        public string Item { get; set; }
        public List<onlinoptBindType> onItems { get; set; }
        public List<offoptnBindType> offItems { get; set; }
    }

    public class onlinoptBindType
    {
        /// <summary>
        /// A new online option starts with one blank computer entry.
        /// </summary>
        public onlinoptBindType() { computer = new List<computerBindType> { new computerBindType() }; }
        public List<computerBindType> computer { get; set; }
        public string accinstr { get; set; }
        public string oncomp { get; set; }
    }

    public class computerBindType
    {
        /// <summary>
        /// ComputerItemType defaults to network, the first member.
        /// </summary>
        public enum ComputerType { network, dialinst }

        public computerBindType()
        {
            // Each list starts with one blank FGDCString, so it holds one entry even before
            // anything is typed.
            networkr = new List<FGDCString> { new FGDCString(string.Empty) };
            dialfile = new List<FGDCString> { new FGDCString(string.Empty) };
            dialtel = new List<FGDCString> { new FGDCString(string.Empty) };
        }

        public ComputerType ComputerItemType { get; set; }
        public List<FGDCString> networkr { get; set; }
        public string lowbps { get; set; }
        public string highbps { get; set; }
        public string numdata { get; set; }
        public string numstop { get; set; }
        public string parity { get; set; }
        public string compress { get; set; }
        public List<FGDCString> dialfile { get; set; }
        public List<FGDCString> dialtel { get; set; }
    }

    public class offoptnBindType
    {
        public offoptnBindType()
        {
            // As with the computer lists, a new offline option starts with one blank recording
            // density and one blank format.
            recden = new List<FGDCString> { new FGDCString(string.Empty) };
            recfmt = new List<FGDCString> { new FGDCString(string.Empty) };
        }

        public string offmedia { get; set; }
        public List<FGDCString> recden { get; set; }
        public string recdenu { get; set; }
        public List<FGDCString> recfmt { get; set; }
        public string compat { get; set; }
    }
}
