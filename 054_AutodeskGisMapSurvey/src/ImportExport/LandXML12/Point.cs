namespace Autodesk.Gis.Map.Survey.ImportExport.LandXML12 {
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.landxml.org/schema/LandXML-1.2")]
    public class Point {
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public double[] Points
		{
            get { return points; }
            set { points = value;}
		}

        /// <remarks/>
        [System.Xml.Serialization.XmlText()]
        public virtual string[] Text {
            get {
			    if (points == null || points.Length == 0) return new string[] {""};
				System.Text.StringBuilder text = new System.Text.StringBuilder();
			    foreach(double point in points)
			    {
			       text.Append(point.ToString(System.Globalization.CultureInfo.InvariantCulture));
			       text.Append(' ');
			    }
			    return new string[] { text.ToString()};
            }
			set
			{
				if (value == null || value.Length == 0)
                {
                    points = new double[0];
                    return;
                }
				
				string text = "";
			    foreach(string str in value)
                {
					text+=str;
                }
			    string [] arr = text.Split(new char[] {' ', '\n', '\r'}, System.StringSplitOptions.RemoveEmptyEntries);
                points = new double[arr.Length];
                int i =0;
			    foreach(string str in arr)
                {
					double num = 0;
			        double.TryParse(str,
			            System.Globalization.NumberStyles.Number | System.Globalization.NumberStyles.AllowExponent,
                        System.Globalization.NumberFormatInfo.InvariantInfo,
                        out num );
                    points[i++] = num;
                }
			}
		}

        private double[] points = new double[0];
    }
}
