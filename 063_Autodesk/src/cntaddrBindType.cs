using Autodesk.Map.Metadata.FGDC;
using System.Xml.Serialization;
using System.Collections.Generic;

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlRootAttribute("cntaddr", Namespace="", IsNullable=false)]
	public class cntaddrBindType
	{
		private string addrtypeField;

		private List<FGDCString> addressField;

		private string cityField;

		private string stateField;

		private string postalField;

		private string countryField;
	
		public cntaddrBindType ()
		{
			this.addrtypeField = string.Empty;
			this.addressField = new List<FGDCString>();
			this.cityField=string.Empty;
			this.stateField=string.Empty;
			this.postalField=string.Empty;
			this.countryField=string.Empty;
		}

		public string addrtype {
			get {
				return this.addrtypeField;
			}
			set {
				this.addrtypeField = value;
			}
		}

		[System.Xml.Serialization.XmlElementAttribute("address")]
		public List<FGDCString> address {
			get {
				return this.addressField;
			}
			set {
				this.addressField = value;
			}
		}

		public string city {
			get {
				return this.cityField;
			}
			set {
				this.cityField = value;
			}
		}

		public string state {
			get {
				return this.stateField;
			}
			set {
				this.stateField = value;
			}
		}

		public string postal {
			get {
				return this.postalField;
			}
			set {
				this.postalField = value;
			}
		}

		public string country {
			get {
				return this.countryField;
			}
			set {
				this.countryField = value;
			}
		}
	}
