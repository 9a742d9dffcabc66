namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("browse", Namespace="", IsNullable=false)]
    public class browseBindType {

        private string browsenField;

        private string browsedField;

        private string browsetField;

        /// <remarks/>
        public string browsen {
            get {
                return this.browsenField;
            }
            set {
                this.browsenField = value;
            }
        }

        /// <remarks/>
        public string browsed {
            get {
                return this.browsedField;
            }
            set {
                this.browsedField = value;
            }
        }

        /// <remarks/>
        public string browset {
            get {
                return this.browsetField;
            }
            set {
                this.browsetField = value;
            }
        }
    }
}
