namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("serinfo", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class serinfoType {

        private string sernameField;

        private string issueField;
        
        public string sername {
            get {
                return this.sernameField;
            }
            set {
                this.sernameField = value;
            }
        }

        public string issue {
            get {
                return this.issueField;
            }
            set {
                this.issueField = value;
            }
        }
    }
}
