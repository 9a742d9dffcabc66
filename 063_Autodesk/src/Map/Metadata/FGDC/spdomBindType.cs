namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;
    using System.Collections.Generic;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("spdom", Namespace="", IsNullable=false)]
    public class spdomBindType {

        private boundingBindType boundingField;

        private System.Collections.Generic.List<dsgpolyBindType> dsgpolyField;

        /// <remarks/>
        public boundingBindType bounding {
            get {
                return this.boundingField;
            }
            set {
                this.boundingField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("dsgpoly")]
        public System.Collections.Generic.List<dsgpolyBindType> dsgpoly {
            get {
                return this.dsgpolyField;
            }
            set {
                this.dsgpolyField = value;
            }
        }
    }
}
