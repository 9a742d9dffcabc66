namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("digtinfo", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class digtinfoType {
        
        private string formnameField;

        private string itemField;

        private ItemChoiceType2 itemElementNameField;

        private string formspecField;

        private string formcontField;

        private string filedecField;

        private string transizeField;

        private bool transizeFieldSpecified;

        public string formname {
            get {
                return this.formnameField;
            }
            set {
                this.formnameField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("formverd", typeof(string), DataType="token")]
        [System.Xml.Serialization.XmlElementAttribute("formvern", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item {
            get {
                return this.itemField;
            }
            set {
                this.itemField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType2 ItemElementName {
            get {
                return this.itemElementNameField;
            }
            set {
                this.itemElementNameField = value;
            }
        }

        public string formspec {
            get {
                return this.formspecField;
            }
            set {
                this.formspecField = value;
            }
        }

        public string formcont {
            get {
                return this.formcontField;
            }
            set {
                this.formcontField = value;
            }
        }
        
        public string filedec {
            get {
                return this.filedecField;
            }
            set {
                this.filedecField = value;
            }
        }

        public string transize {
            get {
                return this.transizeField;
            }
            set {
                this.transizeField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool transizeSpecified {
            get {
                return this.transizeFieldSpecified;
            }
            set {
                this.transizeFieldSpecified = value;
            }
        }
    }
}
