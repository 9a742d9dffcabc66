namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("bounding", Namespace="", IsNullable=false)]
    public class boundingBindType {

        private double westbcField;

        private double eastbcField;

        private double northbcField;

        private double southbcField;

        /// <remarks/>
        public double westbc {
            get {
                return this.westbcField;
            }
            set {
                this.westbcField = value;
            }
        }

        /// <remarks/>
        public double eastbc {
            get {
                return this.eastbcField;
            }
            set {
                this.eastbcField = value;
            }
        }

        /// <remarks/>
        public double northbc {
            get {
                return this.northbcField;
            }
            set {
                this.northbcField = value;
            }
        }

        /// <remarks/>
        public double southbc {
            get {
                return this.southbcField;
            }
            set {
                this.southbcField = value;
            }
        }
    }
}
