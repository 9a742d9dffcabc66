namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("citation", Namespace="", IsNullable=false)]
    public class citationBindType {

        private citeinfoBindType citeinfoField;

        /// <remarks/>
        public citeinfoBindType citeinfo {
            get {
                return this.citeinfoField;
            }
            set {
                this.citeinfoField = value;
            }
        }
    }
}
