namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("availabl", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class availablType {
        private timeinfoType timeinfoField;

        public timeinfoType timeinfo {
            get {
                return this.timeinfoField;
            }
            set {
                this.timeinfoField = value;
            }
        }
    }
}
