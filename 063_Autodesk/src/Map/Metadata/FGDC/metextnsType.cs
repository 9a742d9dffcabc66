namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("metextns", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class metextnsType {
        

        private string[] onlinkField;

        private string metprofField;
        
        [System.Xml.Serialization.XmlElementAttribute("onlink", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string[] onlink {
            get {
                return this.onlinkField;
            }
            set {
                this.onlinkField = value;
            }
        }

        public string metprof {
            get {
                return this.metprofField;
            }
            set {
                this.metprofField = value;
            }
        }
    }
}
