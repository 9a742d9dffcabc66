namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("timeinfo", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class timeinfoType {
        

        private object itemField;

        [System.Xml.Serialization.XmlElementAttribute("sngdate", typeof(sngdateType))]
        [System.Xml.Serialization.XmlElementAttribute("rngdates", typeof(rngdatesType))]
        [System.Xml.Serialization.XmlElementAttribute("mdattim", typeof(mdattimType))]
        public object Item {
            get {
                return this.itemField;
            }
            set {
                this.itemField = value;
            }
        }
    }
}
