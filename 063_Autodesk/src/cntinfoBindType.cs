using Autodesk.Map.Metadata.FGDC;
using System.Xml.Serialization;
using System.Collections.Generic;

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlRootAttribute("cntinfo", Namespace="", IsNullable=false)]
	public class cntinfoBindType
	{
		private object ItemField;

		private string cntposField;

		private List<cntaddrBindType> cntaddrField;

		private List<FGDCString> cntvoiceField;

		private List<FGDCString> cnttddField;

		private List<FGDCString> cntfaxField;

		private List<FGDCString> cntemailField;

		private string hoursField;

		private string cntinstField;
	
		public cntinfoBindType ()
		{
			this.ItemField = null;
			this.cntposField = string.Empty;
			this.cntaddrField = new List<cntaddrBindType>();
			this.cntvoiceField = new List<FGDCString>();
			this.cnttddField = new List<FGDCString>();
			this.cntfaxField = new List<FGDCString>();
			this.cntemailField = new List<FGDCString>();
			this.hoursField=string.Empty;
			this.cntinstField=string.Empty;
		}

		[System.Xml.Serialization.XmlElementAttribute("cntorgp", typeof(cntorgpBindType))]
		[System.Xml.Serialization.XmlElementAttribute("cntperp", typeof(cntperpBindType))]
		public object Item {
			get {
				return this.ItemField;
			}
			set {
				this.ItemField = value;
			}
		}

		public string cntpos {
			get {
				return this.cntposField;
			}
			set {
				this.cntposField = value;
			}
		}

		[System.Xml.Serialization.XmlElementAttribute("cntaddr")]
		public List<cntaddrBindType> cntaddr {
			get {
				return this.cntaddrField;
			}
			set {
				this.cntaddrField = value;
			}
		}

		[System.Xml.Serialization.XmlElementAttribute("cntvoice")]
		public List<FGDCString> cntvoice {
			get {
				return this.cntvoiceField;
			}
			set {
				this.cntvoiceField = value;
			}
		}

		[System.Xml.Serialization.XmlElementAttribute("cnttdd")]
		public List<FGDCString> cnttdd {
			get {
				return this.cnttddField;
			}
			set {
				this.cnttddField = value;
			}
		}

		[System.Xml.Serialization.XmlElementAttribute("cntfax")]
		public List<FGDCString> cntfax {
			get {
				return this.cntfaxField;
			}
			set {
				this.cntfaxField = value;
			}
		}

		[System.Xml.Serialization.XmlElementAttribute("cntemail")]
		public List<FGDCString> cntemail {
			get {
				return this.cntemailField;
			}
			set {
				this.cntemailField = value;
			}
		}

		public string hours {
			get {
				return this.hoursField;
			}
			set {
				this.hoursField = value;
			}
		}

		public string cntinst {
			get {
				return this.cntinstField;
			}
			set {
				this.cntinstField = value;
			}
		}
	}
