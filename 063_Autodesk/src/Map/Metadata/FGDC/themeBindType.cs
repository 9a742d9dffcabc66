namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;
    using System.Collections.Generic;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("theme", Namespace="", IsNullable=false)]
    public class themeBindType {

        private string themektField;

        private System.Collections.Generic.List<FGDCString> themekeyField;

        /// <remarks/>
        public string themekt {
            get {
                return this.themektField;
            }
            set {
                this.themektField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("themekey")]
        public System.Collections.Generic.List<FGDCString> themekey {
            get {
                return this.themekeyField;
            }
            set {
                this.themekeyField = value;
            }
        }
    }
}
