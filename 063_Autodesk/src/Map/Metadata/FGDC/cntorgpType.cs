namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("cntorgp", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class cntorgpType {
        

        private string cntorgField;

        private string cntperField;
                
        public string cntorg {
            get {
                return this.cntorgField;
            }
            set {
                this.cntorgField = value;
            }
        }

        public string cntper {
            get {
                return this.cntperField;
            }
            set {
                this.cntperField = value;
            }
        }
    }
}
