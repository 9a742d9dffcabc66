namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("cntperp", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class cntperpType {
        private string cntperField;

        private string cntorgField;

        public string cntper {
            get {
                return this.cntperField;
            }
            set {
                this.cntperField = value;
            }
        }

        public string cntorg {
            get {
                return this.cntorgField;
            }
            set {
                this.cntorgField = value;
            }
        }
    }
}
