namespace Autodesk.Map.Metadata.FGDC {
    
    

 [System.SerializableAttribute()]
 [System.Diagnostics.DebuggerStepThroughAttribute()]
 [System.ComponentModel.DesignerCategoryAttribute("code")]
 [System.Xml.Serialization.XmlRootAttribute("computer", Namespace = "", IsNullable = false)]
 [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
 public class computerType {
        

        private object itemField;

        [System.Xml.Serialization.XmlElementAttribute("dialinst", typeof(dialinstType))]
        [System.Xml.Serialization.XmlElementAttribute("networka", typeof(networkaType))]
        public object SerializeItem {
            get {
                return this.itemField;
            }
            set {
                this.itemField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnore()]
        public object Item {
            get
            {
                if (this.itemField is Autodesk.Map.Metadata.FGDC.networkaType)
                {
                    return (this.itemField as networkaType).networkr;
                }
                else
                {
                    return this.itemField;
                }
            }
            set
            {
                if (value is string[])
                {
                    networkaType netA = new networkaType();
                    netA.networkr = value as string[];
                    this.itemField = netA;
                }
                else
                {
                    this.itemField = value;
                }
            }
        }
    }
}
