namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("offoptn", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class offoptnType {
        

        private string offmediaField;

        private reccapType reccapField;

        private string[] recfmtField;

        private string compatField;

        public string offmedia {
            get {
                return this.offmediaField;
            }
            set {
                this.offmediaField = value;
            }
        }

        public reccapType reccap {
            get {
                return this.reccapField;
            }
            set {
                this.reccapField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("recfmt")]
        public string[] recfmt {
            get {
                return this.recfmtField;
            }
            set {
                this.recfmtField = value;
            }
        }

        public string compat {
            get {
                return this.compatField;
            }
            set {
                this.compatField = value;
            }
        }
    }
}
