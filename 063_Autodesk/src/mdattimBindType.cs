using System.Xml.Serialization;
using System.Collections.Generic;

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlRootAttribute("mdattim", Namespace="", IsNullable=false)]
	public class mdattimBindType
	{
		private List<sngdateBindType> sngdateField;

		[System.Xml.Serialization.XmlElementAttribute("sngdate")]
		public List<sngdateBindType> sngdate {
			get {
				return this.sngdateField;
			}
			set {
				this.sngdateField = value;
			}
		}
	}
