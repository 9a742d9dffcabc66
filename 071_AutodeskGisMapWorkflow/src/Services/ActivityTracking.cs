using System;
using System.Xml.Serialization;
using System.Xml;
using System.Xml.Schema;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.Workflow.Runtime;
using System.Workflow.Runtime.Hosting;
using System.Workflow.Runtime.Tracking;

namespace Autodesk.Gis.Map.Workflow.Services
{
	[Serializable]
	[XmlType(AnonymousType = true, Namespace = "http://tempuri.org/XMLSchema.xsd")]
	[XmlRoot(Namespace = "http://tempuri.org/XMLSchema.xsd", IsNullable = false)]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	public class WorkflowExecution
	{

		private string fileNameField;

		private System.DateTime startField;

		private ActivityExecutionType[] activityExecutionField;

		private System.DateTime endField;

		private string resultField;

		public string FileName
		{
			get
			{
				return this.fileNameField;
			}
			set
			{
				this.fileNameField = value;
			}
		}

		public System.DateTime Start
		{
			get
			{
				return this.startField;
			}
			set
			{
				this.startField = value;
			}
		}

		[XmlElement("ActivityExecution")]
		public ActivityExecutionType[] ActivityExecution
		{
			get
			{
				return this.activityExecutionField;
			}
			set
			{
				this.activityExecutionField = value;
			}
		}

		public System.DateTime End
		{
			get
			{
				return this.endField;
			}
			set
			{
				this.endField = value;
			}
		}

		public string Result
		{
			get
			{
				return this.resultField;
			}
			set
			{
				this.resultField = value;
			}
		}
	}

	[Serializable]
	[XmlType(Namespace = "http://tempuri.org/XMLSchema.xsd")]
	[System.ComponentModel.DesignerCategoryAttribute("code")]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")]
	[System.Diagnostics.DebuggerStepThroughAttribute()]
	public class ActivityExecutionType
	{

		private string workflowFileNameField;

		private string nameField;

		private string idField;

		private string resultField;

		private string descriptionField;

		private string durationField;

		public string WorkflowFileName
		{
			get
			{
				return this.workflowFileNameField;
			}
			set
			{
				this.workflowFileNameField = value;
			}
		}

		public string Name
		{
			get
			{
				return this.nameField;
			}
			set
			{
				this.nameField = value;
			}
		}

		public string ID
		{
			get
			{
				return this.idField;
			}
			set
			{
				this.idField = value;
			}
		}

		public string Result
		{
			get
			{
				return this.resultField;
			}
			set
			{
				this.resultField = value;
			}
		}

		public string Description
		{
			get
			{
				return this.descriptionField;
			}
			set
			{
				this.descriptionField = value;
			}
		}

		public string Duration
		{
			get
			{
				return this.durationField;
			}
			set
			{
				this.durationField = value;
			}
		}
	}
}
