namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("citeinfo", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class citeinfoType {
        

        private string[] originField;

        private string pubdateField;

        private string pubtimeField;

        private string titleField;

        private string editionField;

        private string geoformField;

        private serinfoType serinfoField;

        private pubinfoType pubinfoField;

        private string othercitField;

        private string[] onlinkField;

        private lworkcitType lworkcitField;
        
        [System.Xml.Serialization.XmlElementAttribute("origin")]
        public string[] origin {
            get {
                return this.originField;
            }
            set {
                this.originField = value;
            }
        }

        public string pubdate {
            get {
                return this.pubdateField;
            }
            set {
                this.pubdateField = value;
            }
        }

        public string pubtime {
            get {
                return this.pubtimeField;
            }
            set {
                this.pubtimeField = value;
            }
        }

        public string title {
            get {
                return this.titleField;
            }
            set {
                this.titleField = value;
            }
        }

        public string edition {
            get {
                return this.editionField;
            }
            set {
                this.editionField = value;
            }
        }

        public string geoform {
            get {
                return this.geoformField;
            }
            set {
                this.geoformField = value;
            }
        }

        public serinfoType serinfo {
            get {
                return this.serinfoField;
            }
            set {
                this.serinfoField = value;
            }
        }

        public pubinfoType pubinfo {
            get {
                return this.pubinfoField;
            }
            set {
                this.pubinfoField = value;
            }
        }

        public string othercit {
            get {
                return this.othercitField;
            }
            set {
                this.othercitField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("onlink")]
        public string[] onlink {
            get {
                return this.onlinkField;
            }
            set {
                this.onlinkField = value;
            }
        }

        public lworkcitType lworkcit {
            get {
                return this.lworkcitField;
            }
            set {
                this.lworkcitField = value;
            }
        }
    }
}
