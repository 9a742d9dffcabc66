namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;
    using System.Collections.Generic;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("stratum", Namespace="", IsNullable=false)]
    public class stratumBindType {

        private string stratktField;

        private System.Collections.Generic.List<FGDCString> stratkeyField;

        /// <remarks/>
        public string stratkt {
            get {
                return this.stratktField;
            }
            set {
                this.stratktField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("stratkey")]
        public System.Collections.Generic.List<FGDCString> stratkey {
            get {
                return this.stratkeyField;
            }
            set {
                this.stratkeyField = value;
            }
        }
    }
}
