namespace Autodesk.Map.Metadata.FGDC {
    using System.Xml.Serialization;
    using System.Collections.Generic;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlRootAttribute("keywords", Namespace="", IsNullable=false)]
    public class keywordsBindType {

        private System.Collections.Generic.List<themeBindType> themeField;

        private System.Collections.Generic.List<placeBindType> placeField;

        private System.Collections.Generic.List<stratumBindType> stratumField;

        private System.Collections.Generic.List<temporalBindType> temporalField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("theme")]
        public System.Collections.Generic.List<themeBindType> theme {
            get {
                return this.themeField;
            }
            set {
                this.themeField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("place")]
        public System.Collections.Generic.List<placeBindType> place {
            get {
                return this.placeField;
            }
            set {
                this.placeField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("stratum")]
        public System.Collections.Generic.List<stratumBindType> stratum {
            get {
                return this.stratumField;
            }
            set {
                this.stratumField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("temporal")]
        public System.Collections.Generic.List<temporalBindType> temporal {
            get {
                return this.temporalField;
            }
            set {
                this.temporalField = value;
            }
        }
    }
}
