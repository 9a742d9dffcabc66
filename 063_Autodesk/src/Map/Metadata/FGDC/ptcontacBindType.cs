namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("ptcontac", Namespace="", IsNullable=false)]
    public class ptcontacBindType {

        private cntinfoBindType cntinfoField;

        /// <remarks/>
        public cntinfoBindType cntinfo {
            get {
                return this.cntinfoField;
            }
            set {
                this.cntinfoField = value;
            }
        }
    }
}
