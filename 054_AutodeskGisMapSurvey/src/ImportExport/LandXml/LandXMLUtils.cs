/*
 * Reads and writes the generated LandXML classes by property name instead of by static type, and
 * loads, saves and validates LandXML files. LandXMLUtils looks up each property by name through
 * TypeDescriptor, so one caller can work with the class sets of several schema versions. Several
 * getters follow the XmlSerializer convention that a bool property named nameSpecified marks
 * whether name is present. SvLandXmlIo loads a file in two passes. GetLandXMLVersion reads it once
 * to find its namespace and version, and LoadLandXML then reads it again into the generated type
 * for that version. ValidateLandXML checks a file against embedded XSDs that are loaded once into
 * a static cache.
 */
using System;
using System.Xml.Serialization;
using System.ComponentModel;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using System.Xml;
using System.IO;
using System.Xml.Schema;
using System.Text;

namespace Autodesk.Gis.Map.Survey.ImportExport.LandXml {

    /// <summary>
    /// Static helpers only; the private constructor means it is never instantiated. Each lookup
    /// uses the PropertyDescriptorCollection name indexer, which matches names case-sensitively.
    /// </summary>
    internal sealed class LandXMLUtils
    {
        private LandXMLUtils() { }

        /// <summary>
        /// Returns the property's ToString text, or null when the property does not exist or its
        /// value is null.
        /// </summary>
        public static string GetValueAsString(string name, object obj)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor prop = props[name];
            if (prop != null)
            {
                object val = prop.GetValue(obj);
                if (val != null)
                    return val.ToString();
            }
            return null;
        }

        /// <summary>
        /// Works like GetValueAsString, except that an enum value whose text ends in "None" becomes
        /// null. An enum left at such a member then reads the same as a missing value.
        /// </summary>
        public static string GetValueAsStringHandleEnums(string name, object obj)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor prop = props[name];
            if (prop != null)
            {
                object val = prop.GetValue(obj);
                if (val != null)
                {
                    string strVal = val.ToString();
                    if (prop.PropertyType.IsEnum)
                    {
                        if (strVal.EndsWith("None"))
                            strVal = null;
                    }
                    return strVal;
                }
            }
            return null;
        }

        /// <summary>
        /// A non-enum property receives the string as it is, so it has to accept a string. An enum
        /// property gets its value from GetStringValueAsType, which gives the first field when no
        /// member name matches. The result only tells whether the property was found.
        /// </summary>
        public static bool SetValueAsString(string name, string value, object obj)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor prop = props[name];
            if (prop != null)
            {
                if (!prop.PropertyType.IsEnum)
                {
                    prop.SetValue(obj, value);
                }
                else
                {
                    prop.SetValue(obj, GetStringValueAsType(value, prop.PropertyType));
                }
            }
            return prop != null;
        }

        /// <summary>
        /// Assigns the value without conversion. Returns false and changes nothing when the object
        /// has no property of that name.
        /// </summary>
        public static bool SetPropertyValue(string name, object value, object obj)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor prop = props[name];
            if (prop != null)
            {
                prop.SetValue(obj, value);
            }
            return prop != null;
        }

        /// <summary>
        /// Returns false for a missing property, a null value or a value whose runtime type is not
        /// exactly bool, so false cannot be told apart from absent.
        /// </summary>
        public static bool GetValueAsBool(string name, object obj)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor prop = props[name];
            if (prop != null)
            {
                object val = prop.GetValue(obj);
                if (val != null)
                {
                    if (val.GetType() == typeof(bool))
                    {
                        return (bool)val;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// If a bool companion nameSpecified exists and is false, the value counts as absent and
        /// NaN is returned. NaN also comes back for a missing property, a null value or any value
        /// that is not exactly a double, such as an int. Example: a value of 12.5 with its
        /// Specified flag false gives NaN.
        /// </summary>
        public static double GetValueAsDouble(string name, object obj)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor sepcProp = props[name + "Specified"];
            PropertyDescriptor prop = props[name];
            bool bRet = true;
            // A companion that is not a bool is ignored, so bRet stays true and the value counts
            // as present.
            if (sepcProp != null)
            {
                object val = sepcProp.GetValue(obj);
                if (sepcProp != null && sepcProp.PropertyType == typeof(Boolean))
                    bRet = (bool)val;
            }
            if (bRet && prop != null)
            {
                object val = prop.GetValue(obj);
                if (val != null)
                {
                    if (val.GetType() == typeof(double))
                    {
                        return (double)val;
                    }
                }
            }
            return Double.NaN;
        }

        /// <summary>
        /// Int32 values come back directly and Int64 values are cast down to Int32. Any other type,
        /// null or a missing property gives 0, which looks the same as a stored zero.
        /// </summary>
        public static int GetValueAsInt(string name, object obj)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor prop = props[name];
            if (prop != null)
            {
                object val = prop.GetValue(obj);
                if (val != null)
                {
                    Type ValueType = val.GetType();
                    if (ValueType == typeof(Int32))
                    {
                        return (Int32)val;
                    }
                    else if (ValueType == typeof(Int64))
                    {
                        return (Int32)((Int64)val);
                    }
                }
            }
            return 0;
        }

        /// <summary>
        /// Returns the raw value, so a null result can mean either a missing property or a null
        /// value.
        /// </summary>
        public static object GetValueAsObject(string name, object obj)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor prop = props[name];
            if (prop == null)
            {
                return null;
            }
            else
            {
                return prop.GetValue(obj);
            }
        }

        /// <summary>
        /// Uses the same Specified rule as GetValueAsDouble, then parses the value's text with the
        /// invariant culture and treats it as local time. TryParse writes DateTime.MinValue on
        /// failure, so a value that is unspecified, missing, null or unparsable all give MinValue.
        /// </summary>
        public static DateTime GetValueAsDateTime(string name, object obj)
        {
            DateTime dt = DateTime.MinValue;
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor sepcProp = props[name + "Specified"];
            PropertyDescriptor prop = props[name];
            bool bRet = true;
            if (sepcProp != null)
            {
                object val = sepcProp.GetValue(obj);
                if (sepcProp != null && sepcProp.PropertyType == typeof(Boolean))
                    bRet = (bool)val;
            }
            if (bRet)
            {
                if (prop != null)
                {
                    object val = prop.GetValue(obj);
                    if (val != null)
                    {
                        DateTime.TryParse(val.ToString(), DateTimeFormatInfo.InvariantInfo, DateTimeStyles.AssumeLocal, out dt);
                    }
                }
            }
            return dt;
        }

        /// <summary>
        /// Joins the date part of one property with the time of day of another. When both already
        /// hold DateTime values, date D and time 14:30 give D at 14:30. Otherwise both texts are
        /// joined with a space and parsed with the invariant culture. If either property is
        /// missing, either value is null or parsing fails, the result is DateTime.Now.
        /// </summary>
        public static DateTime GetValueAsDateTime(string nameDate, string nameTime, object obj)
        {
            DateTime dt = DateTime.Now;
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor propDate = props[nameDate];
            PropertyDescriptor propTime = props[nameTime];

            if (propDate != null && propTime != null)
            {
                object valDate = propDate.GetValue(obj);
                object valTime = propTime.GetValue(obj);
                if (valDate is DateTime && valTime is DateTime)
                {
                    dt = ((DateTime)valDate).Date + ((DateTime)valTime).TimeOfDay;
                }
                else if (valDate != null && valTime != null)
                {
                    DateTime parsed;
                    if (DateTime.TryParse(valDate.ToString()+" "+valTime.ToString(), DateTimeFormatInfo.InvariantInfo, DateTimeStyles.AssumeLocal, out parsed))
                        dt = parsed;
                }
            }
            return dt;
        }

        /// <summary>
        /// Collects every non-null element of an array property whose full runtime type name ends
        /// with shortName. The match is on a suffix, so "Point" also matches a type named CgPoint.
        /// A missing property, or a value that is not an array of reference types, gives an empty
        /// array rather than null.
        /// </summary>
        public static object[] GetObjTypeFromCollection(string nameColl, string shortName, object obj)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor prop = props[nameColl];

            ArrayList lst = new ArrayList();
            if (prop != null)
            {
                object[] arr = prop.GetValue(obj) as object[];
                if (arr != null)
                {
                    foreach (object item in arr)
                    {
                        if (item != null)
                        {
                            if (item.GetType().ToString().EndsWith(shortName))
                            {
                                lst.Add(item);
                            }
                        }
                    }
                }
            }
            return lst.ToArray();
        }

        /// <summary>
        /// Array covariance lets any reference-type array pass the object[] cast. A value-type
        /// array, a non-array value or a missing property gives null.
        /// </summary>
        public static object[] GetValueAsCollection(string name, object obj)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor prop = props[name];
            return prop == null ? null : prop.GetValue(obj) as object[];
        }

        /// <summary>
        /// Same suffix test as GetObjTypeFromCollection, but returns the first matching element, or
        /// null when none matches.
        /// </summary>
        public static object GetTypeFromCollection(string nameColl, string shortName, object obj)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor prop = props[nameColl];
            if (prop != null)
            {
                object[] arr = prop.GetValue(obj) as object[];
                if (arr != null)
                {
                    foreach (object item in arr)
                    {
                        if (item != null)
                        {
                            if (item.GetType().ToString().EndsWith(shortName))
                            {
                                return item;
                            }
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the property value only when its runtime type name ends with shortName;
        /// otherwise it returns null.
        /// </summary>
        public static object GetTypeShortName(string name, string shortName, object obj)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor prop = props[name];
            if (prop != null)
            {
                object val = prop.GetValue(obj);
                if (val != null)
                {
                    if (val.GetType().ToString().EndsWith(shortName))
                    {
                        return val;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Finds the enum member whose text equals value by scanning the type's public fields.
        /// Fields with IsSpecialName, such as an enum's value__ field, are skipped. When value is
        /// null, empty or matches no member, the first non-special field is returned as a fallback.
        /// Example: an unknown name gives the first member that reflection lists. Null comes back
        /// only when the type has no such field.
        /// </summary>
        public static object GetStringValueAsType(string value, Type type)
        {
            FieldInfo[] fields = type.GetFields();
            if (value != null && value.Length > 0)
            {
                foreach (FieldInfo fi in fields)
                {
                    if (!fi.IsSpecialName)
                    {
                        object val = fi.GetValue(null);
                        if (val.ToString() == value)
                        {
                            return val;
                        }
                    }
                }
            }
            foreach (FieldInfo fi in fields)
            {
                if (!fi.IsSpecialName)
                {
                    return fi.GetValue(null);
                }
            }
            return null;
        }

        /// <summary>
        /// Same member lookup as GetStringValueAsType, but the text comes from the named property's
        /// value. A missing property or null value falls through to the first-field fallback.
        /// </summary>
        public static object GetValueAsType(string name, Type type, object obj)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor prop = props[name];
            FieldInfo[] fields = type.GetFields();
            if (prop != null)
            {
                object oVal = prop.GetValue(obj);
                if (oVal != null)
                {
                    string val = oVal.ToString();
                    foreach (FieldInfo fi in fields)
                    {
                        if (!fi.IsSpecialName)
                        {
                            object v = fi.GetValue(null);
                            if (v.ToString() == val)
                            {
                                return v;
                            }
                        }
                    }
                }
            }
            foreach (FieldInfo fi in fields)
            {
                if (!fi.IsSpecialName)
                {
                    return fi.GetValue(null);
                }
            }
            return null;
        }

        /// <summary>
        /// Adds the Specified rule to GetValueAsType. An unspecified value returns the first field,
        /// not null, so callers get a member of the type in every case where the type has one.
        /// </summary>
        public static object GetValueAsTypeWithCheck(string name, Type type, object obj)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor specfProp = props[name + "Specified"];
            PropertyDescriptor prop = props[name];
            bool bRet = true;
            if (specfProp != null)
            {
                object val = specfProp.GetValue(obj);
                if (specfProp != null && specfProp.PropertyType == typeof(Boolean))
                    bRet = (bool)val;
            }

            FieldInfo[] fields = type.GetFields();
            if (bRet)
            {
                if (prop != null)
                {
                    object oVal = prop.GetValue(obj);
                    if (oVal != null)
                    {
                        string val = oVal.ToString();
                        foreach (FieldInfo fi in fields)
                        {
                            if (!fi.IsSpecialName)
                            {
                                object v = fi.GetValue(null);
                                if (v.ToString() == val)
                                {
                                    return v;
                                }
                            }
                        }
                    }
                }
            }
            foreach (FieldInfo fi in fields)
            {
                if (!fi.IsSpecialName)
                {
                    return fi.GetValue(null);
                }
            }
            return null;
        }

        /// <summary>
        /// Identical in behavior to SetPropertyValue: it assigns the raw value and reports whether
        /// the property exists.
        /// </summary>
        public static bool SetValueAsObject(string name, object value, object obj)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj);
            PropertyDescriptor prop = props[name];
            if (prop != null)
            {
                prop.SetValue(obj, value);
            }
            return prop != null;
        }
    }

    /// <summary>
    /// Holds only static members and nested reader types that adjust the namespaces XmlSerializer
    /// sees while it reads LandXML files.
    /// </summary>
    internal abstract class SvLandXmlIo
    {
        /// <summary>
        /// Gathers every validation message into one exception chain. Each new message wraps the
        /// previous exception as its inner exception, so the outermost exception is the last
        /// message and the chain leads back to the first.
        /// </summary>
        class ValidationHolder
        {
            Exception mainException;
            public void ValidationCallBack(object sender, ValidationEventArgs e)
            {
                if (mainException == null)
                    mainException = new Exception(e.Message);
                else
                    mainException = new Exception(e.Message, mainException);
            }

            public Exception MainException
            {
                get { return this.mainException; }
            }
        }

        /// <summary>
        /// Filled on the first call to GetLandXMLSchema and kept for the process lifetime. Index 0
        /// is 1.0, index 1 is 1.1 and index 2 is 1.2, and the switch in GetLandXMLSchema depends on
        /// this order.
        /// </summary>
        private static List<System.Xml.Schema.XmlSchema> LandXMLSchemas = new List<XmlSchema>();

        private class XmlInfoLandXMLReader : System.Xml.XmlTextReader
        {
            public override string NamespaceURI
            {
                get { return base.NodeType == System.Xml.XmlNodeType.Attribute ? base.NamespaceURI : "http://www.landxml.org"; }
            }

            public XmlInfoLandXMLReader(Stream stm)
                : base(stm)
            {
                // With no resolver, the reader does not fetch external resources referenced by the
                // document.
                this.XmlResolver = null;
            }
        }

        /// <summary>
        /// Masks namespaces the same way as XmlInfoLandXMLReader, but keeps the first real element
        /// namespace it sees. GetLandXMLVersion reads SchemaURI once deserialization has finished.
        /// </summary>
        private class XmlVersionLandXMLReader : System.Xml.XmlTextReader
        {
            string schName;

            public string SchemaURI { get { return schName; } }

            public override string NamespaceURI
            {
                get
                {
                    // The value is captured only while schName is still empty. The first
                    // namespaced element the serializer asks about, normally the root, therefore
                    // decides the result.
                    if (base.NodeType == System.Xml.XmlNodeType.Element && base.NamespaceURI.Length > 0 && schName.Length == 0)
                        schName = base.NamespaceURI;
                    return base.NodeType == System.Xml.XmlNodeType.Attribute ? base.NamespaceURI : "http://www.landxml.org";
                }
            }

            public XmlVersionLandXMLReader(Stream stm)
                : base(stm)
            {
                schName = "";
                this.XmlResolver = null;
            }
        }

        /// <summary>
        /// Gives elements with no namespace the namespace passed in schName, so unqualified files
        /// still bind to the versioned generated types. Nodes with their own namespace keep it
        /// unchanged.
        /// </summary>
        private class XmlLandXMLReader : System.Xml.XmlTextReader
        {
            string schName;

            public override string NamespaceURI
            {
                get { return base.NodeType == System.Xml.XmlNodeType.Element && base.NamespaceURI.Length == 0 ? schName : base.NamespaceURI; }
            }

            public XmlLandXMLReader(Stream stm)
                : base(stm)
            {
                schName = "";
                this.ProhibitDtd = true;
            }

            public XmlLandXMLReader(Stream stm, string schName)
                : base(stm)
            {
                this.schName = schName;
                this.XmlResolver = null;
            }
        }

        /// <summary>
        /// Deserializes only the LandXML header into LandXMLInfo using the namespace-masking
        /// reader. A missing file raises a localized exception. The result is null if the
        /// deserialized root is not a LandXMLInfo. The reader and stream are closed in finally,
        /// whether or not an exception is thrown.
        /// </summary>
        public static LandXMLInfo GetLandXMLInfo(string filename)
        {
            LandXMLInfo landXML = null;
            System.IO.Stream stream = null;
            XmlInfoLandXMLReader xmlTxtRdr = null;

            try
            {
                XmlSerializer mySerializer = new XmlSerializer(typeof(LandXMLInfo));
                if (!File.Exists(filename))
                {
                    throw new Exception(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ExcFileNotFoundF") +
                        filename + Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ExcFileNotFoundS"));
                }
                stream = new FileStream(filename, FileMode.Open, FileAccess.Read);
                if (stream != null)
                {
                    xmlTxtRdr = new XmlInfoLandXMLReader(stream);
                    landXML = mySerializer.Deserialize(xmlTxtRdr) as LandXMLInfo;
                }
            }
            finally
            {
                if (xmlTxtRdr != null)
                    xmlTxtRdr.Close();
                if (stream != null)
                    stream.Close();
            }
            return landXML;
        }

        /// <summary>
        /// Keeps the previous file as a backup before writing, for example survey.xml becomes
        /// survey.bak, after any older .bak has been deleted. If deleting or renaming fails, a
        /// localized exception wrapping the cause is thrown before the target is opened, so the
        /// existing file stays as it was. The new file is then written as indented UTF-8.
        /// </summary>
        public static bool SerializeLandXML(object objToWrite, string filename)
        {
            string fileLand = null;
            string fileOld = null;
            Stream stream = null;
            XmlTextWriter textWriter = null;

            try
            {
                XmlSerializer mySerializer = new XmlSerializer(objToWrite.GetType());
                fileLand = filename;
                if (File.Exists(fileLand))
                {
                    fileOld = Path.ChangeExtension(fileLand, ".bak");
                    try
                    { File.Delete(fileOld); }
                    catch (Exception ex)
                    {
                        throw new Exception(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ExcFileNotDeletedF") +
                            filename + Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ExcFileNotDeletedS"), ex);
                    }
                    try
                    { File.Move(fileLand, fileOld); }
                    catch (Exception ex)
                    {
                        throw new Exception(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ExcFileNotRenamedF") +
                            fileLand + Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ExcFileNotRenamedS"), ex);
                    }
                }

                stream = new FileStream(fileLand, FileMode.Create);
                if (stream != null)
                {
                    // The parameterless UTF8Encoding constructor writes no byte-order mark.
                    textWriter = new XmlTextWriter(stream, new UTF8Encoding());
                    textWriter.Formatting = Formatting.Indented;
                    textWriter.Indentation = 4;
                    mySerializer.Serialize(textWriter, objToWrite);
                    textWriter.Close(); stream.Close();
                    // Clearing the references after closing stops the finally block from closing
                    // them a second time.
                    stream = null; textWriter = null;
                }
                else
                {
                    return false;
                }
            }
            finally
            {
                if (textWriter != null)
                    textWriter.Close();
                if (stream != null)
                    stream.Close();
            }
            return true;
        }

        /// <summary>
        /// Performs the first pass of a load. It deserializes into the generic LandXML type through
        /// XmlVersionLandXMLReader to get both the root namespace and the version attribute. The
        /// return value is that namespace, or an empty string when the version had to come from the
        /// attribute.
        /// </summary>
        public static string GetLandXMLVersion(string filename, ref LandXmlFormatType version)
        {
            string schName = "";
            version = LandXmlFormatType.None;
            System.IO.Stream stream = null;
            XmlVersionLandXMLReader xmlTxtRdr = null;
            try
            {
                XmlSerializer mySerializer = new XmlSerializer(typeof(LandXML));
                if (!File.Exists(filename))
                {
                    throw new Exception(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ExcFileNotFoundF") +
                        filename + Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ExcFileNotFoundS"));
                }
                stream = new FileStream(filename, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                if (stream != null)
                {
                    xmlTxtRdr = new XmlVersionLandXMLReader(stream);
                    LandXML landXML = mySerializer.Deserialize(xmlTxtRdr) as LandXML;
                    schName = xmlTxtRdr.SchemaURI;
                    string ver = landXML.version;
                    if (!schName.EndsWith(ver))
                    {
                        int idx = schName.LastIndexOf('-');
                        if (idx != -1)
                            ver = schName.Substring(idx + 1);
                    }
                    double sver = 0;
                    // If the text taken from the namespace is not a number, the namespace is
                    // dropped and the version attribute is parsed instead. A value that still
                    // cannot be parsed leaves sver at 0.
                    if (!double.TryParse(ver, NumberStyles.Number, NumberFormatInfo.InvariantInfo, out sver))
                    {
                        schName = "";
                        double.TryParse(landXML.version, NumberStyles.Number, NumberFormatInfo.InvariantInfo, out sver);
                    }
                    // The version number is multiplied by 100 and truncated, so 1.0 gives 100. A
                    // number with no matching enum member yields an unnamed value, which
                    // LoadLandXML rejects.
                    version = (LandXmlFormatType) ((int)(sver * 100.0));
                }
            }
            finally
            {
                if (xmlTxtRdr != null)
                    xmlTxtRdr.Close();
                if (stream != null)
                    stream.Close();
            }
            return schName;
        }

        /// <summary>
        /// Convenience overload for callers that do not need the detected version.
        /// </summary>
        public static object LoadLandXML(string filename)
        {
            LandXmlFormatType version = LandXmlFormatType.None;
            return LoadLandXML(filename, ref version);
        }

        /// <summary>
        /// Receives messages raised while the embedded XSDs are parsed and discards them.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
        private static void ValidationCallBack(object sender, System.Xml.Schema.ValidationEventArgs e)
        {
        }

        /// <summary>
        /// On the first call, reads the three embedded XSD resources in version order into the
        /// cache. Returns the schema for 1.0, 1.1 or 1.2, and null for any other version.
        /// </summary>
        private static System.Xml.Schema.XmlSchema GetLandXMLSchema(LandXmlFormatType version)
        {
            if (LandXMLSchemas.Count == 0)
            {
                System.Reflection.Assembly resAssembly = System.Reflection.Assembly.GetExecutingAssembly();
                System.Xml.Schema.ValidationEventHandler myval = new System.Xml.Schema.ValidationEventHandler(ValidationCallBack);

                using (System.IO.Stream st = resAssembly.GetManifestResourceStream("Autodesk.Gis.Map.Survey.ImportExport.LandXml.LandXML-1.0.xsd"))
                    LandXMLSchemas.Add(System.Xml.Schema.XmlSchema.Read(st, myval));
                using (System.IO.Stream st = resAssembly.GetManifestResourceStream("Autodesk.Gis.Map.Survey.ImportExport.LandXml.LandXML-1.1.xsd"))
                    LandXMLSchemas.Add(System.Xml.Schema.XmlSchema.Read(st, myval));
                using (System.IO.Stream st = resAssembly.GetManifestResourceStream("Autodesk.Gis.Map.Survey.ImportExport.LandXml.LandXML-1.2.xsd"))
                    LandXMLSchemas.Add(System.Xml.Schema.XmlSchema.Read(st, myval));
            }

            switch (version)
            {
                case LandXmlFormatType.LandXml100:
                    return LandXMLSchemas[0];//Read Landxml 1.0
                case LandXmlFormatType.LandXml110:
                    return LandXMLSchemas[1];//Read Landxml 1.1
                case LandXmlFormatType.LandXml120:
                    return LandXMLSchemas[2];//Read Landxml 1.2
                default:
                    return null;
            }
        }

        /// <summary>
        /// Reads the whole file through a schema-validating reader and lets every message collect
        /// in the holder. An unsupported version gives a null schema, which XmlSchemaSet.Add
        /// rejects before any reading starts.
        /// </summary>
        public static void ValidateLandXML(string filename, LandXmlFormatType version)
        {
            System.Xml.Schema.XmlSchemaSet sc = new XmlSchemaSet();
            sc.Add(GetLandXMLSchema(version));

            ValidationHolder myEventHolder = new ValidationHolder();
            Exception mainException = null;

            try
            {
                XmlReaderSettings settings = new XmlReaderSettings() 
                { 
                    CheckCharacters = true, CloseInput = true, IgnoreComments = true, IgnoreWhitespace = true, ValidationType = System.Xml.ValidationType.Schema, Schemas = sc
                };
                settings.ValidationEventHandler += new ValidationEventHandler(myEventHolder.ValidationCallBack);
                using (XmlReader validationReader = XmlReader.Create(filename, settings))
                {
                    if (validationReader != null)
                    {
                        while (validationReader.Read()) ;
                        validationReader.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                mainException = ex;
            }
            finally
            {
                // After reading, collected validation errors are thrown in preference to any other
                // exception that stopped the read, such as an I/O error or malformed XML. If
                // neither happened, the method returns normally.
                if (myEventHolder.MainException != null)
                    throw myEventHolder.MainException;
                else if (mainException != null)
                    throw mainException;
            }
        }

        /// <summary>
        /// Opens the file twice: once inside GetLandXMLVersion for detection, then again to
        /// deserialize into the generated class for the detected version. The detected version is
        /// passed back through the ref parameter.
        /// </summary>
        public static object LoadLandXML(string filename, ref LandXmlFormatType version)
        {
            object landXML = null;
            System.IO.Stream stream = null;
            XmlLandXMLReader xmlTxtRdr = null;

            try
            {
                if (!File.Exists(filename))
                {
                    throw new Exception(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ExcFileNotFoundF") +
                        filename + Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ExcFileNotFoundS"));
                }
                // Reset before detection, so if GetLandXMLVersion throws, the caller's version is
                // left as None.
                version = LandXmlFormatType.None;
                string schName = GetLandXMLVersion(filename, ref version);
                
                stream = new FileStream(filename, FileMode.Open, FileAccess.Read);
                if (stream != null)
                {
                    //seting the proper namespace and type for reading LandXML
                    Type landXmlType = typeof(object);
                    // When detection found no namespace, the standard namespace for that version
                    // is used, so unqualified elements still match the generated types. Any
                    // version other than 1.0, 1.1 or 1.2 raises a localized exception.
                    switch (version)
                    {
                        case LandXmlFormatType.LandXml100:
                            landXmlType = typeof(LandXML10.LandXML);
                            if (schName.Length == 0)
                                schName = "http://www.landxml.org/schema/LandXML-1.0";
                            break;
                        case LandXmlFormatType.LandXml110:
                            landXmlType = typeof(LandXML11.LandXML);
                            if (schName.Length == 0)
                                schName = "http://www.landxml.org/schema/LandXML-1.1";
                            break;
                        case LandXmlFormatType.LandXml120:
                            landXmlType = typeof(LandXML12.LandXML);
                            if (schName.Length == 0)
                                schName = "http://www.landxml.org/schema/LandXML-1.2";
                            break;
                        default:
                            throw new Exception(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ExcInvalidLandXmlVers"));
                    }

                    // This reader gives schName to elements that carry no namespace, which is how
                    // files without namespaces deserialize into the versioned classes.
                    xmlTxtRdr = new XmlLandXMLReader(stream, schName);
                    
                    XmlSerializer mySerializer = new XmlSerializer(landXmlType);
                    landXML = mySerializer.Deserialize(xmlTxtRdr);
                    xmlTxtRdr.Close();
                    stream.Close();
                }
            }
            finally
            {
                if (xmlTxtRdr != null)
                    xmlTxtRdr.Close();
                if (stream != null)
                    stream.Close();
            }

            // The result is typed as object because its class depends on the version: LandXML10,
            // LandXML11 or LandXML12.LandXML.
            return landXML;
        }
        
    }

}
