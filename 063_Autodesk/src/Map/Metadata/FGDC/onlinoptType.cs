namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("onlinopt", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class onlinoptType {
        

        private computerType[] computerField;

        private string accinstrField;

        private string oncompField;
        
        [System.Xml.Serialization.XmlElementAttribute("computer")]
        public computerType[] computer {
            get {
                return this.computerField;
            }
            set {
                this.computerField = value;
            }
        }

        public string accinstr {
            get {
                return this.accinstrField;
            }
            set {
                this.accinstrField = value;
            }
        }

        public string oncomp {
            get {
                return this.oncompField;
            }
            set {
                this.oncompField = value;
            }
        }
    }
}
