namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("secinfo", Namespace="", IsNullable=false)]
    public class secinfoBindType {

        private string secsysField;

        private string secclassField;

        private string sechandlField;

        /// <remarks/>
        public string secsys {
            get {
                return this.secsysField;
            }
            set {
                this.secsysField = value;
            }
        }

        /// <remarks/>
        public string secclass {
            get {
                return this.secclassField;
            }
            set {
                this.secclassField = value;
            }
        }

        /// <remarks/>
        public string sechandl {
            get {
                return this.sechandlField;
            }
            set {
                this.sechandlField = value;
            }
        }
    }
}
