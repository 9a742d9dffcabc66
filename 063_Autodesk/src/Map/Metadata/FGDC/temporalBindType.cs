namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;
    using System.Collections.Generic;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("temporal", Namespace="", IsNullable=false)]
    public class temporalBindType {

        private string tempktField;

        private System.Collections.Generic.List<FGDCString> tempkeyField;

        /// <remarks/>
        public string tempkt {
            get {
                return this.tempktField;
            }
            set {
                this.tempktField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("tempkey")]
        public System.Collections.Generic.List<FGDCString> tempkey {
            get {
                return this.tempkeyField;
            }
            set {
                this.tempkeyField = value;
            }
        }
    }
}
