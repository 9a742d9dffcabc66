namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("lworkcit", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class lworkcitType {
        private citeinfoType citeinfoField;

        public citeinfoType citeinfo {
            get {
                return this.citeinfoField;
            }
            set {
                this.citeinfoField = value;
            }
        }
    }
}
