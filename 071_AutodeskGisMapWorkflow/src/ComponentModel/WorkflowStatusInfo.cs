/*
 * Two small data holders for workflow status: WorkflowStatusInfo keeps an id, name, status and
 * creation time as strings plus the workflow instance Guid, and ActivityStatusInfo pairs an
 * activity name with its ActivityExecutionStatus.
 */
using System;
using System.Workflow.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
	public class WorkflowStatusInfo
	{
		#region fields
		private string idValue;
		private string nameValue;
		private string statusValue;
		private string createdDateTimeValue;
		private Guid instanceIdValue;
		#endregion

		#region Constructors
		public WorkflowStatusInfo(string id, string name, string status, string createdDateTime, Guid instanceId)
		{
			this.idValue = id;
			this.nameValue = name;
			this.statusValue = status;
			this.createdDateTimeValue = createdDateTime;
			this.instanceIdValue = instanceId;
		}
		#endregion

		#region Properties.
		/// <summary>
		/// Write-only: the status can be replaced after construction but is never read back through
		/// this class.
		/// </summary>
		public string Status
		{
			set
			{
				this.statusValue = value;
			}
		}
		public Guid InstanceId
		{
			get
			{
				return this.instanceIdValue;
			}
		}
		#endregion
	}
	/// <summary>
	/// Immutable once built; both values come only from the constructor.
	/// </summary>
	public class ActivityStatusInfo
	{
		#region fields
		private string nameValue;
		private ActivityExecutionStatus status;
		#endregion

		#region Constructors
		public ActivityStatusInfo(string name, ActivityExecutionStatus status)
		{
			this.nameValue = name;
			this.status = status;
		}
		#endregion

		#region Properties.
		public string Name
		{
			get
			{
				return this.nameValue;
			}
		}
		public ActivityExecutionStatus Status
		{
			get
			{
				return this.status;
			}
		}
		#endregion
	}
}
