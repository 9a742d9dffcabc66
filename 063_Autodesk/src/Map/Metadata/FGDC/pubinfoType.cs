namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("pubinfo", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class pubinfoType {
        

        private string pubplaceField;

        private string publishField;
        
        public string pubplace {
            get {
                return this.pubplaceField;
            }
            set {
                this.pubplaceField = value;
            }
        }

        public string publish {
            get {
                return this.publishField;
            }
            set {
                this.publishField = value;
            }
        }
    }
}
