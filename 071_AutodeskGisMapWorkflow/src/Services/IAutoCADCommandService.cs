/*
 * Windows Workflow Foundation data-exchange contract between workflows and the host for AutoCAD
 * commands and LISP routines. A workflow calls a Monitor method with a command and a token, then
 * waits for the matching event. The runtime delivers each event only to the workflow whose
 * correlation token equals the event args' CommandToken. ExecuteInAutoCAD hands the host a
 * callback together with its data.
 */
using System;
using System.Threading;
using System.Security;
using System.Security.Permissions;
using System.Windows;
using System.Workflow.ComponentModel;
using System.Workflow.Activities;


namespace Autodesk.Gis.Map.Workflow.Services
{
    [ExternalDataExchange]
    [CorrelationParameter("commandToken")]
    public interface IAutoCADCommandService
    {
        /// <summary>
        /// Every CorrelationInitializer call fixes the commandToken value that later events must
        /// carry, so the call has to happen before the workflow waits on an event.
        /// </summary>
        [CorrelationInitializer]
        void MonitorAutoCADCommandEnded(string command, string commandToken);

        [CorrelationInitializer]
        void MonitorAutoCADCommandCancelled(string command, string commandToken);

        [CorrelationInitializer]
        void MonitorAutoCADCommandFailed(string command, string commandToken);

        [CorrelationInitializer]
        void MonitorAutoCADCommandUnknown(string command, string commandToken);

        [CorrelationInitializer]
        void MonitorAutoCADLispRoutineEnded(string command, string commandToken);

        [CorrelationInitializer]
        void MonitorAutoCADLispRoutineCancelled(string command, string commandToken);

        /// <summary>
        /// The events have no commandToken parameter, so CorrelationAlias reads the token from
        /// e.CommandToken instead.
        /// </summary>
        [CorrelationAlias("commandToken", "e.CommandToken")]
        event EventHandler<AutoCADCommandEventArgs> AutoCADCommandEnded;

        [CorrelationAlias("commandToken", "e.CommandToken")]
        event EventHandler<AutoCADCommandEventArgs> AutoCADCommandCancelled;

        [CorrelationAlias("commandToken", "e.CommandToken")]
        event EventHandler<AutoCADCommandEventArgs> AutoCADCommandFailed;

        [CorrelationAlias("commandToken", "e.CommandToken")]
        event EventHandler<AutoCADCommandEventArgs> AutoCADCommandUnknown;

        [CorrelationAlias("commandToken", "e.CommandToken")]
        event EventHandler<AutoCADCommandEventArgs> AutoCADLispRoutineEnded;

        [CorrelationAlias("commandToken", "e.CommandToken")]
        event EventHandler<AutoCADCommandEventArgs> AutoCADLispRoutineCancelled;

        /// <summary>
        /// SendOrPostCallback is the delegate type used to post work through a
        /// SynchronizationContext, and data matches its single state argument.
        /// </summary>
        void ExecuteInAutoCAD(SendOrPostCallback method, object data);
    }
}
