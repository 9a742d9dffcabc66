using Autodesk.Map.Metadata.FGDC;
using System.Xml.Serialization;
using System.Collections.Generic;

	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.SerializableAttribute()]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.Xml.Serialization.XmlRootAttribute("metadata", Namespace="", IsNullable=false)]
	public class metadataBindType
	{
		private idinfoBindType idinfoField;

		private dataqualBindType dataqualField;

		private spdoinfoBindType spdoinfoField;

		private sprefBindType sprefField;

		private eainfoBindType eainfoField;

		private List<distinfoBindType> distinfoField;

		private metainfoBindType metainfoField;

		public idinfoBindType idinfo {
			get {
				return this.idinfoField;
			}
			set {
				this.idinfoField = value;
			}
		}

		public dataqualBindType dataqual {
			get {
				return this.dataqualField;
			}
			set {
				this.dataqualField = value;
			}
		}

		public spdoinfoBindType spdoinfo {
			get {
				return this.spdoinfoField;
			}
			set {
				this.spdoinfoField = value;
			}
		}

		public sprefBindType spref {
			get {
				return this.sprefField;
			}
			set {
				this.sprefField = value;
			}
		}

		public eainfoBindType eainfo {
			get {
				return this.eainfoField;
			}
			set {
				this.eainfoField = value;
			}
		}

		[System.Xml.Serialization.XmlElementAttribute("distinfo")]
		public List<distinfoBindType> distinfo {
			get {
				return this.distinfoField;
			}
			set {
				this.distinfoField = value;
			}
		}

		public metainfoBindType metainfo {
			get {
				return this.metainfoField;
			}
			set {
				this.metainfoField = value;
			}
		}
	}
