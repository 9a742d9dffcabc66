namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("reccap", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class reccapType {
        
        private string[] recdenField;

        private string recdenuField;

        [System.Xml.Serialization.XmlElementAttribute("recden")]
        public string[] recden {
            get {
                return this.recdenField;
            }
            set {
                this.recdenField = value;
            }
        }

        public string recdenu {
            get {
                return this.recdenuField;
            }
            set {
                this.recdenuField = value;
            }
        }
    }
}
