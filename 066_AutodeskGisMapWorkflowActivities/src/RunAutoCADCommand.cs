/*
 * Runs one named command as a workflow activity, choosing among three paths in an if/else tree
 * built in InitializeComponent. The first branch handles OPEN, NEW and QNEW in application context
 * by calling the document manager directly. The second hands Command and Parameters to an
 * InvokeAutoCADCommand child. The third sends the command synchronously through
 * ExecQuadatorCommandHelper, which packs the command and its space-separated arguments into a
 * result buffer for acedCmd. SubExecute must copy Command and the trimmed Parameters into the
 * child before the tree runs, and the open/new condition stores the resolved global name that its
 * handler later reads.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.Serialization;
using System.Security;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Windows.Forms;
using System.Workflow.Runtime;
using System.Workflow.ComponentModel.Compiler;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.ComponentModel;

using quadatorApp = Autodesk.AutoCAD.ApplicationServices.Application;
using adWnd = Autodesk.AutoCAD.Windows;
using Autodesk.AutoCAD.Runtime;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    [ToolboxBitmapAttribute(typeof(RunAutoCADCommand), "Resources.AutoCADCommands.ico")]
    [Description("Command")]
    [ToolboxItem(typeof(RunAutoCADCommandToolboxItem))]
    public class RunAutoCADCommand : MapSequence
    {
        /// <summary>
        /// Names that get special routing in usingASyncExecution; createSpecialCmdCollection fills
        /// it on each SubExecute.
        /// </summary>
        List<String> specialCommands = new List<String>();

        public RunAutoCADCommand()
        {
            InitializeComponent();
            DisplayName = LocalizedStrings.GetString("ExecuteQUADATORCommand");
        }
        
        #region Variables

        /// <summary>
        /// Backing dependency property for Parameters, which lets the value be bound rather than
        /// only set as a literal.
        /// </summary>
        public static DependencyProperty ParametersProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Parameters", typeof(System.String), typeof(Autodesk.Gis.Map.Workflow.Activities.RunAutoCADCommand));
        /// <summary>
        /// Written by isExecutingCmdOpenNewWithParameter and read by
        /// codeActivity_ExecuteOpenNewWithParameters, so the condition must run before that
        /// handler.
        /// </summary>
        string globalCommandName = null;

        private InvokeAutoCADCommand asyncCommandActivity;
        private IfElseBranchActivity ifElseBranchActivity2;
        private IfElseBranchActivity ifElseBranchActivity1;
        private IfElseBranchActivity openNewBranchActivity;
        private IfElseActivity ifElseActivity1;
        private CodeActivity codeActivity;
        private CodeActivity openNewCodeActivity;
        #endregion

        #region Public Properties

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Description("CommandName")]
        [MapWorkflowDisplayName("Command")]
        [MapCategory("Required Input Parameters")]
        [System.ComponentModel.Browsable(false)]
        public String Command { get; set; }

        [BindEditorProperty(true, false, true)]
        [MapWorkflowDisplayName("Parameters")]
        [MapCategory("Optional Input Parameters")]
        [System.ComponentModel.Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Description("ParametersForCommand")]
        public String Parameters
        {
            get
            {
                return ((String)(base.GetValue(RunAutoCADCommand.ParametersProperty)));
            }
            set
            {
                base.SetValue(RunAutoCADCommand.ParametersProperty, value);
            }
        }
        #endregion

        /// <summary>
        /// Declares Command as a required string so validation reports the localized message when
        /// it is unset; Parameters stays optional.
        /// </summary>
        protected override void InitializeValidation()
        {
            ActivityValidationItems validationItems = new ActivityValidationItems();

            validationItems.Items.Add(new ActivityValidationItem("Command", typeof(String), LocalizedStrings.GetString("CommandNotSet")));

            this.validationInfo.RequiredProperties.Add(validationItems);

            base.InitializeValidation();
        }

        /// <summary>
        /// Synchronous branch. Parameters is split on single spaces with empty pieces dropped, so
        /// Command "ZOOM" with Parameters "a  b" is sent as { "ZOOM", "a", "b" }, each as a string
        /// item.
        /// </summary>
        private void codeActivity_ExecuteCode(object sender, EventArgs e)
        {
            WriteTrace("Sending " + Command + " for execution");

            if (!String.IsNullOrEmpty(Parameters))
            {
                string[] args = Parameters.Split(new string[] { " " }, System.StringSplitOptions.RemoveEmptyEntries);

                List<string> a = new List<string>();
                a.Add(Command);

                foreach (string x in args)
                {
                    a.Add(x);
                }
                ExecQuadatorCommandHelper.ExecuteCommand(a.ToArray()); //adding parameter
            }
            else
            {
                ExecQuadatorCommandHelper.ExecuteCommand(new object[] { Command }); // passing only command
            }
            
            WriteTrace("Completing " + Command + " execution");
        }

        void createSpecialCmdCollection()
        {
            specialCommands.Add("CLOSE");
            specialCommands.Add("_CLOSE");
            specialCommands.Add("_QUIT");
            specialCommands.Add("QUIT");
            specialCommands.Add("_EXIT");
            specialCommands.Add("EXIT");
        }

        /// <summary>
        /// Runs before the child tree; an empty Parameters becomes null and any other value is
        /// trimmed, so "  x " reaches the child as "x".
        /// </summary>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            base.SubExecute(executionContext);

            createSpecialCmdCollection();

            Parameters = String.IsNullOrEmpty(Parameters) ? null : Parameters.Trim();
            // The child keeps its own Command and Parameters, so they are copied here before the
            // if/else tree is evaluated.
            asyncCommandActivity.Command = this.Command;
            asyncCommandActivity.Parameters = this.Parameters;
        }
		
        /// <summary>
        /// Condition for the InvokeAutoCADCommand branch; true routes to that child, and false
        /// falls through to the synchronous code branch. UseSendCommand is reset to true on every
        /// evaluation and cleared only when no parameters are given.
        /// </summary>
        bool usingASyncExecution()
        {
            this.asyncCommandActivity.UseSendCommand = true;
            string globalCommandName = ExecQuadatorCommandHelper.GetGlobalCommandName(this.Command).ToUpper();

            // when command name is "QUIT", "CLOSE" or "EXIT"
            if (specialCommands.Contains(globalCommandName))
            {
                if (Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.IsApplicationContext)
                {
                    return true;
                }
                else
                    return false;
            }

            //for  executing Other Autocad commands, while executing Mapczar in Scripting context
            if (isExecutingInScriptingContext())
            {
                return false;
            }
            
            //executing within document context, since some AutoCAD  commands while running
            //e.g Explode - asks for explode objects limit, which only comes UI Command line, not scripting command line
            if (String.IsNullOrEmpty(Parameters))
            {
                this.asyncCommandActivity.UseSendCommand = false;
                return true;
            }

            // Mapczar commands  needs not other  special   handling
            return true;
        }

        /// <summary>
        /// Tests bit 0x4 of CMDACTIVE; a value of 5 has that bit set and yields true, while 1 does
        /// not.
        /// </summary>
        bool isExecutingInScriptingContext()
        {
            short CMDACTIVE = (short)quadatorApp.GetSystemVariable("CMDACTIVE");
            int QUADATOR_CMD_ACTIVE_SCRIPT = 0x4;
            return ((CMDACTIVE & QUADATOR_CMD_ACTIVE_SCRIPT) == QUADATOR_CMD_ACTIVE_SCRIPT);
        }

        private void isExecutingInDocContext(object sender, ConditionalEventArgs e)
        {
            e.Result = usingASyncExecution();
        }

        /// <summary>
        /// Condition for the first branch. It is true only in application context, only when the
        /// global name uppercases to OPEN, NEW or QNEW with or without a leading underscore, and
        /// only when Parameters is set or no document is active.
        /// </summary>
        private void isExecutingCmdOpenNewWithParameter(object sender, ConditionalEventArgs e)
        {
            globalCommandName = ExecQuadatorCommandHelper.GetGlobalCommandName(Command).ToUpper();
            e.Result = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.IsApplicationContext
                && ((!string.IsNullOrEmpty(Parameters) ||
                Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument == null)
                && (globalCommandName == "_OPEN" || globalCommandName == "_NEW" || globalCommandName == "_QNEW"
                 || globalCommandName == "OPEN" || globalCommandName == "NEW" || globalCommandName == "QNEW"));
        }

        /// <summary>
        /// Acts on the name cached by the condition. OPEN variants open Parameters as a file with
        /// the read-only flag false. NEW and QNEW variants create a document with Parameters passed
        /// as the template name. Any other name does nothing.
        /// </summary>
        void codeActivity_ExecuteOpenNewWithParameters(object sender, EventArgs e)
        {
            if (globalCommandName == "_OPEN" || globalCommandName == "OPEN")
            {
                Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Open((Parameters), false);
            }
            else if (globalCommandName == "_NEW" || globalCommandName == "NEW" || globalCommandName == "_QNEW" || globalCommandName == "QNEW")
            {
                Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Add(Parameters);
            }
        }

        /// <summary>
        /// Branches are added in the order open/new, async, code, and the last has no condition, so
        /// IfElseActivity runs it only when both earlier conditions are false. CanModifyActivities
        /// is opened and closed around the edits.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "ExecuteQuadatorCommand";
            CodeCondition docContextCondition = new CodeCondition();
            CodeCondition openNewCondition = new CodeCondition();
            this.ifElseBranchActivity2 = new IfElseBranchActivity();
            this.ifElseBranchActivity1 = new IfElseBranchActivity();
            this.openNewBranchActivity = new IfElseBranchActivity();
            this.ifElseActivity1 = new IfElseActivity();
            this.codeActivity = new CodeActivity();
            this.openNewCodeActivity = new CodeActivity();
            this.openNewCodeActivity.Name = "openNewCodeActivity";
            this.asyncCommandActivity = new InvokeAutoCADCommand();

            openNewCondition.Condition += new EventHandler<ConditionalEventArgs>(this.isExecutingCmdOpenNewWithParameter);
            this.openNewBranchActivity.Condition = openNewCondition;
            this.openNewBranchActivity.Name = "openNewBranchActivity";
            this.openNewBranchActivity.Activities.Add(this.openNewCodeActivity);

            this.ifElseBranchActivity2.Name = "ifElseBranchActivity2";
            this.ifElseBranchActivity2.Activities.Add(this.codeActivity);

            docContextCondition.Condition += new EventHandler<ConditionalEventArgs>(this.isExecutingInDocContext);
            this.ifElseBranchActivity1.Condition = docContextCondition;
            this.ifElseBranchActivity1.Name = "ifElseBranchActivity1";
            this.ifElseBranchActivity1.Activities.Add(this.asyncCommandActivity);

            this.ifElseActivity1.Activities.Add(this.openNewBranchActivity);
            this.ifElseActivity1.Activities.Add(this.ifElseBranchActivity1);
            this.ifElseActivity1.Activities.Add(this.ifElseBranchActivity2);
            this.ifElseActivity1.Name = "ifElseActivity1";

            this.codeActivity.ExecuteCode += new EventHandler(this.codeActivity_ExecuteCode);
            this.openNewCodeActivity.ExecuteCode += new EventHandler(this.codeActivity_ExecuteOpenNewWithParameters);

            this.Activities.Add(this.ifElseActivity1);
            this.CanModifyActivities = false;
        }
    }

    /// <summary>
    /// Toolbox entry for the activity, showing the same localized name; the serialization
    /// constructor lets the designer restore the item.
    /// </summary>
    public class RunAutoCADCommandToolboxItem : ActivityToolboxItem
    {
        public RunAutoCADCommandToolboxItem(Type type) : base(type)
        {
            DisplayName = LocalizedStrings.GetString("ExecuteQUADATORCommand");
        }

        public RunAutoCADCommandToolboxItem(SerializationInfo info, StreamingContext context) : base(info, context)
        { }
    }


    //class to run core engine command
    public static class ExecQuadatorCommandHelper
    {
        private const string QUADATOR_EXE = "quadator.exe";

        private const short RTSTR = 5005;
        private const short RTNORM = 5100;
        private const short RTNONE = 5000;
        private const short RTREAL = 5001;
        private const short RT3DPOINT = 5009;
        private const short RTLONG = 5010;
        private const short RTSHORT = 5003;
        private const short RTENAME = 5006;
        private const short RTPOINT = 5002;
        /// <summary>
        /// Maps exact runtime types to result-buffer type codes; the static constructor fills it
        /// once, and afterwards it is only read.
        /// </summary>
        static Hashtable resTypes;

        #region DLLImports
        [DllImport(QUADATOR_EXE, CallingConvention = CallingConvention.Cdecl)]
        [System.Security.SuppressUnmanagedCodeSecurity]
        private static extern int acedCmd(IntPtr resbuf);

        [DllImport(QUADATOR_EXE)]
        public extern static int acedGetCName([In, MarshalAs(UnmanagedType.LPWStr)] String cmd, ref IntPtr result);

        [System.Runtime.InteropServices.DllImport("acdb18.dll")]
        public extern static void quadator_free(IntPtr param0);
        #endregion

        static ExecQuadatorCommandHelper()
        {
            resTypes = new Hashtable();
            
            resTypes[typeof(string)] = RTSTR;
            resTypes[typeof(double)] = RTREAL;
            resTypes[typeof(Point3d)] = RT3DPOINT;
            resTypes[typeof(ObjectId)] = RTENAME;
            resTypes[typeof(int)] = RTLONG;
            resTypes[typeof(short)] = RTSHORT;
            resTypes[typeof(Point2d)] = RTPOINT;
        }

        /// <summary>
        /// Asks acedGetCName for the global form of a command name. On RTNORM the returned native
        /// string is copied and the buffer freed; otherwise the input comes back unchanged.
        /// </summary>
        public static string GetGlobalCommandName(string command)
        {            
            string globalName = command;
            IntPtr result = new IntPtr();

            int res = acedGetCName(command, ref result);
            if (res == RTNORM)
            {
                globalName = Marshal.PtrToStringAuto(result);
                quadator_free(result);
            }

            return globalName;
        }
       
        /// <summary>
        /// The lookup uses the exact runtime type, so a long, float or bool is rejected with
        /// InvalidOperationException rather than converted.
        /// </summary>
        static TypedValue TypedValueFromObject(object val)
        {
            Type valType = val.GetType();
            if (!resTypes.ContainsKey(valType))
                throw new InvalidOperationException("Unsupported type in Command() method");

            return new TypedValue((short)resTypes[valType], val);
        }

        /// <summary>
        /// In application context nothing runs and 0 is returned. Otherwise each argument becomes a
        /// typed item in a result buffer that is disposed after the call, and acedCmd's return code
        /// is passed back. With no arguments the command call is skipped and 0 is returned.
        /// </summary>
        public static int ExecuteCommand(params object[] args)
        {
            if (Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.IsApplicationContext)
            {
                return 0;
            }
            int res = 0;

            int argsCount = 0;
            using (ResultBuffer resbuf = new ResultBuffer())
            {
                foreach (object val in args)
                {
                    resbuf.Add(TypedValueFromObject(val));
                    argsCount++;
                }

                if (argsCount > 0)
                {
                    // If the command fails, it will send a beep to the console and if there is an open command
                    // document it will also append a carrot (^), so we have to temporarily disable CMDECHO
                    string users1 = (string)Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("USERS1");  // HKEY_CURRENT_USER\QUADATOR-Gxx:409\Profiles\<<Unnamed Profile>>\General Configuration
                    // If USERS1 equals DEBUG, ignoring case, CMDECHO is forced to 1 for the call.
                    // Otherwise a nonzero CMDECHO is set to 0, so 1 becomes 0 during the call and
                    // 1 afterwards, while a CMDECHO already at 0 is left alone.
                    bool debug = String.Compare(users1, "DEBUG", true) == 0;
                    int cmd = debug ? 1 : 0;
                    object oCmdEcho = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("CMDECHO");
                    short curCmdEcho = (short)oCmdEcho;
                    if (curCmdEcho != 0 || debug)
                        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CMDECHO", cmd);

                    res = acedCmd(resbuf.UnmanagedObject);
                    // Restores the value read before the call, using the same test so that an
                    // untouched variable is not rewritten.
                    if (curCmdEcho != 0 || debug)
                        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("CMDECHO", oCmdEcho);
                }
            }

            return res;
        }
    }
}
