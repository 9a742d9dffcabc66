namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;
    using System.Collections.Generic;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("dsgpolyo", Namespace="", IsNullable=false)]
    public class dsgpolyoBindType {

        private System.Collections.Generic.List<grngpoinBindType> grngpoinField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("grngpoin", typeof(grngpoinBindType))]
        public System.Collections.Generic.List<grngpoinBindType> grngpoin {
            get {
                return this.grngpoinField;
            }
            set {
                this.grngpoinField = value;
            }
        }

        private System.Collections.Generic.List<string> gringField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("gring", typeof(string))]
        public System.Collections.Generic.List<string> gring {
            get {
                return this.gringField;
            }
            set {
                this.gringField = value;
            }
        }
    }
}
