#pragma warning disable 1591

namespace Autodesk.Gis.Map.Survey.ImportExport.LandXML11 {
    using System.Xml.Serialization;


    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.landxml.org/schema/LandXML-1.1")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://www.landxml.org/schema/LandXML-1.1", IsNullable=false)]
    public class InstrumentDetails {
        
        private Corrections correctionsField;

        private string idField;

        private double edmAccuracyConstantField;

        private bool edmAccuracyConstantFieldSpecified;

        private double edmAccuracyppmField;

        private bool edmAccuracyppmFieldSpecified;

        private double edmVertOffsetField;

        private bool edmVertOffsetFieldSpecified;

        private double horizAnglePrecisionField;

        private bool horizAnglePrecisionFieldSpecified;

        private string manufacturerField;

        private string modelField;

        private string serialNumberField;

        private double zenithAnglePrecisionField;

        private bool zenithAnglePrecisionFieldSpecified;

        private double carrierWavelengthField;

        private bool carrierWavelengthFieldSpecified;

        private double refractiveIndexField;

        private bool refractiveIndexFieldSpecified;

        private double horizCollimationField;

        private bool horizCollimationFieldSpecified;

        private double vertCollimationField;

        private bool vertCollimationFieldSpecified;
        /// <remarks/>
        public Corrections Corrections {
            get {
                return this.correctionsField;
            }
            set {
                this.correctionsField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="ID")]
        public string id {
            get {
                return this.idField;
            }
            set {
                this.idField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public double edmAccuracyConstant {
            get {
                return this.edmAccuracyConstantField;
            }
            set {
                this.edmAccuracyConstantField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool edmAccuracyConstantSpecified {
            get {
                return this.edmAccuracyConstantFieldSpecified;
            }
            set {
                this.edmAccuracyConstantFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public double edmAccuracyppm {
            get {
                return this.edmAccuracyppmField;
            }
            set {
                this.edmAccuracyppmField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool edmAccuracyppmSpecified {
            get {
                return this.edmAccuracyppmFieldSpecified;
            }
            set {
                this.edmAccuracyppmFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public double edmVertOffset {
            get {
                return this.edmVertOffsetField;
            }
            set {
                this.edmVertOffsetField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool edmVertOffsetSpecified {
            get {
                return this.edmVertOffsetFieldSpecified;
            }
            set {
                this.edmVertOffsetFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public double horizAnglePrecision {
            get {
                return this.horizAnglePrecisionField;
            }
            set {
                this.horizAnglePrecisionField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool horizAnglePrecisionSpecified {
            get {
                return this.horizAnglePrecisionFieldSpecified;
            }
            set {
                this.horizAnglePrecisionFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string manufacturer {
            get {
                return this.manufacturerField;
            }
            set {
                this.manufacturerField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string model {
            get {
                return this.modelField;
            }
            set {
                this.modelField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string serialNumber {
            get {
                return this.serialNumberField;
            }
            set {
                this.serialNumberField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public double zenithAnglePrecision {
            get {
                return this.zenithAnglePrecisionField;
            }
            set {
                this.zenithAnglePrecisionField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool zenithAnglePrecisionSpecified {
            get {
                return this.zenithAnglePrecisionFieldSpecified;
            }
            set {
                this.zenithAnglePrecisionFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public double carrierWavelength {
            get {
                return this.carrierWavelengthField;
            }
            set {
                this.carrierWavelengthField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool carrierWavelengthSpecified {
            get {
                return this.carrierWavelengthFieldSpecified;
            }
            set {
                this.carrierWavelengthFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public double refractiveIndex {
            get {
                return this.refractiveIndexField;
            }
            set {
                this.refractiveIndexField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool refractiveIndexSpecified {
            get {
                return this.refractiveIndexFieldSpecified;
            }
            set {
                this.refractiveIndexFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public double horizCollimation {
            get {
                return this.horizCollimationField;
            }
            set {
                this.horizCollimationField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool horizCollimationSpecified {
            get {
                return this.horizCollimationFieldSpecified;
            }
            set {
                this.horizCollimationFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public double vertCollimation {
            get {
                return this.vertCollimationField;
            }
            set {
                this.vertCollimationField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool vertCollimationSpecified {
            get {
                return this.vertCollimationFieldSpecified;
            }
            set {
                this.vertCollimationFieldSpecified = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.landxml.org/schema/LandXML-1.1")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://www.landxml.org/schema/LandXML-1.1", IsNullable=false)]
    public class Corrections {
        
        private double refractionCoefficientField;

        private bool refractionCoefficientFieldSpecified;

        private bool applyRefractionCoefficientField;

        private bool applyRefractionCoefficientFieldSpecified;

        private double sphericityField;

        private bool sphericityFieldSpecified;

        private double prismEccentricityField;

        private bool prismEccentricityFieldSpecified;
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public double refractionCoefficient {
            get {
                return this.refractionCoefficientField;
            }
            set {
                this.refractionCoefficientField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool refractionCoefficientSpecified {
            get {
                return this.refractionCoefficientFieldSpecified;
            }
            set {
                this.refractionCoefficientFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool applyRefractionCoefficient {
            get {
                return this.applyRefractionCoefficientField;
            }
            set {
                this.applyRefractionCoefficientField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool applyRefractionCoefficientSpecified {
            get {
                return this.applyRefractionCoefficientFieldSpecified;
            }
            set {
                this.applyRefractionCoefficientFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public double sphericity {
            get {
                return this.sphericityField;
            }
            set {
                this.sphericityField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool sphericitySpecified {
            get {
                return this.sphericityFieldSpecified;
            }
            set {
                this.sphericityFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public double prismEccentricity {
            get {
                return this.prismEccentricityField;
            }
            set {
                this.prismEccentricityField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool prismEccentricitySpecified {
            get {
                return this.prismEccentricityFieldSpecified;
            }
            set {
                this.prismEccentricityFieldSpecified = value;
            }
        }
    }
}

namespace Autodesk.Gis.Map.Survey {
	// For a custom "strongly typed" collection
	public class SurveyProjectCollection : System.Collections.CollectionBase {
		public SurveyProjectCollection() {}
		public int Add(SurveyProject item) { return List.Add(item); }
		public void Insert(int index, SurveyProject item) { List.Insert(index, item); }
		public void Remove(SurveyProject item) { List.Remove(item); }
		public bool Contains(SurveyProject item) { return List.Contains(item); }
		public int IndexOf(SurveyProject item) { return List.IndexOf(item); }
		public void CopyTo(SurveyProject[] array, int index) { List.CopyTo(array, index); }
		public SurveyProject this[int index] {
			get { return (SurveyProject) List[index]; }
			set { List[index] = value; }
		}
	}
}
