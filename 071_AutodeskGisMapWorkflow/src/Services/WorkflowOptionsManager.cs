/*
 * Holds one process-wide IWorkflowOptions, created on first Instance access and starting as a
 * default that names SequentialWorkflowActivity as the workflow type and three files in the
 * application base directory.
 */
using System;

using System.Workflow.Activities;

namespace Autodesk.Gis.Map.Workflow.Services
{
	public sealed class WorkflowOptionsManager
	{
		private static WorkflowOptionsManager instance = null;
		private IWorkflowOptions options = null;

		/// <summary>
		/// Paths are combined with AppDomain.CurrentDomain.BaseDirectory when the object is built,
		/// so they follow the directory of the running host rather than the current working
		/// directory.
		/// </summary>
		private class DefaultWorkflowOptions : IWorkflowOptions
		{
			private Type workflowType = typeof(SequentialWorkflowActivity);
			private string applicationActivitiesFile = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WorkflowSystemActivitiesToolbox.xml");
			private string workflowServicesFile = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Autodesk.Map.Workflow.Services.dll.config");
			private string externalDataExchangeServicesFile = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Autodesk.Map.Workflow.Services.dll.external_data_exchange.config");

			internal DefaultWorkflowOptions() { }

			public Type WorkflowType
			{
				get
				{
					return this.workflowType;
				}
				set
				{
					this.workflowType = value;
				}
			}
			public String ApplicationActivitiesFile
			{
				get
				{
					return this.applicationActivitiesFile;
				}
				set
				{
					this.applicationActivitiesFile = value;
				}
			}
			public String WorkflowServicesFile
			{
				get
				{
					return this.workflowServicesFile;
				}
				set
				{
					this.workflowServicesFile = value;
				}
			}

			public String ExternalDataExchangeServicesFile
			{
				get
				{
					return this.externalDataExchangeServicesFile;
				}
				set
				{
					this.externalDataExchangeServicesFile = value;
				}
			}
		}
		/// <summary>
		/// Private so Instance is the only way to obtain a manager; a new manager always starts
		/// with fresh defaults.
		/// </summary>
		private WorkflowOptionsManager()
		{
			this.options = new DefaultWorkflowOptions();
		}
		public static WorkflowOptionsManager Instance
		{
			get
			{
				if (instance == null)
				{
					instance = new WorkflowOptionsManager();
				}
				return instance;
			}
		}
		public IWorkflowOptions Options
		{
			get
			{
				return this.options;
			}
			// Accepts any value, including null, and replaces the whole options object for every
			// later reader of Instance.Options.
			set
			{
				this.options = value;
			}
		}
	}
}
