namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("dialinst", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class dialinstType {
        

        private string lowbpsField;

        private string highbpsField;

        private string numdataField;

        private string numstopField;

        private string parityField;

        private string compressField;

        private string[] dialtelField;

        private string[] dialfileField;
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string lowbps {
            get {
                return this.lowbpsField;
            }
            set {
                this.lowbpsField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string highbps {
            get {
                return this.highbpsField;
            }
            set {
                this.highbpsField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string numdata {
            get {
                return this.numdataField;
            }
            set {
                this.numdataField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string numstop {
            get {
                return this.numstopField;
            }
            set {
                this.numstopField = value;
            }
        }

        public string parity {
            get {
                return this.parityField;
            }
            set {
                this.parityField = value;
            }
        }

        public string compress {
            get {
                return this.compressField;
            }
            set {
                this.compressField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("dialtel")]
        public string[] dialtel {
            get {
                return this.dialtelField;
            }
            set {
                this.dialtelField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("dialfile")]
        public string[] dialfile {
            get {
                return this.dialfileField;
            }
            set {
                this.dialfileField = value;
            }
        }
    }
}
