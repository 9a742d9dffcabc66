namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("metc", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class metcType {
        

        private cntinfoType cntinfoField;
        
        public cntinfoType cntinfo {
            get {
                return this.cntinfoField;
            }
            set {
                this.cntinfoField = value;
            }
        }
    }
}
