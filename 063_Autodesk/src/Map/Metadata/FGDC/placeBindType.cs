namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;
    using System.Collections.Generic;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("place", Namespace="", IsNullable=false)]
    public class placeBindType {

        private string placektField;

        private System.Collections.Generic.List<FGDCString> placekeyField;

        /// <remarks/>
        public string placekt {
            get {
                return this.placektField;
            }
            set {
                this.placektField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("placekey")]
        public System.Collections.Generic.List<FGDCString> placekey {
            get {
                return this.placekeyField;
            }
            set {
                this.placekeyField = value;
            }
        }
    }
}
