namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("cntinfo", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class cntinfoType {
        

        private object itemField;

        private string cntposField;

        private cntaddrType[] cntaddrField;

        private string[] cntvoiceField;

        private string[] cnttddField;

        private string[] cntfaxField;

        private string[] cntemailField;

        private string hoursField;

        private string cntinstField;

        [System.Xml.Serialization.XmlElementAttribute("cntorgp", typeof(cntorgpType))]
        [System.Xml.Serialization.XmlElementAttribute("cntperp", typeof(cntperpType))]
        public object Item {
            get {
                return this.itemField;
            }
            set {
                this.itemField = value;
            }
        }

        public string cntpos {
            get {
                return this.cntposField;
            }
            set {
                this.cntposField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("cntaddr")]
        public cntaddrType[] cntaddr {
            get {
                return this.cntaddrField;
            }
            set {
                this.cntaddrField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("cntvoice")]
        public string[] cntvoice {
            get {
                return this.cntvoiceField;
            }
            set {
                this.cntvoiceField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("cnttdd")]
        public string[] cnttdd {
            get {
                return this.cnttddField;
            }
            set {
                this.cnttddField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("cntfax", typeof(string))]
        public string[] cntfax {
            get {
                return this.cntfaxField;
            }
            set {
                this.cntfaxField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("cntemail")]
        public string[] cntemail {
            get {
                return this.cntemailField;
            }
            set {
                this.cntemailField = value;
            }
        }

        public string hours {
            get {
                return this.hoursField;
            }
            set {
                this.hoursField = value;
            }
        }

        public string cntinst {
            get {
                return this.cntinstField;
            }
            set {
                this.cntinstField = value;
            }
        }
    }
}
