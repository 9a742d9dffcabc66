namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("metsi", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class metsiType {
        

        private string metscsField;

        private string metscField;

        private string metshdField;

        public string metscs {
            get {
                return this.metscsField;
            }
            set {
                this.metscsField = value;
            }
        }

        public string metsc {
            get {
                return this.metscField;
            }
            set {
                this.metscField = value;
            }
        }

        public string metshd {
            get {
                return this.metshdField;
            }
            set {
                this.metshdField = value;
            }
        }
    }
}
