namespace Autodesk.Map.Metadata.FGDC {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("metadata", Namespace="", IsNullable=false)]
    public class metadataType {
        private idinfoType idinfoField;
        
        private dataqualType dataqualField;
        
        private spdoinfoType spdoinfoField;
        
        private sprefType sprefField;
        
        private eainfoType eainfoField;
        
        private distinfoType[] distinfoField;
        
        private metainfoType metainfoField;
        
        public idinfoType idinfo {
            get {
                return this.idinfoField;
            }
            set {
                this.idinfoField = value;
            }
        }
        
        public dataqualType dataqual {
            get {
                return this.dataqualField;
            }
            set {
                this.dataqualField = value;
            }
        }
        
        public spdoinfoType spdoinfo {
            get {
                return this.spdoinfoField;
            }
            set {
                this.spdoinfoField = value;
            }
        }
        
        public sprefType spref {
            get {
                return this.sprefField;
            }
            set {
                this.sprefField = value;
            }
        }
        
        public eainfoType eainfo {
            get {
                return this.eainfoField;
            }
            set {
                this.eainfoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("distinfo")]
        public distinfoType[] distinfo {
            get {
                return this.distinfoField;
            }
            set {
                this.distinfoField = value;
            }
        }
        
        public metainfoType metainfo {
            get {
                return this.metainfoField;
            }
            set {
                this.metainfoField = value;
            }
        }
    }
}
