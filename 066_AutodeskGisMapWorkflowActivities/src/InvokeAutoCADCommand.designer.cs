namespace Autodesk.Gis.Map.Workflow.Activities
{
    using Autodesk.AutoCAD.Interop;
    using Autodesk.Gis.Map.Workflow.ComponentModel;
    using Autodesk.Gis.Map.Workflow.Resource;
    using Autodesk.Gis.Map.Workflow.Services;
    using Autodesk.AutoCAD.ApplicationServices;
    using System;
    using System.ComponentModel;
    using System.Workflow.Activities;
    using System.Workflow.ComponentModel;
    using System.Workflow.Runtime;

    partial class InvokeAutoCADCommand
    {
        #region Designer generated code

        /// <summary>
        /// This method is required for Visual Studio support.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            System.Workflow.Runtime.CorrelationToken commandToken2 = new System.Workflow.Runtime.CorrelationToken();
            System.Workflow.Runtime.CorrelationToken commandToken1 = new System.Workflow.Runtime.CorrelationToken();
            System.Workflow.Runtime.CorrelationToken commandToken3 = new System.Workflow.Runtime.CorrelationToken();
            System.Workflow.Runtime.CorrelationToken commandToken4 = new System.Workflow.Runtime.CorrelationToken();
            System.Workflow.Runtime.CorrelationToken commandToken5 = new System.Workflow.Runtime.CorrelationToken();
            System.Workflow.ComponentModel.ActivityBind activitybind5 = new System.Workflow.ComponentModel.ActivityBind();
            System.Workflow.ComponentModel.WorkflowParameterBinding workflowparameterbinding5 = new System.Workflow.ComponentModel.WorkflowParameterBinding();
            System.Workflow.ComponentModel.ActivityBind activitybind6 = new System.Workflow.ComponentModel.ActivityBind();
            System.Workflow.ComponentModel.WorkflowParameterBinding workflowparameterbinding6 = new System.Workflow.ComponentModel.WorkflowParameterBinding();
            System.Workflow.ComponentModel.ActivityBind activitybind7 = new System.Workflow.ComponentModel.ActivityBind();
            System.Workflow.ComponentModel.WorkflowParameterBinding workflowparameterbinding7 = new System.Workflow.ComponentModel.WorkflowParameterBinding();
            System.Workflow.ComponentModel.ActivityBind activitybind8 = new System.Workflow.ComponentModel.ActivityBind();
            System.Workflow.ComponentModel.WorkflowParameterBinding workflowparameterbinding8 = new System.Workflow.ComponentModel.WorkflowParameterBinding();
            System.Workflow.ComponentModel.ActivityBind activitybind9 = new System.Workflow.ComponentModel.ActivityBind();
            System.Workflow.ComponentModel.WorkflowParameterBinding workflowparameterbinding9 = new System.Workflow.ComponentModel.WorkflowParameterBinding();
            System.Workflow.ComponentModel.ActivityBind activitybind10 = new System.Workflow.ComponentModel.ActivityBind();
            System.Workflow.ComponentModel.WorkflowParameterBinding workflowparameterbinding10 = new System.Workflow.ComponentModel.WorkflowParameterBinding();
            System.Workflow.ComponentModel.ActivityBind activitybind1 = new System.Workflow.ComponentModel.ActivityBind();
            System.Workflow.ComponentModel.WorkflowParameterBinding workflowparameterbinding1 = new System.Workflow.ComponentModel.WorkflowParameterBinding();
            System.Workflow.ComponentModel.ActivityBind activitybind2 = new System.Workflow.ComponentModel.ActivityBind();
            System.Workflow.ComponentModel.WorkflowParameterBinding workflowparameterbinding2 = new System.Workflow.ComponentModel.WorkflowParameterBinding();
            this.HandleNoEventOccurring = new System.Workflow.Activities.DelayActivity();
            this.HandleAutoCADCommandFailedNotification = new System.Workflow.Activities.HandleExternalEventActivity();
            this.HandleAutoCADCommandCancelledNotification = new System.Workflow.Activities.HandleExternalEventActivity();
            this.HandleAutoCADCommandEndedNotification = new System.Workflow.Activities.HandleExternalEventActivity();
            this.HandleAutoCADCommandUnknownNotification = new System.Workflow.Activities.HandleExternalEventActivity();
            this.RegisterForCommandFailed = new System.Workflow.Activities.CallExternalMethodActivity();
            this.RegisterForCommandCancelled = new System.Workflow.Activities.CallExternalMethodActivity();
            this.RegisterForCommandEnded = new System.Workflow.Activities.CallExternalMethodActivity();
            this.RegisterForCommandUnknown = new System.Workflow.Activities.CallExternalMethodActivity();
            this.NoEventOccurringListener = new System.Workflow.Activities.EventDrivenActivity();
            this.AutoCADCommandFailedEventListener = new System.Workflow.Activities.EventDrivenActivity();
            this.AutoCADCommandCancelledEventListener = new System.Workflow.Activities.EventDrivenActivity();
            this.AutoCADCommandEndedEventListener = new System.Workflow.Activities.EventDrivenActivity();
            this.AutoCADCommandUnknownEventListener = new System.Workflow.Activities.EventDrivenActivity();
            this.sequenceActivity3 = new System.Workflow.Activities.SequenceActivity();
            this.sequenceActivity1 = new System.Workflow.Activities.SequenceActivity();
            this.sequenceActivity2 = new System.Workflow.Activities.SequenceActivity();
            this.sequenceActivity5 = new System.Workflow.Activities.SequenceActivity();
            this.AutoCADCommandEventListenActivity = new System.Workflow.Activities.ListenActivity();
            this.SendAutoCADCommand = new System.Workflow.Activities.CodeActivity();
            this.parallelActivityCommand = new System.Workflow.Activities.ParallelActivity();
            // 
            // HandleNoEventOccurring
            // 
            this.HandleNoEventOccurring.Name = "HandleNoEventOccurring";
            this.HandleNoEventOccurring.TimeoutDuration = new System.TimeSpan(1, 0, 0, 0, 0);
            // 
            // commandToken1
            // 
            commandToken1.Name = "commandToken1";
            commandToken1.OwnerActivityName = "InvokeAutoCADCommand";
            // 
            // HandleAutoCADCommandFailedNotification
            // 
            this.HandleAutoCADCommandFailedNotification.CorrelationToken = commandToken1;
            this.HandleAutoCADCommandFailedNotification.EventName = "AutoCADCommandFailed";
            this.HandleAutoCADCommandFailedNotification.InterfaceType = typeof(global::Autodesk.Gis.Map.Workflow.Services.IAutoCADCommandService);
            this.HandleAutoCADCommandFailedNotification.Name = "HandleAutoCADCommandFailedNotification";
            this.HandleAutoCADCommandFailedNotification.Invoked += new System.EventHandler<System.Workflow.Activities.ExternalDataEventArgs>(this.AutoCADCommandFailed);
            // 
            // commandToken2
            // 
            commandToken2.Name = "commandToken2";
            commandToken2.OwnerActivityName = "InvokeAutoCADCommand";
            // 
            // HandleAutoCADCommandCancelledNotification
            // 
            this.HandleAutoCADCommandCancelledNotification.CorrelationToken = commandToken2;
            this.HandleAutoCADCommandCancelledNotification.EventName = "AutoCADCommandCancelled";
            this.HandleAutoCADCommandCancelledNotification.InterfaceType = typeof(global::Autodesk.Gis.Map.Workflow.Services.IAutoCADCommandService);
            this.HandleAutoCADCommandCancelledNotification.Name = "HandleAutoCADCommandCancelledNotification";
            this.HandleAutoCADCommandCancelledNotification.Invoked += new System.EventHandler<System.Workflow.Activities.ExternalDataEventArgs>(this.AutoCADCommandCancelled);
            // 
            // commandToken3
            // 
            commandToken3.Name = "commandToken3";
            commandToken3.OwnerActivityName = "InvokeAutoCADCommand";
            // 
            // HandleAutoCADCommandEndedNotification
            // 
            this.HandleAutoCADCommandEndedNotification.CorrelationToken = commandToken3;
            this.HandleAutoCADCommandEndedNotification.EventName = "AutoCADCommandEnded";
            this.HandleAutoCADCommandEndedNotification.InterfaceType = typeof(global::Autodesk.Gis.Map.Workflow.Services.IAutoCADCommandService);
            this.HandleAutoCADCommandEndedNotification.Name = "HandleAutoCADCommandEndedNotification";
            this.HandleAutoCADCommandEndedNotification.Invoked += new System.EventHandler<System.Workflow.Activities.ExternalDataEventArgs>(this.AutoCADCommandEnded);
            // 
            // commandToken5
            // 
            commandToken5.Name = "commandToken5";
            commandToken5.OwnerActivityName = "InvokeAutoCADCommand";
            // 
            // HandleAutoCADCommandUnknownNotification
            // 
            this.HandleAutoCADCommandUnknownNotification.CorrelationToken = commandToken5;
            this.HandleAutoCADCommandUnknownNotification.EventName = "AutoCADCommandUnknown";
            this.HandleAutoCADCommandUnknownNotification.InterfaceType = typeof(global::Autodesk.Gis.Map.Workflow.Services.IAutoCADCommandService);
            this.HandleAutoCADCommandUnknownNotification.Name = "HandleAutoCADCommandUnknownNotification";
            this.HandleAutoCADCommandUnknownNotification.Invoked += new System.EventHandler<System.Workflow.Activities.ExternalDataEventArgs>(this.AutoCADCommandUnknown);
            // 
            // RegisterForCommandFailed
            // 
            this.RegisterForCommandFailed.CorrelationToken = commandToken1;
            this.RegisterForCommandFailed.InterfaceType = typeof(global::Autodesk.Gis.Map.Workflow.Services.IAutoCADCommandService);
            this.RegisterForCommandFailed.MethodName = "MonitorAutoCADCommandFailed";
            this.RegisterForCommandFailed.Name = "RegisterForCommandFailed";
            activitybind5.Name = "InvokeAutoCADCommand";
            activitybind5.Path = "Command";
            workflowparameterbinding5.ParameterName = "command";
            workflowparameterbinding5.SetBinding(System.Workflow.ComponentModel.WorkflowParameterBinding.ValueProperty, ((System.Workflow.ComponentModel.ActivityBind)(activitybind5)));
            activitybind6.Name = "InvokeAutoCADCommand";
            activitybind6.Path = "Name";
            workflowparameterbinding6.ParameterName = "commandToken";
            workflowparameterbinding6.SetBinding(System.Workflow.ComponentModel.WorkflowParameterBinding.ValueProperty, ((System.Workflow.ComponentModel.ActivityBind)(activitybind6)));
            this.RegisterForCommandFailed.ParameterBindings.Add(workflowparameterbinding5);
            this.RegisterForCommandFailed.ParameterBindings.Add(workflowparameterbinding6);
            // 
            // RegisterForCommandCancelled
            // 
            this.RegisterForCommandCancelled.CorrelationToken = commandToken2;
            this.RegisterForCommandCancelled.InterfaceType = typeof(global::Autodesk.Gis.Map.Workflow.Services.IAutoCADCommandService);
            this.RegisterForCommandCancelled.MethodName = "MonitorAutoCADCommandCancelled";
            this.RegisterForCommandCancelled.Name = "RegisterForCommandCancelled";
            activitybind7.Name = "InvokeAutoCADCommand";
            activitybind7.Path = "Command";
            workflowparameterbinding7.ParameterName = "command";
            workflowparameterbinding7.SetBinding(System.Workflow.ComponentModel.WorkflowParameterBinding.ValueProperty, ((System.Workflow.ComponentModel.ActivityBind)(activitybind7)));
            activitybind8.Name = "InvokeAutoCADCommand";
            activitybind8.Path = "Name";
            workflowparameterbinding8.ParameterName = "commandToken";
            workflowparameterbinding8.SetBinding(System.Workflow.ComponentModel.WorkflowParameterBinding.ValueProperty, ((System.Workflow.ComponentModel.ActivityBind)(activitybind8)));
            this.RegisterForCommandCancelled.ParameterBindings.Add(workflowparameterbinding7);
            this.RegisterForCommandCancelled.ParameterBindings.Add(workflowparameterbinding8);
            // 
            // RegisterForCommandEnded
            // 
            this.RegisterForCommandEnded.CorrelationToken = commandToken3;
            this.RegisterForCommandEnded.InterfaceType = typeof(global::Autodesk.Gis.Map.Workflow.Services.IAutoCADCommandService);
            this.RegisterForCommandEnded.MethodName = "MonitorAutoCADCommandEnded";
            this.RegisterForCommandEnded.Name = "RegisterForCommandEnded";
            activitybind9.Name = "InvokeAutoCADCommand";
            activitybind9.Path = "Command";
            workflowparameterbinding9.ParameterName = "command";
            workflowparameterbinding9.SetBinding(System.Workflow.ComponentModel.WorkflowParameterBinding.ValueProperty, ((System.Workflow.ComponentModel.ActivityBind)(activitybind9)));
            activitybind10.Name = "InvokeAutoCADCommand";
            activitybind10.Path = "Name";
            workflowparameterbinding10.ParameterName = "commandToken";
            workflowparameterbinding10.SetBinding(System.Workflow.ComponentModel.WorkflowParameterBinding.ValueProperty, ((System.Workflow.ComponentModel.ActivityBind)(activitybind10)));
            this.RegisterForCommandEnded.ParameterBindings.Add(workflowparameterbinding9);
            this.RegisterForCommandEnded.ParameterBindings.Add(workflowparameterbinding10);
            // 
            // RegisterForCommandUnknown
            // 
            this.RegisterForCommandUnknown.CorrelationToken = commandToken5;
            this.RegisterForCommandUnknown.InterfaceType = typeof(global::Autodesk.Gis.Map.Workflow.Services.IAutoCADCommandService);
            this.RegisterForCommandUnknown.MethodName = "MonitorAutoCADCommandUnknown";
            this.RegisterForCommandUnknown.Name = "RegisterForCommandUnknown";
            activitybind1.Name = "InvokeAutoCADCommand";
            activitybind1.Path = "Command";
            workflowparameterbinding1.ParameterName = "command";
            workflowparameterbinding1.SetBinding(System.Workflow.ComponentModel.WorkflowParameterBinding.ValueProperty, ((System.Workflow.ComponentModel.ActivityBind)(activitybind1)));
            activitybind2.Name = "InvokeAutoCADCommand";
            activitybind2.Path = "Name";
            workflowparameterbinding2.ParameterName = "commandToken";
            workflowparameterbinding2.SetBinding(System.Workflow.ComponentModel.WorkflowParameterBinding.ValueProperty, ((System.Workflow.ComponentModel.ActivityBind)(activitybind2)));
            this.RegisterForCommandUnknown.ParameterBindings.Add(workflowparameterbinding1);
            this.RegisterForCommandUnknown.ParameterBindings.Add(workflowparameterbinding2);
            // 
            // NoEventOccurringListener
            // 
            this.NoEventOccurringListener.Activities.Add(this.HandleNoEventOccurring);
            this.NoEventOccurringListener.Name = "eventDrivenActivity4";
            // 
            // AutoCADCommandFailedEventListener
            // 
            this.AutoCADCommandFailedEventListener.Activities.Add(this.HandleAutoCADCommandFailedNotification);
            this.AutoCADCommandFailedEventListener.Name = "eventDrivenActivity3";
            // 
            // AutoCADCommandCancelledEventListener
            // 
            this.AutoCADCommandCancelledEventListener.Activities.Add(this.HandleAutoCADCommandCancelledNotification);
            this.AutoCADCommandCancelledEventListener.Name = "eventDrivenActivity2";
            // 
            // AutoCADCommandEndedEventListener
            // 
            this.AutoCADCommandEndedEventListener.Activities.Add(this.HandleAutoCADCommandEndedNotification);
            this.AutoCADCommandEndedEventListener.Name = "eventDrivenActivity1";
            // 
            // AutoCADCommandUnknownEventListener
            // 
            this.AutoCADCommandUnknownEventListener.Activities.Add(this.HandleAutoCADCommandUnknownNotification);
            this.AutoCADCommandUnknownEventListener.Name = "eventDrivenActivity6";
            // 
            // sequenceActivity3
            // 
            this.sequenceActivity3.Activities.Add(this.RegisterForCommandFailed);
            this.sequenceActivity3.Name = "sequenceActivity3";
            // 
            // sequenceActivity1
            // 
            this.sequenceActivity1.Activities.Add(this.RegisterForCommandCancelled);
            this.sequenceActivity1.Name = "sequenceActivity1";
            // 
            // sequenceActivity2
            // 
            this.sequenceActivity2.Activities.Add(this.RegisterForCommandEnded);
            this.sequenceActivity2.Name = "sequenceActivity2";
            // 
            // sequenceActivity5
            // 
            this.sequenceActivity5.Activities.Add(this.RegisterForCommandUnknown);
            this.sequenceActivity5.Name = "sequenceActivity5";
            // 
            // AutoCADCommandEventListenActivity
            // 
            this.AutoCADCommandEventListenActivity.Activities.Add(this.AutoCADCommandEndedEventListener);
            this.AutoCADCommandEventListenActivity.Activities.Add(this.AutoCADCommandCancelledEventListener);
            this.AutoCADCommandEventListenActivity.Activities.Add(this.AutoCADCommandFailedEventListener);
            this.AutoCADCommandEventListenActivity.Activities.Add(this.NoEventOccurringListener);
            this.AutoCADCommandEventListenActivity.Activities.Add(this.AutoCADCommandUnknownEventListener);
            this.AutoCADCommandEventListenActivity.Name = "listenActivity1";
            // 
            // SendAutoCADCommand
            // 
            this.SendAutoCADCommand.Name = "SendAutoCADCommand";
            this.SendAutoCADCommand.ExecuteCode += new System.EventHandler(this.OnSendAutoCADCommand);
            // 
            // parallelActivityCommand
            // 
            this.parallelActivityCommand.Activities.Add(this.sequenceActivity2);
            this.parallelActivityCommand.Activities.Add(this.sequenceActivity1);
            this.parallelActivityCommand.Activities.Add(this.sequenceActivity3);
            this.parallelActivityCommand.Activities.Add(this.sequenceActivity5);
            this.parallelActivityCommand.Name = "parallelActivity1";

            System.Workflow.Runtime.CorrelationToken commandTokenLispEnded = new System.Workflow.Runtime.CorrelationToken();
            System.Workflow.ComponentModel.ActivityBind activitybindLispEndedName = new System.Workflow.ComponentModel.ActivityBind();
            System.Workflow.ComponentModel.ActivityBind activitybindLispEndedService = new System.Workflow.ComponentModel.ActivityBind();
            System.Workflow.ComponentModel.WorkflowParameterBinding workflowparameterbindingLispEndedName = new System.Workflow.ComponentModel.WorkflowParameterBinding();
            System.Workflow.ComponentModel.WorkflowParameterBinding workflowparameterbindingLispEndedService = new System.Workflow.ComponentModel.WorkflowParameterBinding();

            System.Workflow.Runtime.CorrelationToken commandTokenLispCancelled = new System.Workflow.Runtime.CorrelationToken();
            System.Workflow.ComponentModel.ActivityBind activitybindLispCanceledName = new System.Workflow.ComponentModel.ActivityBind();
            System.Workflow.ComponentModel.ActivityBind activitybindLispCanceledService = new System.Workflow.ComponentModel.ActivityBind();
            System.Workflow.ComponentModel.WorkflowParameterBinding workflowparameterbindingLispCanceledName = new System.Workflow.ComponentModel.WorkflowParameterBinding();
            System.Workflow.ComponentModel.WorkflowParameterBinding workflowparameterbindingLispCanceledService = new System.Workflow.ComponentModel.WorkflowParameterBinding();

            // 
            // commandToken
            // 
            commandTokenLispEnded.Name = "correlationtokenLispEnd";
            commandTokenLispEnded.OwnerActivityName = "InvokeAutoCADCommand";
            commandTokenLispCancelled.Name = "correlationtokenLispCancel";
            commandTokenLispCancelled.OwnerActivityName = "InvokeAutoCADCommand";

            this.handleAutoCADLispCancelledNotification = new System.Workflow.Activities.HandleExternalEventActivity();
            this.handleAutoCADLispEndedNotification = new System.Workflow.Activities.HandleExternalEventActivity();
            this.registerForLispCancelled = new System.Workflow.Activities.CallExternalMethodActivity();
            this.registerForLispEnded = new System.Workflow.Activities.CallExternalMethodActivity();

            // 
            // handleAutoCADLispEndedNotification
            // 
            this.handleAutoCADLispEndedNotification.CorrelationToken = commandTokenLispEnded;
            this.handleAutoCADLispEndedNotification.EventName = "AutoCADLispRoutineEnded";
            this.handleAutoCADLispEndedNotification.InterfaceType = typeof(global::Autodesk.Gis.Map.Workflow.Services.IAutoCADCommandService);
            this.handleAutoCADLispEndedNotification.Name = "HandleAutoCADLispEndedNotification";
            this.handleAutoCADLispEndedNotification.Invoked += new System.EventHandler<System.Workflow.Activities.ExternalDataEventArgs>(this.AutoCADLispEnded);

            // 
            // handleAutoCADLispCancelledNotification
            // 
            this.handleAutoCADLispCancelledNotification.CorrelationToken = commandTokenLispCancelled;
            this.handleAutoCADLispCancelledNotification.EventName = "AutoCADLispRoutineCancelled";
            this.handleAutoCADLispCancelledNotification.InterfaceType = typeof(global::Autodesk.Gis.Map.Workflow.Services.IAutoCADCommandService);
            this.handleAutoCADLispCancelledNotification.Name = "HandleAutoCADLispCancelledNotification";
            this.handleAutoCADLispCancelledNotification.Invoked += new System.EventHandler<System.Workflow.Activities.ExternalDataEventArgs>(this.AutoCADLispCancelled);

            activitybindLispEndedName.Name = "InvokeAutoCADCommand";
            activitybindLispEndedName.Path = "Command";
            workflowparameterbindingLispEndedName.ParameterName = "command";
            workflowparameterbindingLispEndedName.SetBinding(System.Workflow.ComponentModel.WorkflowParameterBinding.ValueProperty, ((System.Workflow.ComponentModel.ActivityBind)(activitybindLispEndedName)));

            activitybindLispEndedService.Name = "InvokeAutoCADCommand";
            activitybindLispEndedService.Path = "Name";
            workflowparameterbindingLispEndedService.ParameterName = "commandToken";
            workflowparameterbindingLispEndedService.SetBinding(System.Workflow.ComponentModel.WorkflowParameterBinding.ValueProperty, ((System.Workflow.ComponentModel.ActivityBind)(activitybindLispEndedService)));

            activitybindLispCanceledName.Name = "InvokeAutoCADCommand";
            activitybindLispCanceledName.Path = "Command";
            workflowparameterbindingLispCanceledName.ParameterName = "command";
            workflowparameterbindingLispCanceledName.SetBinding(System.Workflow.ComponentModel.WorkflowParameterBinding.ValueProperty, ((System.Workflow.ComponentModel.ActivityBind)(activitybindLispCanceledName)));

            activitybindLispCanceledService.Name = "InvokeAutoCADCommand";
            activitybindLispCanceledService.Path = "Name";
            workflowparameterbindingLispCanceledService.ParameterName = "commandToken";
            workflowparameterbindingLispCanceledService.SetBinding(System.Workflow.ComponentModel.WorkflowParameterBinding.ValueProperty, ((System.Workflow.ComponentModel.ActivityBind)(activitybindLispCanceledService)));

            // 
            // registerForLispEnded
            // 
            this.registerForLispEnded.CorrelationToken = commandTokenLispEnded;
            this.registerForLispEnded.InterfaceType = typeof(global::Autodesk.Gis.Map.Workflow.Services.IAutoCADCommandService);
            this.registerForLispEnded.MethodName = "MonitorAutoCADLispRoutineEnded";
            this.registerForLispEnded.Name = "RegisterForLispEnded";
            this.registerForLispEnded.ParameterBindings.Add(workflowparameterbindingLispEndedName);
            this.registerForLispEnded.ParameterBindings.Add(workflowparameterbindingLispEndedService);

            // 
            // registerForLispCancelled
            // 
            this.registerForLispCancelled.CorrelationToken = commandTokenLispCancelled;
            this.registerForLispCancelled.InterfaceType = typeof(global::Autodesk.Gis.Map.Workflow.Services.IAutoCADCommandService);
            this.registerForLispCancelled.MethodName = "MonitorAutoCADLispRoutineCancelled";
            this.registerForLispCancelled.Name = "RegisterForLispCancelled";
            this.registerForLispCancelled.ParameterBindings.Add(workflowparameterbindingLispCanceledName);
            this.registerForLispCancelled.ParameterBindings.Add(workflowparameterbindingLispCanceledService);

            //sequence activities for LispCancelled and LispEnded
            this.sequenceActivityLispCancelled = new System.Workflow.Activities.SequenceActivity();
            this.sequenceActivityLispCancelled.Name = "sequenceActivityLispCancelled";
            this.sequenceActivityLispCancelled.Activities.Add(this.registerForLispCancelled);
            this.sequenceActivityLispEnded = new System.Workflow.Activities.SequenceActivity();
            this.sequenceActivityLispEnded.Name = "sequenceActivityLispEnded";
            this.sequenceActivityLispEnded.Activities.Add(this.registerForLispEnded);
            this.parallelActivityCommand.Activities.Add(this.sequenceActivityLispCancelled);
            this.parallelActivityCommand.Activities.Add(this.sequenceActivityLispEnded);

            this.LispCancelledEventListener = new System.Workflow.Activities.EventDrivenActivity();
            this.LispCancelledEventListener.Name = "LispCancelledEventListener";
            this.LispEndedEventListener = new System.Workflow.Activities.EventDrivenActivity();
            this.LispEndedEventListener.Name = "LispEndedEventListener";

            // 
            // The receive listens for the LispCancelledNotification event so register the
            // event to listen for.
            // 
            this.LispCancelledEventListener.Activities.Add(this.handleAutoCADLispCancelledNotification);
            // 
            // The receive listens for the LispEndedNotification event so register the
            // event to listen for.
            // 
            this.LispEndedEventListener.Activities.Add(this.handleAutoCADLispEndedNotification);
            
            // 
            // Also listen for the lisp cancelled and ended events.
            // 
            this.AutoCADCommandEventListenActivity.Activities.Add(this.LispCancelledEventListener);
            this.AutoCADCommandEventListenActivity.Activities.Add(this.LispEndedEventListener);

            // 
            // InvokeAutoCADCommand
            // 
            this.Activities.Add(this.parallelActivityCommand);
            this.Activities.Add(this.SendAutoCADCommand);
            this.Activities.Add(this.AutoCADCommandEventListenActivity);
            this.Name = "InvokeAutoCADCommand";
            this.CanModifyActivities = false;

        }
        #endregion
        private System.Workflow.Activities.ParallelActivity parallelActivityCommand;
        private System.Workflow.Activities.SequenceActivity sequenceActivity3;
        private System.Workflow.Activities.SequenceActivity sequenceActivity1;
        private System.Workflow.Activities.SequenceActivity sequenceActivity2;
        private System.Workflow.Activities.SequenceActivity sequenceActivity5;
        private System.Workflow.Activities.CallExternalMethodActivity RegisterForCommandCancelled;
        private System.Workflow.Activities.CallExternalMethodActivity RegisterForCommandFailed;
        private System.Workflow.Activities.CallExternalMethodActivity RegisterForCommandUnknown;
        private System.Workflow.Activities.CallExternalMethodActivity RegisterForCommandEnded;

        private System.Workflow.Activities.CodeActivity SendAutoCADCommand;
        private System.Workflow.Activities.DelayActivity HandleNoEventOccurring;
        private System.Workflow.Activities.HandleExternalEventActivity HandleAutoCADCommandFailedNotification;
        private System.Workflow.Activities.HandleExternalEventActivity HandleAutoCADCommandCancelledNotification;
        private System.Workflow.Activities.HandleExternalEventActivity HandleAutoCADCommandUnknownNotification;
        private System.Workflow.Activities.HandleExternalEventActivity HandleAutoCADCommandEndedNotification;
        private System.Workflow.Activities.EventDrivenActivity NoEventOccurringListener;
        private System.Workflow.Activities.EventDrivenActivity AutoCADCommandFailedEventListener;
        private System.Workflow.Activities.EventDrivenActivity AutoCADCommandCancelledEventListener;
        private System.Workflow.Activities.EventDrivenActivity AutoCADCommandEndedEventListener;
        private System.Workflow.Activities.EventDrivenActivity AutoCADCommandUnknownEventListener;
        private System.Workflow.Activities.ListenActivity AutoCADCommandEventListenActivity;

        private System.Workflow.Activities.SequenceActivity sequenceActivityLispCancelled;
        private System.Workflow.Activities.SequenceActivity sequenceActivityLispEnded;
        private System.Workflow.Activities.CallExternalMethodActivity registerForLispCancelled;
        private System.Workflow.Activities.CallExternalMethodActivity registerForLispEnded;
        private System.Workflow.Activities.HandleExternalEventActivity handleAutoCADLispCancelledNotification;
        private System.Workflow.Activities.HandleExternalEventActivity handleAutoCADLispEndedNotification;
        private System.Workflow.Activities.EventDrivenActivity LispCancelledEventListener;
        private System.Workflow.Activities.EventDrivenActivity LispEndedEventListener;
    }
}
