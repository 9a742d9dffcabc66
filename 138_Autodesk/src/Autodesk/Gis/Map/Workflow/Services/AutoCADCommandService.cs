/*
 * Turns AutoCAD document command and Lisp notifications into the service's own events for workflow
 * code. Each Monitor call creates a CommandHandler that subscribes to the active document's
 * matching event and registers its delegate with the base service under the event name, command
 * and token. When a matching notification arrives, the handler asks the service to remove every
 * handler for that command and token, then calls RaiseEvent. RaiseEvent maps the event name to one
 * of six public events and passes the workflow instance id in the event arguments.
 * ExecuteInAutoCAD runs callbacks on the synchronization context captured when the service was
 * built.
 */
using System;
using System.Threading;
using Autodesk.Gis.Map.Workflow.Services;

#region AutoCAD .NET SDK using directives

using Autodesk.AutoCAD.ApplicationServices;

#endregion

namespace Autodesk.Gis.Map.Workflow.Services
{
    public class AutoCADCommandService : BaseDataExchangeService, IAutoCADCommandService
    {
        /// <summary>
        /// Captured in the constructor from the constructing thread. ExecuteInAutoCAD uses it to
        /// tell whether a caller is already on that thread.
        /// </summary>
        private SynchronizationContext originalContext;

        /// <summary>
        /// These six names are the keys that the CommandHandler constructor, RaiseEvent,
        /// RemoveHandlers and UnsubscribeHandler compare by value to pick a document event or a
        /// public event.
        /// </summary>
        internal readonly static string AutoCADCommandEndedEventName = "AutoCAD Command Ended";
        internal readonly static string AutoCADCommandFailedEventName = "AutoCAD Command Failed";
        internal readonly static string AutoCADCommandCancelledEventName = "AutoCAD Command Cancelled";
        internal readonly static string AutoCADCommandUnknownEventName = "Unknown AutoCAD Command";
        internal readonly static string AutoCADLispRoutineEndedEventName = "AutoCAD Lisp Routine Ended";
        internal readonly static string AutoCADLispRoutineCancelledEventName = "AutoCAD Lisp Routine Cancelled";

        /// <summary>
        /// One instance watches one command or Lisp routine for one kind of outcome. The instance
        /// is not stored by the Monitor methods. It stays reachable through the delegates it
        /// subscribes and registers with the service.
        /// </summary>
        private class CommandHandler
        {
            public CommandHandler(BaseDataExchangeService service,string eventName,string command,string commandToken)
            {
                this.service = service;
                this.command = command;
                this.originalCommand = command;
                this.commandToken = commandToken;
                this.eventName = eventName;
                // The default delegate fits the Ended, Failed and Cancelled events. The Unknown
                // and Lisp branches replace it with a delegate of the right type, so the delegate
                // later handed to AddHandler is the one actually subscribed.
                Delegate handler = new CommandEventHandler(this.HandleCommand);
                // With no active document nothing is subscribed, but the delegate is still
                // registered with the service below.
                Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
                if (null != doc)
                {
                    if (AutoCADCommandService.AutoCADCommandEndedEventName == eventName)
                    {
                        doc.CommandEnded += handler as CommandEventHandler;
                        // Ended, Failed and Cancelled monitors also watch CommandWillStart, so the
                        // name that later handlers compare against can be taken from the first
                        // command that starts.
                        doc.CommandWillStart += new CommandEventHandler(doc_CommandWillStart);
                    }
                    else if (AutoCADCommandService.AutoCADCommandFailedEventName == eventName)
                    {
                        doc.CommandFailed += handler as CommandEventHandler;
                        doc.CommandWillStart += new CommandEventHandler(doc_CommandWillStart);
                    }
                    else if (AutoCADCommandService.AutoCADCommandCancelledEventName == eventName)
                    {
                        doc.CommandCancelled += handler as CommandEventHandler;
                        doc.CommandWillStart += new CommandEventHandler(doc_CommandWillStart);
                    }
                    else if (AutoCADCommandService.AutoCADCommandUnknownEventName == eventName)
                    {
                        handler = new UnknownCommandEventHandler(this.HandleUnknownCommand);
                        doc.UnknownCommand += handler as UnknownCommandEventHandler;
                        doc.CommandWillStart += new CommandEventHandler(doc_CommandWillStart);
                    }
                    else if (AutoCADCommandService.AutoCADLispRoutineCancelledEventName == eventName)
                    {
                        handler = new EventHandler(this.HandleLispRoutineCancelled);
                        doc.LispCancelled += handler as EventHandler;
                        // Lisp monitors count routine starts through LispWillStart instead of
                        // resolving a command name.
                        doc.LispWillStart += new LispWillStartEventHandler(doc_LispWillStart);
                    }
                    else if (AutoCADCommandService.AutoCADLispRoutineEndedEventName == eventName)
                    {
                        handler = new EventHandler(this.HandleLispRoutineEnded);
                        doc.LispEnded += handler as EventHandler;
                        doc.LispWillStart += new LispWillStartEventHandler(doc_LispWillStart);
                    }
                }
                // Registration uses originalCommand, the name the caller passed.
                // CleanUpAndRaiseEvent removes by the same value even after command has been
                // replaced.
                service.AddHandler(eventName, originalCommand, commandToken, handler);
            }   

            /// <summary>
            /// The first start after the monitor is created replaces command with the global name
            /// AutoCAD reports. For example, monitoring "foo" when the first command to start is
            /// reported as "BAR" makes HandleCommand match "BAR" from then on. Removing the handler
            /// with a new delegate works because delegates for the same target and method compare
            /// equal.
            /// </summary>
            void doc_CommandWillStart(object sender, CommandEventArgs e)
            {
                if (1 == ++commandCount)
                {
                    WriteTrace("Real command for " + command + " = " + e.GlobalCommandName);
                    command = e.GlobalCommandName;
                    Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
                    if (null != doc)
                    {
                        doc.CommandWillStart -= new CommandEventHandler(doc_CommandWillStart);
                    }
                }
            }

            /// <summary>
            /// Output is indented two levels so these lines stand out in the trace. Any exception
            /// from tracing is swallowed so it cannot interrupt event handling.
            /// </summary>
            protected virtual void WriteTrace(string message)
            {
                try
                {
                    System.Diagnostics.Trace.Indent();
                    System.Diagnostics.Trace.Indent();
                    System.Diagnostics.Trace.WriteLine(message);
                    System.Diagnostics.Trace.Unindent();
                    System.Diagnostics.Trace.Unindent();
                }
                catch (Exception)
                {
                }
            }
            void doc_LispWillStart(object sender, LispWillStartEventArgs e)
            {
                // refCount counts Lisp starts so nested routines are matched with their ends. For
                // example, two LispWillStart calls give 2; the first LispEnded leaves 1 and raises
                // nothing, and the second reaches 0 and raises the ended event.
                // The first start also clears any cancellation left from an earlier routine.
                if (0 == refCount++)
                {
                    CommandHandler.isLispCancelled = false;
                }
            }

            /// <summary>
            /// The comparison ignores case by upper-casing both names. Notifications for other
            /// commands are ignored and the handler stays attached. Exceptions from cleanup or from
            /// subscribers of the raised event are swallowed here.
            /// </summary>
            private void HandleCommand(object sender, CommandEventArgs e)
            {
                CommandEventArgs commandEventArgs = (CommandEventArgs)e;
                WriteTrace("Handling " + commandEventArgs.GlobalCommandName + " in " + this.eventName);                
                if (commandEventArgs.GlobalCommandName.ToUpper() == this.command.ToUpper())
                {
                    try
                    {
                        CleanUpAndRaiseEvent(e);
                    }
                    catch (Exception)
                    {                      
                    }
                }
            }

            /// <summary>
            /// Unlike HandleCommand, this path has no try/catch. An exception from cleanup or from
            /// a subscriber propagates to the document's event.
            /// </summary>
            private void HandleUnknownCommand(object sender, UnknownCommandEventArgs e)
            {
                WriteTrace("Unknown command is received from AutoCAD");
                UnknownCommandEventArgs unknownCommandEventArgs = (UnknownCommandEventArgs)e;
                if (unknownCommandEventArgs.GlobalCommandName.ToUpper() == this.command.ToUpper())
                {
                    CleanUpAndRaiseEvent(e);
                }
            }

            /// <summary>
            /// The ended event is raised only when the start count returns to zero and no
            /// cancellation is flagged. If the shared flag is set, the cancelled event is raised
            /// through the service directly, whatever the count is, and the flag is reset.
            /// Otherwise, for example when nested routines are still running, nothing happens.
            /// </summary>
            private void HandleLispRoutineEnded(object sender, EventArgs e)
            {
                 Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
                 if ((--refCount) == 0 && !CommandHandler.isLispCancelled && null != doc)
                 {
                        doc.LispWillStart -= new LispWillStartEventHandler(doc_LispWillStart);
                        CleanUpAndRaiseEvent(e);
                 }
                 else if (CommandHandler.isLispCancelled)
                 {
                     if (null != doc)
                     {
                         doc.LispWillStart -= new LispWillStartEventHandler(doc_LispWillStart);
                     }
                     // The service is called directly, not through CleanUpAndRaiseEvent, so the
                     // event name is the cancelled one rather than this monitor's own eventName.
                     service.RaiseEvent(AutoCADCommandService.AutoCADLispRoutineCancelledEventName, command, commandToken, e);
                     service.RemoveHandlers(originalCommand, commandToken);
                     CommandHandler.isLispCancelled = false;
                 }
            }

            /// <summary>
            /// The count is decremented, and LispWillStart is unhooked only when the count reaches
            /// zero. The event is still raised on every cancellation this handler receives.
            /// </summary>
            private void HandleLispRoutineCancelled(object sender, EventArgs e)
            {
                // Cancelling raises the cancelled event for this monitor. The flag makes the next
                // LispEnded of an ended monitor raise the cancelled event instead.
                CommandHandler.isLispCancelled = true;
                Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
                if ((--refCount) == 0 && null != doc)
                {
                    doc.LispWillStart -= new LispWillStartEventHandler(doc_LispWillStart);
                }
                CleanUpAndRaiseEvent(e);
            }
            /// <summary>
            /// Handlers are removed before the event is raised, so this monitor is already detached
            /// while subscribers run. Removal uses originalCommand, the registration key. The
            /// raised event carries command, which may be the resolved global name.
            /// </summary>
            private void CleanUpAndRaiseEvent(EventArgs e)
            {
                WriteTrace("Unhooking handlers for " + this.originalCommand + " in " + this.eventName);
                this.service.RemoveHandlers(this.originalCommand, this.commandToken);
                WriteTrace("Raising " + this.eventName + " for " + this.command);
                this.service.RaiseEvent(this.eventName, this.command, this.commandToken, e);                
            }

            /// <summary>
            /// The service that owns the registration and raises the public events.
            /// </summary>
            private BaseDataExchangeService service;
            /// <summary>
            /// Starts as the caller's name. It may be replaced by doc_CommandWillStart and is
            /// compared with incoming names.
            /// </summary>
            private string command = string.Empty;
            /// <summary>
            /// Never reassigned after construction. It is the key for AddHandler and
            /// RemoveHandlers.
            /// </summary>
            private string originalCommand = string.Empty;
            private string eventName=string.Empty;

            private string commandToken = string.Empty;
            /// <summary>
            /// Counts CommandWillStart notifications. Because the handler unhooks itself on the
            /// first one, only the value 1 triggers the name change.
            /// </summary>
            private int commandCount = 0;
            /// <summary>
            /// Per instance: Lisp starts minus ends or cancellations seen by this handler.
            /// </summary>
            private int refCount = 0;
            /// <summary>
            /// Static, so a cancellation seen by any CommandHandler instance changes how every
            /// Lisp-ended monitor treats its next LispEnded.
            /// </summary>
            private static bool isLispCancelled = false;
        }

        public event EventHandler<AutoCADCommandEventArgs> AutoCADCommandEnded;

        public event EventHandler<AutoCADCommandEventArgs> AutoCADCommandCancelled;

        public event EventHandler<AutoCADCommandEventArgs> AutoCADCommandFailed;

        public event EventHandler<AutoCADCommandEventArgs> AutoCADCommandUnknown;

        public event EventHandler<AutoCADCommandEventArgs> AutoCADLispRoutineEnded;

        public event EventHandler<AutoCADCommandEventArgs> AutoCADLispRoutineCancelled;

        //Constructor
        public AutoCADCommandService()
        {
            // The service must be constructed on the thread whose context ExecuteInAutoCAD should
            // target.
            originalContext = SynchronizationContext.Current;
        }

        /// <summary>
        /// Passes all six event names. When one outcome fires, removal is requested for every kind
        /// of monitor sharing the same command and token, not just the one that fired.
        /// </summary>
        public override void RemoveHandlers(string command,string commandToken)
        {
            this.RemoveHandlers(new string[] {
                AutoCADCommandEndedEventName
                ,AutoCADCommandFailedEventName
                ,AutoCADCommandCancelledEventName
                ,AutoCADCommandUnknownEventName
                ,AutoCADLispRoutineEndedEventName
                ,AutoCADLispRoutineCancelledEventName},command,commandToken);
        }

        /// <summary>
        /// Nothing is raised when there is no active document or when the command is exactly
        /// "QUIT". The comparison is case-sensitive. The arguments take CurrentWorkflowInstanceId
        /// before PopWorkflowInstance is called, so the id sent is the one current before the pop.
        /// Events are raised with a null sender.
        /// </summary>
        public override void RaiseEvent(string eventName, string command,string commandToken,EventArgs e)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            if (null == doc || "QUIT" == command)
            {
                return;
            }
            AutoCADCommandEventArgs ce = new AutoCADCommandEventArgs(CurrentWorkflowInstanceId,command,commandToken);
            ce.WorkItem = e;
            // The pop happens even when the event name matches none of the branches below or no
            // one is subscribed.
            this.PopWorkflowInstance();
            if (AutoCADCommandEndedEventName == eventName)
            {
                if (null != this.AutoCADCommandEnded)
                {
                    this.AutoCADCommandEnded(null, ce);
                }
            }
            else if (AutoCADCommandFailedEventName == eventName)
            {
                if (null != this.AutoCADCommandFailed)
                {
                    this.AutoCADCommandFailed(null, ce);
                }
            }
            else if (AutoCADCommandCancelledEventName == eventName)
            {
                if (null != this.AutoCADCommandCancelled)
                {
                    this.AutoCADCommandCancelled(null, ce);
                }
            }
            else if (AutoCADCommandUnknownEventName == eventName)
            {
                if (null != this.AutoCADCommandUnknown)
                {
                    this.AutoCADCommandUnknown(null, ce);
                }
            }
            else if (AutoCADLispRoutineEndedEventName == eventName)
            {
                if (null != this.AutoCADLispRoutineEnded)
                {
                    this.AutoCADLispRoutineEnded(null, ce);
                }
            }
            else if (AutoCADLispRoutineCancelledEventName == eventName)
            {
                if (null != this.AutoCADLispRoutineCancelled)
                {
                    this.AutoCADLispRoutineCancelled(null, ce);
                }
            }
        }

        /// <summary>
        /// The calling workflow's instance id is pushed only when it differs from
        /// CurrentWorkflowInstanceId. RaiseEvent pops once per raised event. Constructing the
        /// handler is the whole effect here, since it subscribes and registers itself.
        /// </summary>
        public void MonitorAutoCADCommandEnded(string command,string commandToken)
        {
            if (CurrentWorkflowInstanceId.CompareTo(System.Workflow.Runtime.WorkflowEnvironment.WorkflowInstanceId) != 0)
            {
                workflowInstanceIds.Push(System.Workflow.Runtime.WorkflowEnvironment.WorkflowInstanceId);
            }
            Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            CommandHandler commandHandler = new CommandHandler(this, AutoCADCommandEndedEventName, command,commandToken);
        }

        /// <summary>
        /// Same pattern as MonitorAutoCADCommandEnded, with the cancelled event name.
        /// </summary>
        public void MonitorAutoCADCommandCancelled(string command,string commandToken)
        {
            if (CurrentWorkflowInstanceId.CompareTo(System.Workflow.Runtime.WorkflowEnvironment.WorkflowInstanceId) != 0)
            {
                workflowInstanceIds.Push(System.Workflow.Runtime.WorkflowEnvironment.WorkflowInstanceId);
            }
            Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            CommandHandler commandHandler = new CommandHandler(this, AutoCADCommandCancelledEventName, command,commandToken);
        }

        /// <summary>
        /// Same pattern as MonitorAutoCADCommandEnded, with the failed event name.
        /// </summary>
        public void MonitorAutoCADCommandFailed(string command, string commandToken)
        {
            if (CurrentWorkflowInstanceId.CompareTo(System.Workflow.Runtime.WorkflowEnvironment.WorkflowInstanceId) != 0)
            {
                workflowInstanceIds.Push(System.Workflow.Runtime.WorkflowEnvironment.WorkflowInstanceId);
            }
            Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            CommandHandler commandHandler = new CommandHandler(this, AutoCADCommandFailedEventName, command, commandToken);
        }

        /// <summary>
        /// Same pattern as MonitorAutoCADCommandEnded. The handler uses the UnknownCommand event
        /// and its own delegate type.
        /// </summary>
        public void MonitorAutoCADCommandUnknown(string command, string commandToken)
        {
            if (CurrentWorkflowInstanceId.CompareTo(System.Workflow.Runtime.WorkflowEnvironment.WorkflowInstanceId) != 0)
            {
                workflowInstanceIds.Push(System.Workflow.Runtime.WorkflowEnvironment.WorkflowInstanceId);
            }
            Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            CommandHandler commandHandler = new CommandHandler(this, AutoCADCommandUnknownEventName, command, commandToken);
        }

        /// <summary>
        /// Same pattern as MonitorAutoCADCommandEnded. The handler counts Lisp starts, and the
        /// ended event depends on the count and the shared cancellation flag.
        /// </summary>
        public void MonitorAutoCADLispRoutineEnded(string command, string commandToken)
        {
            if (CurrentWorkflowInstanceId.CompareTo(System.Workflow.Runtime.WorkflowEnvironment.WorkflowInstanceId) != 0)
            {
                workflowInstanceIds.Push(System.Workflow.Runtime.WorkflowEnvironment.WorkflowInstanceId);
            }
            Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            CommandHandler commandHandler = new CommandHandler(this, AutoCADLispRoutineEndedEventName, command, commandToken);
        }

        /// <summary>
        /// Same pattern as MonitorAutoCADCommandEnded. The handler raises the cancelled event on
        /// each LispCancelled it receives.
        /// </summary>
        public void MonitorAutoCADLispRoutineCancelled(string command, string commandToken)
        {
            if (CurrentWorkflowInstanceId.CompareTo(System.Workflow.Runtime.WorkflowEnvironment.WorkflowInstanceId) != 0)
            {
                workflowInstanceIds.Push(System.Workflow.Runtime.WorkflowEnvironment.WorkflowInstanceId);
            }
            Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            CommandHandler commandHandler = new CommandHandler(this, AutoCADLispRoutineCancelledEventName, command, commandToken);
        }

        /// <summary>
        /// Undoes the subscriptions made in the CommandHandler constructor for the delegate the
        /// base service hands back. With no active document nothing is unsubscribed. The
        /// CommandWillStart and LispWillStart hooks are not touched here; CommandHandler unhooks
        /// those itself.
        /// </summary>
        protected override void UnsubscribeHandler(string eventName, Delegate handler)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            if (null == doc)
            {
                return;
            }
            if (AutoCADCommandService.AutoCADCommandEndedEventName == eventName)
            {
                doc.CommandEnded -= handler as CommandEventHandler;
            }
            else if (AutoCADCommandService.AutoCADCommandCancelledEventName == eventName)
            {
                doc.CommandCancelled -= handler as CommandEventHandler;
            }
            else if (AutoCADCommandService.AutoCADCommandFailedEventName == eventName)
            {
                doc.CommandFailed -= handler as CommandEventHandler;
            }
            else if (AutoCADCommandService.AutoCADCommandUnknownEventName == eventName)
            {
                doc.UnknownCommand -= handler as UnknownCommandEventHandler;
            }
            else if (AutoCADCommandService.AutoCADLispRoutineEndedEventName == eventName)
            {
                doc.LispEnded -= handler as EventHandler;

            }
            else if (AutoCADCommandService.AutoCADLispRoutineCancelledEventName == eventName)
            {
                doc.LispCancelled -= handler as EventHandler;
            }
        }

        //Public service method to execute given delegate in the main thread of AutoCAD applicaiton
        public void ExecuteInAutoCAD(SendOrPostCallback method,Object data)
        {
            // From any other context the callback is posted to the captured context and runs
            // asynchronously. This method returns before it runs.
            if (SynchronizationContext.Current != originalContext)
            {
                originalContext.Post(method, data);
            }
            else
            {
                // Already on the captured context, so Send runs the callback synchronously before
                // returning.
                SynchronizationContext.Current.Send(method, data);
            }
        }

    }
}
