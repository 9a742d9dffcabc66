using System;
using System.Xml;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.ComponentModel;
using Autodesk.Map.Metadata.Common;
using System.Collections.Generic;
using Autodesk.Map.Metadata.FGDC.Custom.Dialog;

namespace Autodesk.Map.Metadata.FGDC
{
	[XmlRootAttribute("dataqual", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class dataqualBindType
	{
		private attraccBindType attraccField;
		private string logicField;
		private string completeField;
		private posaccBindType posaccField;
		private lineageBindType lineageField;
		private string cloudField;
		#region Property
		public attraccBindType attracc
		{
			get
			{
				return this.attraccField;
			}
			set
			{
				this.attraccField = value;
			}
		}

		public string logic
		{
			get
			{
				return this.logicField;
			}
			set
			{
				this.logicField = value;
			}
		}

		public string complete
		{
			get
			{
				return this.completeField;
			}
			set
			{
				this.completeField = value;
			}
		}

		public posaccBindType posacc
		{
			get
			{
				return this.posaccField;
			}
			set
			{
				this.posaccField = value;
			}
		}

		public lineageBindType lineage
		{
			get
			{
				return this.lineageField;
			}
			set
			{
				this.lineageField = value;
			}
		}

		public string cloud
		{
			get
			{
				return this.cloudField;
			}
			set
			{
				this.cloudField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("attracc", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class attraccBindType
	{
		private string attraccrField;
		private List<qattraccBindType> qattraccField;
		#region Property

		public string attraccr
		{
			get
			{
				return this.attraccrField;
			}
			set
			{
				this.attraccrField = value;
			}
		}

		[XmlElement("qattracc")]
		public List<qattraccBindType> qattracc
		{
			get
			{
				return this.qattraccField;
			}
			set
			{
				this.qattraccField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("qattracc", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class qattraccBindType
	{
		private string attraccvField;
		private string attracceField;
		#region Property
		public string attraccv
		{
			get
			{
				return this.attraccvField;
			}
			set
			{
				this.attraccvField = value;
			}
		}

		public string attracce
		{
			get
			{
				return this.attracceField;
			}
			set
			{
				this.attracceField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("posacc", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class posaccBindType
	{
		private horizpaBindType horizpaField;
		private vertaccBindType vertaccField;
		#region Property

		public horizpaBindType horizpa
		{
			get
			{
				return this.horizpaField;
			}
			set
			{
				this.horizpaField = value;
			}
		}

		public vertaccBindType vertacc
		{
			get
			{
				return this.vertaccField;
			}
			set
			{
				this.vertaccField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("horizpa", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class horizpaBindType
	{
		private string horizparField;
		private List<qhorizpaBindType> qhorizpaField;

		#region Property
		public string horizpar
		{
			get
			{
				return this.horizparField;
			}
			set
			{
				this.horizparField = value;
			}
		}

		[XmlElement("qhorizpa")]
		public List<qhorizpaBindType> qhorizpa
		{
			get
			{
				return this.qhorizpaField;
			}
			set
			{
				this.qhorizpaField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("qhorizpa", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class qhorizpaBindType
	{
		private double horizpavField;
		private string horizpaeField;
		#region Property
		public double horizpav
		{
			get
			{
				return this.horizpavField;
			}
			set
			{
				this.horizpavField = value;
			}
		}

		public string horizpae
		{
			get
			{
				return this.horizpaeField;
			}
			set
			{
				this.horizpaeField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("vertacc", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class vertaccBindType
	{
		private string vertaccrField;
		private List<qvertpaBindType> qvertpaField;
		#region Property

		public string vertaccr
		{
			get
			{
				return this.vertaccrField;
			}
			set
			{
				this.vertaccrField = value;
			}
		}

		[XmlElement("qvertpa")]
		public List<qvertpaBindType> qvertpa
		{
			get
			{
				return this.qvertpaField;
			}
			set
			{
				this.qvertpaField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("qvertpa", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class qvertpaBindType
	{
		private double vertaccvField;
		private string vertacceField;

		#region Property
		public double vertaccv
		{
			get
			{
				return this.vertaccvField;
			}
			set
			{
				this.vertaccvField = value;
			}
		}

		public string vertacce
		{
			get
			{
				return this.vertacceField;
			}
			set
			{
				this.vertacceField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("lineage", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class lineageBindType
	{
		private List<srcinfoBindType> srcinfoField;
		private List<procstepBindType> procstepField;

		#region Property
		[XmlElement("srcinfo")]
		public List<srcinfoBindType> srcinfo
		{
			get
			{
				return this.srcinfoField;
			}
			set
			{
				this.srcinfoField = value;
			}
		}

		[XmlElement("procstep")]
		public List<procstepBindType> procstep
		{
			get
			{
				return this.procstepField;
			}
			set
			{
				this.procstepField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("srcinfo", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class srcinfoBindType
	{
		private srcciteBindType srciteField;
		private string srcscaleField;
		private string typesrcField;
		private srctimeBindType srctimeField;
		private string srciteaField;
		private string srcontrField;

		#region Property
		public srcciteBindType srccite
		{
			get
			{
				return this.srciteField;
			}
			set
			{
				this.srciteField = value;
			}
		}

		[XmlElement(DataType = "integer")]
		public string srcscale
		{
			get
			{
				return this.srcscaleField;
			}
			set
			{
				this.srcscaleField = value;
			}
		}

		public string typesrc
		{
			get
			{
				return this.typesrcField;
			}
			set
			{
				this.typesrcField = value;
			}
		}

		public srctimeBindType srctime
		{
			get
			{
				return this.srctimeField;
			}
			set
			{
				this.srctimeField = value;
			}
		}

		[XmlElement(DataType = "token")]
		public string srccitea
		{
			get
			{
				return this.srciteaField;
			}
			set
			{
				this.srciteaField = value;
			}
		}

		public string srccontr
		{
			get
			{
				return this.srcontrField;
			}
			set
			{
				this.srcontrField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("srccite", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class srcciteBindType
	{
		private citeinfoBindType citeinfoField;
		#region Property

		public citeinfoBindType citeinfo
		{
			get
			{
				return this.citeinfoField;
			}
			set
			{
				this.citeinfoField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("srctime", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class srctimeBindType
	{
		private timeinfoBindType timeinfoField;
		private string srccurrField;
		#region Property

		public timeinfoBindType timeinfo
		{
			get
			{
				return this.timeinfoField;
			}
			set
			{
				this.timeinfoField = value;
			}
		}

		public string srccurr
		{
			get
			{
				return this.srccurrField;
			}
			set
			{
				this.srccurrField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("procstep", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class procstepBindType
	{
		private string procdescField;
		private List<FGDCString> srcusedField;
		private string procdateField;
		private string proctimeField;
		private List<FGDCString> srcprodField;
		private proccontBindType proccontField;

		#region Property
		public string procdesc
		{
			get
			{
				return this.procdescField;
			}
			set
			{
				this.procdescField = value;
			}
		}

		[XmlElement("srcused", DataType = "token")]
		public List<FGDCString> srcused
		{
			get
			{
				return this.srcusedField;
			}
			set
			{
				this.srcusedField = value;
			}
		}

		public string procdate
		{
			get
			{
				return this.procdateField;
			}
			set
			{
				this.procdateField = value;
			}
		}


		[XmlElement(DataType = "token")]
		public string proctime
		{
			get
			{
				return this.proctimeField;
			}
			set
			{
				this.proctimeField = value;
			}
		}

		[XmlElement("srcprod", DataType = "token")]
		public List<FGDCString> srcprod
		{
			get
			{
				return this.srcprodField;
			}
			set
			{
				this.srcprodField = value;
			}
		}

		public proccontBindType proccont
		{
			get
			{
				return this.proccontField;
			}
			set
			{
				this.proccontField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("proccont", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class proccontBindType
	{
		private cntinfoBindType cntinfoField;
		#region Property

		public cntinfoBindType cntinfo
		{
			get
			{
				return this.cntinfoField;
			}
			set
			{
				this.cntinfoField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("spdoinfo", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class spdoinfoBindType
	{
		private string indsprefField;
		private directBindType directField;
		private object itemField;

		#region Property
		public string indspref
		{
			get
			{
				return this.indsprefField;
			}
			set
			{
				this.indsprefField = value;
			}
		}

		public directBindType direct
		{
			get
			{
				return this.directField;
			}
			set
			{
				this.directField = value;
			}
		}

		[XmlElement("ptvctinf", typeof(ptvctinfBindType))]
		[XmlElement("rastinfo", typeof(rastinfoBindType))]
		public object Item
		{
			get
			{
				return this.itemField;
			}
			set
			{
				this.itemField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("ptvctinf", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class ptvctinfBindType
	{
		private List<object> itemsField;
		#region Property

		[XmlElement("sdtsterm", typeof(sdtstermBindType))]
		[XmlElement("vpfterm", typeof(vpftermBindType))]
		public List<object> Items
		{
			get
			{
				return this.itemsField;
			}
			set
			{
				this.itemsField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("sdtsterm", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class sdtstermBindType
	{
		private sdtstypeBindType sdtstypeField;
		private string ptvctcntField;

		#region Property
		public sdtstypeBindType sdtstype
		{
			get
			{
				return this.sdtstypeField;
			}
			set
			{
				this.sdtstypeField = value;
			}
		}

		[XmlElement(DataType = "integer")]
		public string ptvctcnt
		{
			get
			{
				return this.ptvctcntField;
			}
			set
			{
				this.ptvctcntField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("vpfterm", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class vpftermBindType
	{
		private string vpflevelField;
		private List<vpfinfoBindType> vpfinfoField;

		#region Property
		[XmlElement(DataType = "integer")]
		public string vpflevel
		{
			get
			{
				return this.vpflevelField;
			}
			set
			{
				this.vpflevelField = value;
			}
		}

		[XmlElement("vpfinfo")]
		public List<vpfinfoBindType> vpfinfo
		{
			get
			{
				return this.vpfinfoField;
			}
			set
			{
				this.vpfinfoField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("vpfinfo", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class vpfinfoBindType
	{
		private vpftypeBindType vpftypeField;
		private string ptvctcntField;
		#region Property

		public vpftypeBindType vpftype
		{
			get
			{
				return this.vpftypeField;
			}
			set
			{
				this.vpftypeField = value;
			}
		}

		[XmlElement(DataType = "integer")]
		public string ptvctcnt
		{
			get
			{
				return this.ptvctcntField;
			}
			set
			{
				this.ptvctcntField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("rastinfo", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class rastinfoBindType
	{
		private rasttypeBindType rasttypeField;
		private string rowcountField;
		private string colcountField;
		private string vrtcountField;
		#region Property

		public rasttypeBindType rasttype
		{
			get
			{
				return this.rasttypeField;
			}
			set
			{
				this.rasttypeField = value;
			}
		}

		[XmlElement(DataType = "positiveInteger")]
		public string rowcount
		{
			get
			{
				return this.rowcountField;
			}
			set
			{
				this.rowcountField = value;
			}
		}

		[XmlElement(DataType = "positiveInteger")]
		public string colcount
		{
			get
			{
				return this.colcountField;
			}
			set
			{
				this.colcountField = value;
			}
		}

		[XmlElement(DataType = "positiveInteger")]
		public string vrtcount
		{
			get
			{
				return this.vrtcountField;
			}
			set
			{
				this.vrtcountField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("spref", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class sprefBindType
	{
		private horizsysBindType horizsysField;
		private vertdefBindType vertdefField;
		#region Property
		public horizsysBindType horizsys
		{
			get
			{
				return this.horizsysField;
			}
			set
			{
				this.horizsysField = value;
			}
		}

		public vertdefBindType vertdef
		{
			get
			{
				return this.vertdefField;
			}
			set
			{
				this.vertdefField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("horizsys", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class horizsysBindType
	{
		private List<object> itemsField;
		private geodeticBindType geodeticField;
		#region Property

		[XmlElement("geograph", typeof(geographBindType))]
		[XmlElement("local", typeof(localBindType))]
		[XmlElement("planar", typeof(planarBindType))]
		public List<object> Items
		{
			get
			{
				return this.itemsField;
			}
			set
			{
				this.itemsField = value;
			}
		}

		public geodeticBindType geodetic
		{
			get
			{
				return this.geodeticField;
			}
			set
			{
				this.geodeticField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("geograph", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class geographBindType
	{
		private double latresField;
		private double longresField;
		private geogunitBindType geogunitField;
		#region Property

		public double latres
		{
			get
			{
				return this.latresField;
			}
			set
			{
				this.latresField = value;
			}
		}

		public double longres
		{
			get
			{
				return this.longresField;
			}
			set
			{
				this.longresField = value;
			}
		}

		public geogunitBindType geogunit
		{
			get
			{
				return this.geogunitField;
			}
			set
			{
				this.geogunitField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("planar", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class planarBindType
	{
		private Planar projectType;
		private string displayName;
		private string shortName;
		private List<List<string>> param;
		private planciBindType planciField;

		public planarBindType()
		{
			projectType = Planar.mapproj;
			displayName = string.Empty;
			shortName = string.Empty;
			param = new List<List<string>>();
			planciField = new planciBindType();
		}

		#region Property
		public Planar ProjectType
		{
			get
			{
				return projectType;
			}
			set
			{
				projectType = value;
			}
		}

		public string DisplayName
		{
			get
			{
				return displayName;
			}
			set
			{
				displayName = value;
			}
		}

		public string ShortName
		{
			get
			{
				return shortName;
			}
			set
			{
				shortName = value;
			}
		}

		public List<List<string>> Param
		{
			get
			{
				return param;
			}
			set
			{
				param = value;
			}
		}

		public planciBindType planci
		{
			get
			{
				return this.planciField;
			}
			set
			{
				this.planciField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("mapproj", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class mapprojBindType
	{
		private string mapprojnField;
		private object itemField;

		#region Property
		public string mapprojn
		{
			get
			{
				return this.mapprojnField;
			}
			set
			{
				this.mapprojnField = value;
			}
		}

		[XmlElement("albers", typeof(albersBindType))]
		[XmlElement("azimequi", typeof(azimequiBindType))]
		[XmlElement("equicon", typeof(equiconBindType))]
		[XmlElement("equirect", typeof(equirectBindType))]
		[XmlElement("gvnsp", typeof(gvnspBindType))]
		[XmlElement("gnomonic", typeof(gnomonicBindType))]
		[XmlElement("lamberta", typeof(lambertaBindType))]
		[XmlElement("lambertc", typeof(lambertcBindType))]
		[XmlElement("mercator", typeof(mercatorBindType))]
		[XmlElement("mapprojp", typeof(mapprojpBindType))]
		[XmlElement("miller", typeof(millerBindType))]
		[XmlElement("modsak", typeof(modsakBindType))]
		[XmlElement("obqmerc", typeof(obqmercBindType))]
		[XmlElement("orthogr", typeof(orthogrBindType))]
		[XmlElement("polarst", typeof(polarstBindType))]
		[XmlElement("polycon", typeof(polyconBindType))]
		[XmlElement("robinson", typeof(robinsonBindType))]
		[XmlElement("sinusoid", typeof(sinusoidBindType))]
		[XmlElement("spaceobq", typeof(spaceobqBindType))]
		[XmlElement("stereo", typeof(stereoBindType))]
		[XmlElement("transmer", typeof(transmerBindType))]
		[XmlElement("vdgrin", typeof(vdgrinBindType))]
		public object Item
		{
			get
			{
				return this.itemField;
			}
			set
			{
				this.itemField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("albers", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class albersBindType
	{
		private List<FGDCDouble> stdparllField;
		private double longcmField;
		private double latprjoField;
		private double feastField;
		private double fnorthField;

		#region Property
		[XmlElement("stdparll")]
		public List<FGDCDouble> stdparll
		{
			get
			{
				return this.stdparllField;
			}
			set
			{
				this.stdparllField = value;
			}
		}

		public double longcm
		{
			get
			{
				return this.longcmField;
			}
			set
			{
				this.longcmField = value;
			}
		}

		public double latprjo
		{
			get
			{
				return this.latprjoField;
			}
			set
			{
				this.latprjoField = value;
			}
		}

		public double feast
		{
			get
			{
				return this.feastField;
			}
			set
			{
				this.feastField = value;
			}
		}

		public double fnorth
		{
			get
			{
				return this.fnorthField;
			}
			set
			{
				this.fnorthField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("azimequi", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class azimequiBindType
	{
		private double longcmField;
		private double latprjoField;
		private double feastField;
		private double fnorthField;

		#region Property
		public double longcm
		{
			get
			{
				return this.longcmField;
			}
			set
			{
				this.longcmField = value;
			}
		}

		public double latprjo
		{
			get
			{
				return this.latprjoField;
			}
			set
			{
				this.latprjoField = value;
			}
		}

		public double feast
		{
			get
			{
				return this.feastField;
			}
			set
			{
				this.feastField = value;
			}
		}

		public double fnorth
		{
			get
			{
				return this.fnorthField;
			}
			set
			{
				this.fnorthField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("equicon", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class equiconBindType
	{
		private List<FGDCDouble> stdparllField;
		private double longcmField;
		private double latprjoField;
		private double feastField;
		private double fnorthField;

		#region Property
		[XmlElement("stdparll")]
		public List<FGDCDouble> stdparll
		{
			get
			{
				return this.stdparllField;
			}
			set
			{
				this.stdparllField = value;
			}
		}

		public double longcm
		{
			get
			{
				return this.longcmField;
			}
			set
			{
				this.longcmField = value;
			}
		}

		public double latprjo
		{
			get
			{
				return this.latprjoField;
			}
			set
			{
				this.latprjoField = value;
			}
		}

		public double feast
		{
			get
			{
				return this.feastField;
			}
			set
			{
				this.feastField = value;
			}
		}

		public double fnorth
		{
			get
			{
				return this.fnorthField;
			}
			set
			{
				this.fnorthField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("equirect", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class equirectBindType
	{
		private double stdparllField;
		private double longcmField;
		private double feastField;
		private double fnorthField;

		#region Property
		public double stdparll
		{
			get
			{
				return this.stdparllField;
			}
			set
			{
				this.stdparllField = value;
			}
		}

		public double longcm
		{
			get
			{
				return this.longcmField;
			}
			set
			{
				this.longcmField = value;
			}
		}

		public double feast
		{
			get
			{
				return this.feastField;
			}
			set
			{
				this.feastField = value;
			}
		}

		public double fnorth
		{
			get
			{
				return this.fnorthField;
			}
			set
			{
				this.fnorthField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("gvnsp", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class gvnspBindType
	{
		private double heightptField;
		private double longpcField;
		private double latprjcField;
		private double feastField;
		private double fnorthField;

		#region Property
		public double heightpt
		{
			get
			{
				return this.heightptField;
			}
			set
			{
				this.heightptField = value;
			}
		}

		public double longpc
		{
			get
			{
				return this.longpcField;
			}
			set
			{
				this.longpcField = value;
			}
		}

		public double latprjc
		{
			get
			{
				return this.latprjcField;
			}
			set
			{
				this.latprjcField = value;
			}
		}

		public double feast
		{
			get
			{
				return this.feastField;
			}
			set
			{
				this.feastField = value;
			}
		}

		public double fnorth
		{
			get
			{
				return this.fnorthField;
			}
			set
			{
				this.fnorthField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("gnomonic", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class gnomonicBindType
	{
		private double longpcField;
		private double latprjcField;
		private double feastField;
		private double fnorthField;

		#region Property
		public double longpc
		{
			get
			{
				return this.longpcField;
			}
			set
			{
				this.longpcField = value;
			}
		}

		public double latprjc
		{
			get
			{
				return this.latprjcField;
			}
			set
			{
				this.latprjcField = value;
			}
		}

		public double feast
		{
			get
			{
				return this.feastField;
			}
			set
			{
				this.feastField = value;
			}
		}

		public double fnorth
		{
			get
			{
				return this.fnorthField;
			}
			set
			{
				this.fnorthField = value;
			}
		}
		#endregion
	}

	[XmlRootAttribute("lamberta", Namespace = "", IsNullable = false)]
	[Serializable]
	[DesignerCategory("code")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	public class lambertaBindType
	{
		private double longpcField;
		private double latprjcField;
		private double feastField;
		private double fnorthField;

		#region Property
		public double longpc
		{
			get
			{
				return this.longpcField;
			}
			set
			{
				this.longpcField = value;
			}
		}

		public double latprjc
		{
			get
			{
				return this.latprjcField;
			}
			set
			{
				this.latprjcField = value;
			}
		}

		public double feast
		{
			get
			{
				return this.feastField;
			}
			set
			{
				this.feastField = value;
			}
		}

		public double fnorth
		{
			get
			{
				return this.fnorthField;
			}
			set
			{
				this.fnorthField = value;
			}
		}
		#endregion
	}

}
