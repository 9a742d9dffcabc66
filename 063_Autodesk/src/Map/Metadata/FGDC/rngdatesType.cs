namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("rngdates", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class rngdatesType {
        

        private string begdateField;

        private string begtimeField;

        private string enddateField;

        private string endtimeField;
        
        public string begdate {
            get {
                return this.begdateField;
            }
            set {
                this.begdateField = value;
            }
        }

        public string begtime {
            get {
                return this.begtimeField;
            }
            set {
                this.begtimeField = value;
            }
        }

        public string enddate {
            get {
                return this.enddateField;
            }
            set {
                this.enddateField = value;
            }
        }

        public string endtime {
            get {
                return this.endtimeField;
            }
            set {
                this.endtimeField = value;
            }
        }
    }
}
