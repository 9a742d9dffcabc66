namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("mdattim", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class mdattimType {
        

        private sngdateType[] sngdateField;
        
        [System.Xml.Serialization.XmlElementAttribute("sngdate")]
        public sngdateType[] sngdate {
            get {
                return this.sngdateField;
            }
            set {
                this.sngdateField = value;
            }
        }
    }
}
