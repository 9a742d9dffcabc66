namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("sngdate", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class sngdateType {
        

        private string caldateField;

        private string timeField;
        
        public string caldate {
            get {
                return this.caldateField;
            }
            set {
                this.caldateField = value;
            }
        }

        public string time {
            get {
                return this.timeField;
            }
            set {
                this.timeField = value;
            }
        }
    }
}
