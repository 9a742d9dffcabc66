using System;
using System.Xml.Serialization;
using System.ComponentModel.Design;

namespace Autodesk.Gis.Map.Survey.ImportExport.LandXml {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.landxml.org")]
    [System.Xml.Serialization.XmlRootAttribute("Project", Namespace="http://www.landxml.org", IsNullable=true)]
    public class ProjectInfo {
        
        private string nameField;
        
        private string descField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string desc {
            get {
                return this.descField;
            }
            set {
                this.descField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, Namespace = "http://www.landxml.org")]
    [System.Xml.Serialization.XmlRootAttribute("CoordinateSystem", Namespace = "http://www.landxml.org", IsNullable = true)]
    public class CoordinateSystemInfo {
        
        private string descField;

        private string nameField;        
        
        private string epsgCodeField;

        private string ogcWktCodeField;

        private string geographicCoordinateSystemNameField;

        private string projectedCoordinateSystemNameField;

        private string horizontalCoordinateSystemNameField;

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string desc {
            get {
                return this.descField;
            }
            set {
                this.descField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string name 
        {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string epsgCode
        {
            get
            {
                return this.epsgCodeField;
            }
            set
            {
                this.epsgCodeField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string ogcWktCode
        {
            get
            {
                return this.ogcWktCodeField;
            }
            set
            {
                this.ogcWktCodeField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string geographicCoordinateSystemName
        {
            get
            {
                return this.geographicCoordinateSystemNameField;
            }
            set
            {
                this.geographicCoordinateSystemNameField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string projectedCoordinateSystemName
        {
            get
            {
                return this.projectedCoordinateSystemNameField;
            }
            set
            {
                this.projectedCoordinateSystemNameField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string horizontalCoordinateSystemName
        {
            get
            {
                return this.horizontalCoordinateSystemNameField;
            }
            set
            {
                this.horizontalCoordinateSystemNameField = value;
            }
        }

    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, Namespace = "http://www.landxml.org")]
    [System.Xml.Serialization.XmlRootAttribute("Units", Namespace = "http://www.landxml.org", IsNullable = true)]
    public class UnitsInfo {
        
        private object itemField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Metric", typeof(MetricInfo))]
        [System.Xml.Serialization.XmlElementAttribute("Imperial", typeof(ImperialInfo))]
        public object Item {
            get {
                return this.itemField;
            }
            set {
                this.itemField = value;
            }
        }
    }

    /// <remarks/>
    public class BaseUnitsInfo {

        private string linearUnitField;

        private bool isMetric;

        private string angularUnitField = "radians";

        private string elevationUnitField = "meter";

        /// <remarks/>
        public BaseUnitsInfo(bool isMetric)
        {
            this.isMetric = isMetric;
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public bool IsMetric {
            get {
                return this.isMetric;
            }
            set {
                this.isMetric = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string linearUnit {
            get {
                return this.linearUnitField;
            }
            set {
                this.linearUnitField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        [System.ComponentModel.DefaultValue("radians")]
        public string angularUnit {
            get {
                return this.angularUnitField;
            }
            set {
                this.angularUnitField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        [System.ComponentModel.DefaultValue("meter")]
        public string elevationUnit {
            get {
                return this.elevationUnitField;
            }
            set {
                this.elevationUnitField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, Namespace = "http://www.landxml.org")]
    [System.Xml.Serialization.XmlRootAttribute("Imperial", Namespace = "http://www.landxml.org", IsNullable = true)]
    public class ImperialInfo : BaseUnitsInfo
    {
        public ImperialInfo() : base(false) { }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, Namespace = "http://www.landxml.org")]
    [System.Xml.Serialization.XmlRootAttribute("Metric", Namespace = "http://www.landxml.org", IsNullable = true)]
    public class MetricInfo : BaseUnitsInfo
    {
        public MetricInfo() : base(true) { }
    }

    [System.AttributeUsage(System.AttributeTargets.All)]
    internal class GlobalizedDescriptionAttribute : System.ComponentModel.DescriptionAttribute
    {
        public GlobalizedDescriptionAttribute()
            : base(string.Empty)
        {
        }


        public GlobalizedDescriptionAttribute(string descResId) 
        {
            string locDescriptionName = Resources.LocalizedStrings.GetString(descResId);
            if (string.IsNullOrEmpty(locDescriptionName))
            {
                locDescriptionName = descResId;
            }
            DescriptionValue = locDescriptionName;
        }
    }

    /// <remarks/>
    internal class LandXmlInfoDisplay
    {
        [System.ComponentModel.CategoryAttribute("LandXML")]
        [GlobalizedDescription("ProjectNameInfoPanel")]
        public string ProjectName
        {
            get
            {
                if (this.infoLandXml.Project == null)
                    return "";

                return this.infoLandXml.Project.name;
            }
        }

        [System.ComponentModel.CategoryAttribute("LandXML")]
        [GlobalizedDescription("ProjectDescInfoPanel")]
        public string ProjectDescription
        {
            get
            {
                if (this.infoLandXml.Project == null)
                    return "";

                return this.infoLandXml.Project.desc;
            }
        }

        [System.ComponentModel.CategoryAttribute("LandXML")]
        [GlobalizedDescription("ProjectDateInfoPanel")]
        public string Date
        {
            get
            {
                return this.infoLandXml.date;
            }
        }

        [System.ComponentModel.CategoryAttribute("LandXML")]
        [GlobalizedDescription("ProjectTimeInfoPanel")]
        public string Time
        {
            get
            {
                return this.infoLandXml.time;
            }
        }



        public LandXmlInfoDisplay(LandXMLInfo infoLandXml)
        {
            this.infoLandXml = infoLandXml;
        }

        LandXMLInfo infoLandXml = null;
    }

}
