using System.Xml.Serialization;

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlRootAttribute("sngdate", Namespace="", IsNullable=false)]
	public class sngdateBindType
	{
		private string caldateField;

		private string timeField;

		public string caldate {
			get {
				return this.caldateField;
			}
			set {
				this.caldateField = value;
			}
		}

		public string time {
			get {
				return this.timeField;
			}
			set {
				this.timeField = value;
			}
		}
	}
