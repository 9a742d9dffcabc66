/*
 * Builds a workflow activity that sends a command string, with optional parameters, to the active
 * drawing and traces the notifications that come back. InitializeComponent lays out three child
 * steps in order. First, a parallel step calls each Monitor method of IAutoCADCommandService,
 * passing Command and the activity Name. Then OnSendAutoCADCommand sends the text. Finally, a
 * listen step waits for whichever comes first: ended, cancelled, failed, unknown, either Lisp
 * event, or a one-day delay. The handlers only write traces.
 */
namespace Autodesk.Gis.Map.Workflow.Activities
{
    using Autodesk.AutoCAD.Interop;
    using Autodesk.Gis.Map.Workflow.ComponentModel;
    using Autodesk.Gis.Map.Workflow.Resource;
    using Autodesk.Gis.Map.Workflow.Services;
    using Autodesk.AutoCAD.ApplicationServices;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Text;
    using System.Workflow.Activities;
    using System.Workflow.ComponentModel;
    using System.Workflow.Runtime;


    /// <summary>
    /// This is an activity which starts an AutoCAD command.
    /// </summary>
    [ToolboxBitmap(typeof(InvokeAutoCADCommand), "Resources.AutoCADCommands.ico")]
    [VisibleActivity(true)]
    [ToolboxItem(typeof(InvokeAutoCADCommandToolboxItem))]
    [MapWorkflowDescription("InvokeQUADATORCommand")]
    public partial class InvokeAutoCADCommand : MapSequence
    {
        #region Parameters
        /// <summary>
        /// Backing field for Command; the registration steps read it through an ActivityBind on the
        /// Command path and pass it as the command parameter.
        /// </summary>
        string command;
        // This is our command paramater
        [MapCategory("Required Input Parameters")]
        [MapWorkflowDescription("CommandName")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string Command
        {
            get
            {
                return command;
            }

            set
            {
                this.command = value;
            }
        }

        // This is our parameters dependency paramater
        public static DependencyProperty ParametersProperty = DependencyProperty.Register("Parameters", typeof(string), typeof(InvokeAutoCADCommand));
        [MapCategory("Optional Input Parameters")]
        [MapWorkflowDescription("ParametersForCommand")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]

        public string Parameters
        {
            get
            {
                return ((string)(base.GetValue(InvokeAutoCADCommand.ParametersProperty)));
            }
            set
            {
                base.SetValue(InvokeAutoCADCommand.ParametersProperty, value);
            }
        }

        /// <summary>
        /// Defaults to false, which sends through the MDI active document's SendStringToExecute
        /// instead of the QuadatorApplication object.
        /// </summary>
        private bool useSendCommand;
        /// <summary>
        /// Gets or sets wheather to use sendCommand method to send command to AutoCAD
        /// </summary>
        public bool UseSendCommand
        {
            get { return useSendCommand; }
            set { useSendCommand = value; }
        }

        #endregion

        /// <summary>
        /// InitializeComponent builds the child activities and sets CanModifyActivities back to
        /// false, so the tree is fixed once construction ends.
        /// </summary>
        public InvokeAutoCADCommand()
        {
            InitializeComponent();
            this.DisplayName = LocalizedStrings.GetString("ExecuteQUADATORCommand");
        }

        /// <summary>
        /// Marks Command as required, so validation reports the localized CommandNotSet text when
        /// it is missing, then lets the base class add its own rules.
        /// </summary>
        protected override void InitializeValidation()
        {
            ActivityValidationItems requiredCommand = new ActivityValidationItems();
            requiredCommand.Items.Add(new ActivityValidationItem("Command", typeof(string), LocalizedStrings.GetString("CommandNotSet")));
            this.validationInfo.RequiredProperties.Add(requiredCommand);
            base.InitializeValidation();
        }

        #region Event Handler
        // This is the event handler for the send AutoCAD command
        private void OnSendAutoCADCommand(object sender, EventArgs e)
        {
            // Null and empty both throw here, so a run that skipped validation still fails before
            // anything is sent.
            if (string.IsNullOrEmpty(this.Command))
            {
                // no command to send so return
                throw new ApplicationException(LocalizedStrings.GetString("CommandNotSet"));
            }

            this.WriteTrace("Sending " + Command + " for execution");
            // Each part is ended by a newline, so Command "LINE" with Parameters "0,0" becomes
            // "LINE\n0,0\n"; without parameters it is just "LINE\n".
            StringBuilder strCommandToSend = new StringBuilder(Command + "\n");
            if (!string.IsNullOrEmpty(Parameters))
            {
                // append any parameters
                strCommandToSend.Append(Parameters + "\n");
            }

            // If the chosen path has no active document, nothing is sent and no error is raised,
            // yet the completing trace is still written.
            if (this.UseSendCommand)
            {
                QuadatorApplication appQuadator = (QuadatorApplication)Autodesk.AutoCAD.ApplicationServices.Application.QuadatorApplication;
                if (appQuadator.ActiveDocument != null)
                {
                    appQuadator.ActiveDocument.SendCommand(strCommandToSend.ToString());
                }
            }
            else if (null != Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument)
            {
                // The flags are activate, wrapUpInactiveDoc and echoCommand, in that order.
                Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.SendStringToExecute(strCommandToSend.ToString(), true, false, true);
            }

            this.WriteTrace("Completing " + Command + " execution");
        }

        /// <summary>
        /// Runs when the listen step receives AutoCADCommandEnded on this activity's correlation
        /// token. A listen step completes on its first branch, so at most one of these handlers
        /// runs per execution.
        /// </summary>
        void AutoCADCommandEnded(object sender, ExternalDataEventArgs e)
        {
            WriteTrace("Received " + Command + " ended notification");
        }

        void AutoCADCommandCancelled(object sender, ExternalDataEventArgs e)
        {
            WriteTrace("Received " + Command + " cancelled notification");
        }

        void AutoCADCommandFailed(object sender, ExternalDataEventArgs e)
        {
            WriteTrace("Received " + Command + " failed notification");
        }

        void AutoCADCommandWillStart(object sender, ExternalDataEventArgs e)
        {
            WriteTrace("Received " + Command + " will start notification");
        }

        void AutoCADCommandUnknown(object sender, ExternalDataEventArgs e)
        {
            WriteTrace("Received " + Command + " unknown notification");
        }

        /// <summary>
        /// Empty handler, so a Lisp ended or cancelled event just ends the listen step without a
        /// trace.
        /// </summary>
        void AutoCADLispEnded(object sender, ExternalDataEventArgs e)
        {
        }

        void AutoCADLispCancelled(object sender, ExternalDataEventArgs e)
        {
        }
        #endregion
    }
}
