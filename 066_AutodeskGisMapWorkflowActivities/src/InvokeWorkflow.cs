/*
 * Runs another workflow file as a step of this one and waits for it to end. The children run in
 * order: a parallel block asks INestedWorkflowExecutionService to monitor completion, abort and
 * termination for FileName; a code step starts the workflow through MapWorkflowRuntimeService; and
 * a listen step waits for the first of those three notifications or a one-day delay. Abort and
 * termination notifications are turned into exceptions, while completion lets the activity finish
 * normally. SubExecute checks that FileName expands to a non-empty path of an existing file.
 */
using System;
using System.IO;
using System.Drawing;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.ComponentModel.Design;
using System.Workflow.Runtime;
using System.Workflow.Activities;
using System.Workflow.Activities.Rules;

using Autodesk.Gis.Map.Workflow;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Services.Runtime;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    [Description("Invokes another workflow")]
    [ToolboxBitmap(typeof(AddGisLayer), "Resources.run_a_workflow_14x14.ico")]
    [ToolboxItem(typeof(InvokeWorkflowToolboxItem))]
    public class InvokeWorkflow : MapSequence
    {
        /// <summary>
        /// A dependency property, so the ActivityBind paths named "FileName" in InitializeComponent
        /// can bind the monitor calls' workflowFileName parameter to it.
        /// </summary>
        public static DependencyProperty FileNameProperty = DependencyProperty.Register("FileName", typeof(string), typeof(InvokeWorkflow));

        private ParallelActivity parallelActivityCommand;
        private SequenceActivity sequenceActivity3;
        private SequenceActivity sequenceActivity1;
        private SequenceActivity sequenceActivity2;
        private CallExternalMethodActivity RegisterForWorkflowAborted;
        private CallExternalMethodActivity RegisterForWorkflowTerminated;
        private CallExternalMethodActivity RegisterForWorkflowCompleted;
        private CodeActivity SendInvokeWorkflow;
        private DelayActivity HandleNoEventOccurring;
        private HandleExternalEventActivity HandleWorkflowTerminatedNotification;
        private HandleExternalEventActivity HandleWorkflowAbortedNotification;
        private HandleExternalEventActivity HandleWorkflowCompletedNotification;
        private EventDrivenActivity NoEventOccurringListener;
        private EventDrivenActivity WorkflowTerminatedEventListener;
        private EventDrivenActivity WorkflowAbortedEventListener;
        private EventDrivenActivity WorkflowCompletedEventListener;
        private ListenActivity InvokeWorkflowEventListenActivity;

        #region Getter/Setter
        [BindEditorProperty(true, true, true)]
        [BindingRules(typeof(string), "Workflow File Path")]
        [MapWorkflowDescription("WorkflowFilePath"), MapWorkflowDisplayName("FileName"), MapCategory("Required Input Parameters")]
        [FileUIEditorParameters("WorkflowFileFilter", "SelectWorkflowFileToInvoke", false), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string FileName
        {
            get
            {
                return (string)GetValue(FileNameProperty);
            }
            set
            {
                SetValue(FileNameProperty, value);
            }
        }

        /// <summary>
        /// Shows FileName read-only under Information, with InvokeWorkflowPreviewEditor as its
        /// editor.
        /// </summary>
        [MapWorkflowDescription("PreviewWorkflow"), LocalizedDisplayName("Preview"), MapCategory("Information"), ReadOnly(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Browsable(true)]
        [Editor(typeof(InvokeWorkflowPreviewEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public string Preview
        {
            get
            {
                return FileName;
            }
        }
        #endregion

        public InvokeWorkflow()
        {
            InitializeComponent();

            // Only DisplayName is localized; Name stays "InvokeWorkflow", which the ActivityBinds
            // and correlation token owners refer to.
            this.DisplayName = LocalizedStrings.GetString("InvokeAnotherWorkflow");
        }

        /// <summary>
        /// CanModifyActivities must be true while children are added and is set back to false at
        /// the end. Each monitor call passes FileName and this activity's Name as "token". Each
        /// monitor call shares its own correlation token with one event handler, so each handler is
        /// paired with the registration that used the same token. The delay branch uses
        /// TimeSpan(1,0,0,0,0), which is one day, so the listen step ends after a day even if no
        /// notification arrives.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            CorrelationToken terminatedToken = new CorrelationToken();
            CorrelationToken abortedToken = new CorrelationToken();
            CorrelationToken completedToken = new CorrelationToken();
            ActivityBind terminatedFileNameBind = new ActivityBind();
            WorkflowParameterBinding terminatedFileNameBinding = new WorkflowParameterBinding();
            ActivityBind terminatedNameBind = new ActivityBind();
            WorkflowParameterBinding terminatedTokenBinding = new WorkflowParameterBinding();
            ActivityBind abortedFileNameBind = new ActivityBind();
            WorkflowParameterBinding abortedFileNameBinding = new WorkflowParameterBinding();
            ActivityBind abortedNameBind = new ActivityBind();
            WorkflowParameterBinding abortedTokenBinding = new WorkflowParameterBinding();
            ActivityBind completedFileNameBind = new ActivityBind();
            WorkflowParameterBinding completedFileNameBinding = new WorkflowParameterBinding();
            ActivityBind completedNameBind = new ActivityBind();
            WorkflowParameterBinding completedTokenBinding = new WorkflowParameterBinding();
            this.HandleNoEventOccurring = new DelayActivity();
            this.HandleWorkflowTerminatedNotification = new HandleExternalEventActivity();
            this.HandleWorkflowAbortedNotification = new HandleExternalEventActivity();
            this.HandleWorkflowCompletedNotification = new HandleExternalEventActivity();
            this.RegisterForWorkflowTerminated = new CallExternalMethodActivity();
            this.RegisterForWorkflowAborted = new CallExternalMethodActivity();
            this.RegisterForWorkflowCompleted = new CallExternalMethodActivity();
            this.NoEventOccurringListener = new EventDrivenActivity();
            this.WorkflowTerminatedEventListener = new EventDrivenActivity();
            this.WorkflowAbortedEventListener = new EventDrivenActivity();
            this.WorkflowCompletedEventListener = new EventDrivenActivity();
            this.sequenceActivity3 = new SequenceActivity();
            this.sequenceActivity1 = new SequenceActivity();
            this.sequenceActivity2 = new SequenceActivity();
            this.InvokeWorkflowEventListenActivity = new ListenActivity();
            this.SendInvokeWorkflow = new CodeActivity();
            this.parallelActivityCommand = new ParallelActivity();
            //
            // HandleNoEventOccurring
            //
            this.HandleNoEventOccurring.Name = "HandleNoEventOccurring";
            this.HandleNoEventOccurring.TimeoutDuration = new TimeSpan(1, 0, 0, 0, 0);
            //
            // HandleWorkflowTerminatedNotification
            //
            terminatedToken.Name = "token1";
            terminatedToken.OwnerActivityName = "InvokeWorkflow";
            this.HandleWorkflowTerminatedNotification.CorrelationToken = terminatedToken;
            this.HandleWorkflowTerminatedNotification.EventName = "WorkflowTerminated";
            this.HandleWorkflowTerminatedNotification.InterfaceType = typeof(INestedWorkflowExecutionService);
            this.HandleWorkflowTerminatedNotification.Name = "HandleWorkflowTerminatedNotification";
            this.HandleWorkflowTerminatedNotification.Invoked += new EventHandler<ExternalDataEventArgs>(this.OnWorkflowTerminated);
            //
            // HandleWorkflowAbortedNotification
            //
            abortedToken.Name = "token2";
            abortedToken.OwnerActivityName = "InvokeWorkflow";
            this.HandleWorkflowAbortedNotification.CorrelationToken = abortedToken;
            this.HandleWorkflowAbortedNotification.EventName = "WorkflowAborted";
            this.HandleWorkflowAbortedNotification.InterfaceType = typeof(INestedWorkflowExecutionService);
            this.HandleWorkflowAbortedNotification.Name = "HandleWorkflowAbortedNotification";
            this.HandleWorkflowAbortedNotification.Invoked += new EventHandler<ExternalDataEventArgs>(this.OnWorkflowAborted);
            //
            // HandleWorkflowCompletedNotification
            //
            completedToken.Name = "token3";
            completedToken.OwnerActivityName = "InvokeWorkflow";
            this.HandleWorkflowCompletedNotification.CorrelationToken = completedToken;
            this.HandleWorkflowCompletedNotification.EventName = "WorkflowCompleted";
            this.HandleWorkflowCompletedNotification.InterfaceType = typeof(INestedWorkflowExecutionService);
            this.HandleWorkflowCompletedNotification.Name = "HandleWorkflowCompletedNotification";
            this.HandleWorkflowCompletedNotification.Invoked += new EventHandler<ExternalDataEventArgs>(this.OnWorkflowCompleted);
            //
            // RegisterForWorkflowTerminated
            //
            this.RegisterForWorkflowTerminated.CorrelationToken = terminatedToken;
            this.RegisterForWorkflowTerminated.InterfaceType = typeof(INestedWorkflowExecutionService);
            this.RegisterForWorkflowTerminated.MethodName = "MonitorWorkflowTerminated";
            this.RegisterForWorkflowTerminated.Name = "RegisterForWorkflowTerminated";
            terminatedFileNameBind.Name = "InvokeWorkflow";
            terminatedFileNameBind.Path = "FileName";
            terminatedFileNameBinding.ParameterName = "workflowFileName";
            terminatedFileNameBinding.SetBinding(WorkflowParameterBinding.ValueProperty, terminatedFileNameBind);
            terminatedNameBind.Name = "InvokeWorkflow";
            terminatedNameBind.Path = "Name";
            terminatedTokenBinding.ParameterName = "token";
            terminatedTokenBinding.SetBinding(WorkflowParameterBinding.ValueProperty, terminatedNameBind);
            this.RegisterForWorkflowTerminated.ParameterBindings.Add(terminatedFileNameBinding);
            this.RegisterForWorkflowTerminated.ParameterBindings.Add(terminatedTokenBinding);
            //
            // RegisterForWorkflowAborted
            //
            this.RegisterForWorkflowAborted.CorrelationToken = abortedToken;
            this.RegisterForWorkflowAborted.InterfaceType = typeof(INestedWorkflowExecutionService);
            this.RegisterForWorkflowAborted.MethodName = "MonitorWorkflowAborted";
            this.RegisterForWorkflowAborted.Name = "RegisterForWorkflowAborted";
            abortedFileNameBind.Name = "InvokeWorkflow";
            abortedFileNameBind.Path = "FileName";
            abortedFileNameBinding.ParameterName = "workflowFileName";
            abortedFileNameBinding.SetBinding(WorkflowParameterBinding.ValueProperty, abortedFileNameBind);
            abortedNameBind.Name = "InvokeWorkflow";
            abortedNameBind.Path = "Name";
            abortedTokenBinding.ParameterName = "token";
            abortedTokenBinding.SetBinding(WorkflowParameterBinding.ValueProperty, abortedNameBind);
            this.RegisterForWorkflowAborted.ParameterBindings.Add(abortedFileNameBinding);
            this.RegisterForWorkflowAborted.ParameterBindings.Add(abortedTokenBinding);
            //
            // RegisterForWorkflowCompleted
            //
            this.RegisterForWorkflowCompleted.CorrelationToken = completedToken;
            this.RegisterForWorkflowCompleted.InterfaceType = typeof(INestedWorkflowExecutionService);
            this.RegisterForWorkflowCompleted.MethodName = "MonitorWorkflowCompleted";
            this.RegisterForWorkflowCompleted.Name = "RegisterForWorkflowCompleted";
            completedFileNameBind.Name = "InvokeWorkflow";
            completedFileNameBind.Path = "FileName";
            completedFileNameBinding.ParameterName = "workflowFileName";
            completedFileNameBinding.SetBinding(WorkflowParameterBinding.ValueProperty, completedFileNameBind);
            completedNameBind.Name = "InvokeWorkflow";
            completedNameBind.Path = "Name";
            completedTokenBinding.ParameterName = "token";
            completedTokenBinding.SetBinding(WorkflowParameterBinding.ValueProperty, completedNameBind);
            this.RegisterForWorkflowCompleted.ParameterBindings.Add(completedFileNameBinding);
            this.RegisterForWorkflowCompleted.ParameterBindings.Add(completedTokenBinding);
            //
            // event listeners
            //
            this.NoEventOccurringListener.Activities.Add(this.HandleNoEventOccurring);
            this.NoEventOccurringListener.Name = "eventDrivenActivity4";
            this.WorkflowTerminatedEventListener.Activities.Add(this.HandleWorkflowTerminatedNotification);
            this.WorkflowTerminatedEventListener.Name = "eventDrivenActivity3";
            this.WorkflowAbortedEventListener.Activities.Add(this.HandleWorkflowAbortedNotification);
            this.WorkflowAbortedEventListener.Name = "eventDrivenActivity2";
            this.WorkflowCompletedEventListener.Activities.Add(this.HandleWorkflowCompletedNotification);
            this.WorkflowCompletedEventListener.Name = "eventDrivenActivity1";
            //
            // registration sequences
            //
            this.sequenceActivity3.Activities.Add(this.RegisterForWorkflowTerminated);
            this.sequenceActivity3.Name = "sequenceActivity3";
            this.sequenceActivity1.Activities.Add(this.RegisterForWorkflowAborted);
            this.sequenceActivity1.Name = "sequenceActivity1";
            this.sequenceActivity2.Activities.Add(this.RegisterForWorkflowCompleted);
            this.sequenceActivity2.Name = "sequenceActivity2";
            //
            // InvokeWorkflowEventListenActivity
            //
            this.InvokeWorkflowEventListenActivity.Activities.Add(this.WorkflowCompletedEventListener);
            this.InvokeWorkflowEventListenActivity.Activities.Add(this.WorkflowAbortedEventListener);
            this.InvokeWorkflowEventListenActivity.Activities.Add(this.WorkflowTerminatedEventListener);
            this.InvokeWorkflowEventListenActivity.Activities.Add(this.NoEventOccurringListener);
            this.InvokeWorkflowEventListenActivity.Name = "listenActivity1";
            //
            // SendInvokeWorkflow
            //
            this.SendInvokeWorkflow.Name = "SendInvokeWorkflow";
            this.SendInvokeWorkflow.ExecuteCode += new EventHandler(this.OnMainExecute);
            //
            // parallelActivityCommand
            //
            this.parallelActivityCommand.Activities.Add(this.sequenceActivity2);
            this.parallelActivityCommand.Activities.Add(this.sequenceActivity1);
            this.parallelActivityCommand.Activities.Add(this.sequenceActivity3);
            this.parallelActivityCommand.Name = "parallelActivity1";
            //
            // InvokeWorkflow
            //
            this.Activities.Add(this.parallelActivityCommand);
            this.Activities.Add(this.SendInvokeWorkflow);
            this.Activities.Add(this.InvokeWorkflowEventListenActivity);
            this.Name = "InvokeWorkflow";
            this.CanModifyActivities = false;
        }

        /// <summary>
        /// Environment variables are expanded first; for example "%TEMP%\a.xml" becomes the full
        /// temp folder path. The second argument to RunWorkflow is passed as null.
        /// </summary>
        private void OnMainExecute(object sender, EventArgs e)
        {
            string workflowPath = Environment.ExpandEnvironmentVariables(FileName);
            Autodesk.Gis.Map.Workflow.Services.Runtime.MapWorkflowRuntimeService.GetInstance().RunWorkflow(workflowPath, null);
        }

        /// <summary>
        /// Nothing to do here: receiving the event ends the listen branch, and the activity then
        /// finishes normally.
        /// </summary>
        private void OnWorkflowCompleted(object sender, ExternalDataEventArgs e)
        {
            return;
        }

        private void OnWorkflowTerminated(object sender, ExternalDataEventArgs e)
        {
            // With event data, the message is "-", the file name, a line break, then the data's
            // text; otherwise a localized message is used.
            NestedWorkflowEventArgs nestedWorkflowEventArgs = e as NestedWorkflowEventArgs;
            if ((nestedWorkflowEventArgs != null) && (nestedWorkflowEventArgs.EventData != null))
            {
                throw new ApplicationException(string.Format("-{0}:\r\n{1}", nestedWorkflowEventArgs.WorkflowFileName, nestedWorkflowEventArgs.EventData.ToString()));
            }
            else
            {
                throw new ApplicationException(LocalizedStrings.GetString("WorkflowInstanceCompleted"));
            }
        }

        /// <summary>
        /// An abort of the nested workflow is reported as a user cancellation.
        /// </summary>
        private void OnWorkflowAborted(object sender, ExternalDataEventArgs e)
        {
            throw new ApplicationException(LocalizedStrings.GetString("UserCancelled"));
        }

        #region Validation
        protected override void InitializeValidation()
        {
            // The list is cleared first, so calling this again does not add duplicate items.
            validationInfo.RequiredProperties.Clear();
            // FileName is required only when it is not prompted for at run time.
            if (!PromptAtRuntime)
            {
                ActivityValidationItems items = new ActivityValidationItems();
                items.Items.Add(new ActivityValidationItem("FileName", typeof(string), LocalizedStrings.GetString("WorkflowFileNotSet")));
                validationInfo.RequiredProperties.Add(items);
            }
            base.InitializeValidation();
        }
        #endregion

        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // A null FileName becomes empty, so the expansion does not throw and the empty check
            // below reports it.
            string filename = Environment.ExpandEnvironmentVariables(FileName ?? string.Empty);

            // check if it's an empty filename
            if (String.IsNullOrEmpty(filename))
            {
                throw new ApplicationException(String.Format(LocalizedStrings.GetString("EmptyFileNameInRunAWorkflow")));
            }

            // check if it's an valid filename
            if (File.Exists(filename) == false)
            {
                // The message shows the expanded path, not the raw value with its variables.
                throw new ApplicationException(string.Format(LocalizedStrings.GetString("FileDoesntExistText"), filename));
            }
        }
    }
}
