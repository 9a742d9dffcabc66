// Autodesk.Map.Metadata (061): missing classes of the metadata service (the metadata configuration file, read and
// written with XmlSerializer), written from its callers in 058-063 and 123.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Autodesk.Map.Metadata
{
    /// <summary>Support\Metadata\MetadataConfiguration.xml: the standards, their profiles (handler assembly, schema, templates, stylesheets) and the options.</summary>
    [XmlRoot("MetadataConfiguration")]
    public class MetadataConfiguration
    {
        [XmlAttribute] public string Version;
        [XmlAttribute] public string CurrentStandard;
        public bool AutoUpdate;
        public bool AutoGenerate;
        public int LatitudePrecision;
        public int LongitudePrecision;
        [XmlElement("MetadataStandard")] public List<MetadataStandard> MetadataStandard = new List<MetadataStandard>();
    }

    public class MetadataStandard
    {
        [XmlAttribute] public string Name;
        [XmlElement("MetadataProfile")] public List<MetadataProfile> MetadataProfile = new List<MetadataProfile>();
    }

    public class QualifiedName
    {
        [XmlAttribute] public string Name;
        [XmlAttribute] public string Namespace;
    }

    public class MetadataProfile
    {
        [XmlAttribute] public string Name;
        [XmlAttribute] public string DisplayName;
        [XmlAttribute] public bool IsDefault;
        public string Description;
        public string AssemblyPath;
        public string InitialType;
        public string ConfigFile;
        public string SchemaFile;
        public QualifiedName RootQualifiedName;
        public MetadataStylesheetSet MetadataStylesheetSet = new MetadataStylesheetSet();
        public MetadataTemplateSet MetadataTemplateSet = new MetadataTemplateSet();
    }

    /// <summary>A named file (template or stylesheet).</summary>
    public class MetadataTemplate
    {
        [XmlAttribute] public string Name;
        [XmlAttribute] public string Path;

        /// <summary>The name, as the editor's template list shows it.</summary>
        public override string ToString() { return Name; }
    }

    public class MetadataStylesheet
    {
        [XmlAttribute] public string Name;
        [XmlAttribute] public string Path;

        /// <summary>The name, as the viewer's stylesheet list shows it.</summary>
        public override string ToString() { return Name; }
    }

    public class MetadataTemplateSet
    {
        /// <summary>Name of the template new metadata is made from, when IsUsed.</summary>
        [XmlAttribute] public string Current;
        [XmlAttribute] public bool IsUsed;
        [XmlElement("MetadataTemplate")] public List<MetadataTemplate> MetadataTemplate = new List<MetadataTemplate>();

        public MetadataTemplate GetByName(string name)
        {
            if (MetadataTemplate != null)
                foreach (MetadataTemplate t in MetadataTemplate)
                    if (t.Name == name) return t;
            return null;
        }

        public bool Exists(string name) { return GetByName(name) != null; }

        /// <summary>Adds the template; with overwrite, one of the same name is replaced, else it stays and the new one is not added.</summary>
        public void Add(MetadataTemplate template, bool overwrite)
        {
            if (MetadataTemplate == null) MetadataTemplate = new List<MetadataTemplate>();
            int i = MetadataTemplate.FindIndex(t => t.Name == template.Name);
            if (i < 0) MetadataTemplate.Add(template);
            else if (overwrite) MetadataTemplate[i] = template;
        }
    }

    public class MetadataStylesheetSet
    {
        [XmlAttribute] public string Current;
        [XmlElement("MetadataStylesheet")] public List<MetadataStylesheet> MetadataStylesheet = new List<MetadataStylesheet>();

        /// <summary>Adds the stylesheet; with overwrite, one of the same name is replaced, else it stays and the new one is not added.</summary>
        public void Add(MetadataStylesheet stylesheet, bool overwrite)
        {
            if (MetadataStylesheet == null) MetadataStylesheet = new List<MetadataStylesheet>();
            int i = MetadataStylesheet.FindIndex(t => t.Name == stylesheet.Name);
            if (i < 0) MetadataStylesheet.Add(stylesheet);
            else if (overwrite) MetadataStylesheet[i] = stylesheet;
        }
    }
}
