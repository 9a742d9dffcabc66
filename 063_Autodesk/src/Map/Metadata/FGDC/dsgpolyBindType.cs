namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;
    using System.Collections.Generic;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("dsgpoly", Namespace="", IsNullable=false)]
    public class dsgpolyBindType {

        private dsgpolyoBindType dsgpolyoField;

        private System.Collections.Generic.List<dsgpolyxBindType> dsgpolyxField;

        /// <remarks/>
        public dsgpolyoBindType dsgpolyo {
            get {
                return this.dsgpolyoField;
            }
            set {
                this.dsgpolyoField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("dsgpolyx")]
        public System.Collections.Generic.List<dsgpolyxBindType> dsgpolyx {
            get {
                return this.dsgpolyxField;
            }
            set {
                this.dsgpolyxField = value;
            }
        }
    }
}
