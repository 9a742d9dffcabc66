namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("timeperd", Namespace="", IsNullable=false)]
    public class timeperdBindType {

        private timeinfoBindType timeinfoField;

        private string currentField;

        /// <remarks/>
        public timeinfoBindType timeinfo {
            get {
                return this.timeinfoField;
            }
            set {
                this.timeinfoField = value;
            }
        }

        /// <remarks/>
        public string current {
            get {
                return this.currentField;
            }
            set {
                this.currentField = value;
            }
        }
    }
}
