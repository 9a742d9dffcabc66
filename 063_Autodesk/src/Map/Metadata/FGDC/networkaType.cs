namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("networka", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class networkaType {
        

        private string[] networkrField;
        
        [System.Xml.Serialization.XmlElementAttribute("networkr")]
        public string[] networkr {
            get {
                return this.networkrField;
            }
            set {
                this.networkrField = value;
            }
        }
    }
}
