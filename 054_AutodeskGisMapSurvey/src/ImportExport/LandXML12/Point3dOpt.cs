namespace Autodesk.Gis.Map.Survey.ImportExport.LandXML12 {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.landxml.org/schema/LandXML-1.2")]
    public class Point3dOpt : Point {
        /// <remarks/>
        [System.Xml.Serialization.XmlText()]
        public override string[] Text {
            get
            {
                return base.Text;
            }
            set
            {
                base.Text = value;
                if(Points.Length>3)
                    throw new System.Exception("Invalid count points");
                return;
            }
        
		}
    }
}
