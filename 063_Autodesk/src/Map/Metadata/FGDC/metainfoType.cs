namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("metainfo", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class metainfoType {
        

        private string metdField;

        private string metrdField;

        private string metfrdField;

        private metcType metcField;

        private string metstdnField;

        private string metstdvField;

        private mettcType mettcField;

        private bool mettcFieldSpecified;

        private string metacField;

        private string metucField;

        private metsiType metsiField;

        private metextnsType[] metextnsField;

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string metd {
            get {
                return this.metdField;
            }
            set {
                this.metdField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string metrd {
            get {
                return this.metrdField;
            }
            set {
                this.metrdField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(DataType="token")]
        public string metfrd {
            get {
                return this.metfrdField;
            }
            set {
                this.metfrdField = value;
            }
        }

        public metcType metc {
            get {
                return this.metcField;
            }
            set {
                this.metcField = value;
            }
        }

        public string metstdn {
            get {
                return this.metstdnField;
            }
            set {
                this.metstdnField = value;
            }
        }

        public string metstdv {
            get {
                return this.metstdvField;
            }
            set {
                this.metstdvField = value;
            }
        }

        public mettcType mettc {
            get {
                return this.mettcField;
            }
            set {
                this.mettcField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool mettcSpecified {
            get {
                return this.mettcFieldSpecified;
            }
            set {
                this.mettcFieldSpecified = value;
            }
        }

        public string metac {
            get {
                return this.metacField;
            }
            set {
                this.metacField = value;
            }
        }

        public string metuc {
            get {
                return this.metucField;
            }
            set {
                this.metucField = value;
            }
        }

        public metsiType metsi {
            get {
                return this.metsiField;
            }
            set {
                this.metsiField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("metextns")]
        public metextnsType[] metextns {
            get {
                return this.metextnsField;
            }
            set {
                this.metextnsField = value;
            }
        }
    }
}
