namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("grngpoin", Namespace="", IsNullable=false)]
    public class grngpoinBindType {

        private double gringlatField;

        private double gringlonField;

        /// <remarks/>
        public double gringlat {
            get {
                return this.gringlatField;
            }
            set {
                this.gringlatField = value;
            }
        }

        /// <remarks/>
        public double gringlon {
            get {
                return this.gringlonField;
            }
            set {
                this.gringlonField = value;
            }
        }
    }
}
