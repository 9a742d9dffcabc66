namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;
    using System.Collections.Generic;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("idinfo", Namespace="", IsNullable=false)]
    public class idinfoBindType {

        private citationBindType citationField;

        private descriptBindType descriptField;

        private timeperdBindType timeperdField;

        private statusBindType statusField;

        private spdomBindType spdomField;

        private keywordsBindType keywordsField;

        private string accconstField;

        private string useconstField;

        private ptcontacBindType ptcontacField;

        private System.Collections.Generic.List<browseBindType> browseField;

        private string datacredField;

        private secinfoBindType secinfoField;

        private string nativeField;

        private System.Collections.Generic.List<crossrefBindType> crossrefField;

        /// <remarks/>
        public citationBindType citation {
            get {
                return this.citationField;
            }
            set {
                this.citationField = value;
            }
        }

        /// <remarks/>
        public descriptBindType descript {
            get {
                return this.descriptField;
            }
            set {
                this.descriptField = value;
            }
        }

        /// <remarks/>
        public timeperdBindType timeperd {
            get {
                return this.timeperdField;
            }
            set {
                this.timeperdField = value;
            }
        }

        /// <remarks/>
        public statusBindType status {
            get {
                return this.statusField;
            }
            set {
                this.statusField = value;
            }
        }

        /// <remarks/>
        public spdomBindType spdom {
            get {
                return this.spdomField;
            }
            set {
                this.spdomField = value;
            }
        }

        /// <remarks/>
        public keywordsBindType keywords {
            get {
                return this.keywordsField;
            }
            set {
                this.keywordsField = value;
            }
        }

        /// <remarks/>
        public string accconst {
            get {
                return this.accconstField;
            }
            set {
                this.accconstField = value;
            }
        }

        /// <remarks/>
        public string useconst {
            get {
                return this.useconstField;
            }
            set {
                this.useconstField = value;
            }
        }

        /// <remarks/>
        public ptcontacBindType ptcontac {
            get {
                return this.ptcontacField;
            }
            set {
                this.ptcontacField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("browse")]
        public System.Collections.Generic.List<browseBindType> browse {
            get {
                return this.browseField;
            }
            set {
                this.browseField = value;
            }
        }

        /// <remarks/>
        public string datacred {
            get {
                return this.datacredField;
            }
            set {
                this.datacredField = value;
            }
        }

        /// <remarks/>
        public secinfoBindType secinfo {
            get {
                return this.secinfoField;
            }
            set {
                this.secinfoField = value;
            }
        }

        /// <remarks/>
        public string native {
            get {
                return this.nativeField;
            }
            set {
                this.nativeField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("crossref")]
        public System.Collections.Generic.List<crossrefBindType> crossref {
            get {
                return this.crossrefField;
            }
            set {
                this.crossrefField = value;
            }
        }
    }
}
