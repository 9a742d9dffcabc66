/*
 * Lets a running workflow watch for another workflow completing, terminating or aborting, and
 * turns that runtime notification into a NestedWorkflowEventArgs event tagged with a workflow file
 * name and a caller token. Each Monitor call records the calling instance id and builds a
 * CommandHandler, which hooks the matching event on the MapWorkflowRuntimeService singleton and
 * registers its delegate with the base service under event name, file name and token. When the
 * runtime fires, the handler drops all registrations for that file and token, raises the public
 * event through RaiseEvent, then rewires the runtime events from GetLastHandler.
 */
using System;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.Runtime;
using Autodesk.Gis.Map.Workflow.Services.Runtime;

namespace Autodesk.Gis.Map.Workflow.Services
{
	public class NestedWorkflowExecutionService : BaseDataExchangeService, INestedWorkflowExecutionService
	{
		/// <summary>
		/// Event that occurs when a nested workflow completes
		/// </summary>
		public event EventHandler<NestedWorkflowEventArgs> WorkflowCompleted;
		/// <summary>
		/// Event that occurs when a nested workflow terminates
		/// </summary>
		public event EventHandler<NestedWorkflowEventArgs> WorkflowTerminated;
		/// <summary>
		/// Event that occurs when a nested workflow is aborted
		/// </summary>
		public event EventHandler<NestedWorkflowEventArgs> WorkflowAborted;
		/// <summary>
		/// Nothing stores an instance of this class; it stays reachable only through the delegate
		/// attached to the runtime event and kept by the base service.
		/// </summary>
		private class CommandHandler
		{
			private BaseDataExchangeService service;
			private string workflowFileName = string.Empty;
			private string token = string.Empty;
			private string eventName = string.Empty;

			#region constructor
			public CommandHandler(BaseDataExchangeService service, string eventName, string workflowFileName, string token)
			{
				this.service = service;
				this.eventName = eventName;
				this.workflowFileName = workflowFileName;
				this.token = token;
				// Before the new delegate is attached, the one GetLastHandler reports for this
				// event is detached from the runtime, so the runtime event carries the new handler
				// in place of the earlier one.
				Delegate lastHandler = service.GetLastHandler(eventName);
				Delegate addingOn = null;
				if (NestedWorkflowExecutionService.workflowCompletedEventName == eventName)
				{
					EventHandler<WorkflowCompletedEventArgs> handler = new EventHandler<WorkflowCompletedEventArgs>(HandleCommand<WorkflowCompletedEventArgs>);
					if (lastHandler != null)
						MapWorkflowRuntimeService.GetInstance().WorkflowCompleted -= lastHandler as EventHandler<WorkflowCompletedEventArgs>;
					MapWorkflowRuntimeService.GetInstance().WorkflowCompleted += handler;
					addingOn = handler;
				}
				else if (NestedWorkflowExecutionService.workflowTerminatedEventName == eventName)
				{
					EventHandler<WorkflowTerminatedEventArgs> handler = new EventHandler<WorkflowTerminatedEventArgs>(HandleCommand<WorkflowTerminatedEventArgs>);
					if (lastHandler != null)
						MapWorkflowRuntimeService.GetInstance().WorkflowTerminated -= lastHandler as EventHandler<WorkflowTerminatedEventArgs>;
					MapWorkflowRuntimeService.GetInstance().WorkflowTerminated += handler;
					addingOn = handler;
				}
				else if (NestedWorkflowExecutionService.workflowAbortedEventName == eventName)
				{
					EventHandler<WorkflowEventArgs> handler = new EventHandler<WorkflowEventArgs>(HandleCommand<WorkflowEventArgs>);
					if (lastHandler != null)
						MapWorkflowRuntimeService.GetInstance().WorkflowAborted -= lastHandler as EventHandler<WorkflowEventArgs>;
					MapWorkflowRuntimeService.GetInstance().WorkflowAborted += handler;
					addingOn = handler;
				}
				service.AddHandler(eventName, workflowFileName, token, addingOn);
			}
			#endregion

			#region event handler method
			/// <summary>
			/// Generic so one method fits all three runtime event signatures; the sender is ignored
			/// and e reaches RaiseEvent only as EventArgs.
			/// </summary>
			void HandleCommand<T>(object sender, T e)
			{
				// Removing first drops the completed, terminated and aborted entries for this file
				// and token together, whichever of them actually fired.
				service.RemoveHandlers(workflowFileName, token);
				service.RaiseEvent(eventName, workflowFileName, token, e as EventArgs);

				// For each event the delegate GetLastHandler now reports is re-attached; the -=
				// before += keeps it from being attached twice if it is still subscribed, and
				// attaches it if it is not.
				Delegate lastHandler;
				lastHandler = service.GetLastHandler(workflowCompletedEventName);
				if (lastHandler != null)
				{
					MapWorkflowRuntimeService.GetInstance().WorkflowCompleted -= lastHandler as EventHandler<WorkflowCompletedEventArgs>;
					MapWorkflowRuntimeService.GetInstance().WorkflowCompleted += lastHandler as EventHandler<WorkflowCompletedEventArgs>;
				}
				lastHandler = service.GetLastHandler(workflowTerminatedEventName);
				if (lastHandler != null)
				{
					MapWorkflowRuntimeService.GetInstance().WorkflowTerminated -= lastHandler as EventHandler<WorkflowTerminatedEventArgs>;
					MapWorkflowRuntimeService.GetInstance().WorkflowTerminated += lastHandler as EventHandler<WorkflowTerminatedEventArgs>;
				}
				lastHandler = service.GetLastHandler(workflowAbortedEventName);
				if (lastHandler != null)
				{
					MapWorkflowRuntimeService.GetInstance().WorkflowAborted -= lastHandler as EventHandler<WorkflowEventArgs>;
					MapWorkflowRuntimeService.GetInstance().WorkflowAborted += lastHandler as EventHandler<WorkflowEventArgs>;
				}
			}
			#endregion
		}

		#region field
		/// <summary>
		/// These strings are both the keys for the base service's handler bookkeeping and the
		/// selector for which runtime event to hook; comparisons elsewhere match them by value.
		/// </summary>
		private static readonly string workflowCompletedEventName = "Workflow Completed";
		private static readonly string workflowTerminatedEventName = "Workflow Terminated";
		private static readonly string workflowAbortedEventName = "Workflow Aborted";
		#endregion

		#region Override
		/// <summary>
		/// One payload and token pair is removed under all three event names, so a single call
		/// clears every kind of monitoring for that file and token.
		/// </summary>
		public override void RemoveHandlers(string payload, string token)
		{
			base.RemoveHandlers(new string[] { workflowCompletedEventName, workflowTerminatedEventName, workflowAbortedEventName }, payload, token);
		}
		/// <summary>
		/// Maps an event name back to the runtime event its delegate was attached to; names other
		/// than the three constants do nothing.
		/// </summary>
		protected override void UnsubscribeHandler(string eventName, Delegate handler)
		{
			MapWorkflowRuntimeService service = MapWorkflowRuntimeService.GetInstance();

			if (workflowCompletedEventName == eventName)
				service.WorkflowCompleted -= handler as EventHandler<WorkflowCompletedEventArgs>;
			else if (workflowTerminatedEventName == eventName)
				service.WorkflowTerminated -= handler as EventHandler<WorkflowTerminatedEventArgs>;
			else if (workflowAbortedEventName == eventName)
				service.WorkflowAborted -= handler as EventHandler<WorkflowEventArgs>;
		}
		#endregion

		#region method
		public void MonitorWorkflowCompleted(string workflowFileName, string token)
		{
			// The calling instance id is pushed only when it differs from
			// CurrentWorkflowInstanceId; RaiseEvent later reads that id and pops once per
			// notification.
			if (this.CurrentWorkflowInstanceId.CompareTo(WorkflowEnvironment.WorkflowInstanceId) != 0)
				this.workflowInstanceIds.Push(WorkflowEnvironment.WorkflowInstanceId);
			new CommandHandler(this, workflowCompletedEventName, workflowFileName, token);
		}

		public void MonitorWorkflowTerminated(string workflowFileName, string token)
		{
			if (this.CurrentWorkflowInstanceId.CompareTo(WorkflowEnvironment.WorkflowInstanceId) != 0)
				this.workflowInstanceIds.Push(WorkflowEnvironment.WorkflowInstanceId);
			new CommandHandler(this, workflowTerminatedEventName, workflowFileName, token);
		}

		public void MonitorWorkflowAborted(string workflowFileName, string token)
		{
			if (this.CurrentWorkflowInstanceId.CompareTo(WorkflowEnvironment.WorkflowInstanceId) != 0)
				this.workflowInstanceIds.Push(WorkflowEnvironment.WorkflowInstanceId);
			new CommandHandler(this, workflowAbortedEventName, workflowFileName, token);
		}

		public override void RaiseEvent(string eventName, string workflowFileName, string token, EventArgs e)
		{
			// The args take CurrentWorkflowInstanceId before PopWorkflowInstance runs, so they
			// name the instance that was current when the notification arrived, not the one after
			// the pop.
			NestedWorkflowEventArgs args = new NestedWorkflowEventArgs(this.CurrentWorkflowInstanceId, workflowFileName, token);
			this.PopWorkflowInstance();

			// Each public event is raised with a null sender and only when it has subscribers.
			if (NestedWorkflowExecutionService.workflowCompletedEventName == eventName && this.WorkflowCompleted != null)
				this.WorkflowCompleted(null, args);
			if (NestedWorkflowExecutionService.workflowTerminatedEventName == eventName && this.WorkflowTerminated != null)
			{
				// Only termination adds data: the exception message when the runtime supplied an
				// exception; otherwise EventData stays as constructed.
				WorkflowTerminatedEventArgs eventData = e as WorkflowTerminatedEventArgs;
				if (eventData != null && eventData.Exception != null)
					args.EventData = eventData.Exception.Message;
				this.WorkflowTerminated(null, args);
			}
			if (NestedWorkflowExecutionService.workflowAbortedEventName == eventName && this.WorkflowAborted != null)
				this.WorkflowAborted(null, args);
		}

		#endregion
	}
}
