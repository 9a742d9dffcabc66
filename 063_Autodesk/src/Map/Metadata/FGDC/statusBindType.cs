namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("status", Namespace="", IsNullable=false)]
    public class statusBindType {

        private progressBindType progressField;

        private string updateField;

        /// <remarks/>
        public progressBindType progress {
            get {
                return this.progressField;
            }
            set {
                this.progressField = value;
            }
        }

        /// <remarks/>
        public string update {
            get {
                return this.updateField;
            }
            set {
                this.updateField = value;
            }
        }
    }
}
