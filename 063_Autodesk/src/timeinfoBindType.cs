using System.Xml.Serialization;
using System.Collections.Generic;

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlRootAttribute("timeinfo", Namespace="", IsNullable=false)]
	public class timeinfoBindType
	{
		private sngdateBindType sngdateField;

		private List<sngdateBindType> mdattimField;

		private rngdatesBindType rngdatesField;

		[System.Xml.Serialization.XmlElementAttribute("sngdate", typeof(sngdateBindType))]
		public sngdateBindType sngdate {
			get {
				return this.sngdateField;
			}
			set {
				this.sngdateField = value;
			}
		}

		[System.Xml.Serialization.XmlArrayAttribute("mdattim")]
		[System.Xml.Serialization.XmlArrayItemAttribute("sngdate", typeof(sngdateBindType))]
		public List<sngdateBindType> mdattim {
			get {
				return this.mdattimField;
			}
			set {
				this.mdattimField = value;
			}
		}

		[System.Xml.Serialization.XmlElementAttribute("rngdates", typeof(rngdatesBindType))]
		public rngdatesBindType rngdates {
			get {
				return this.rngdatesField;
			}
			set {
				this.rngdatesField = value;
			}
		}
	}
