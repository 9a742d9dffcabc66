/*
 * Shows a Yes/No message box during a workflow and halts the workflow when the user answers No.
 * Caption and Text are bindable inputs that the constructor fills with localized defaults. Result
 * is a bindable output that holds the name of the dialog result. SubExecute replaces null inputs
 * with empty strings, appends a localized string after a blank line, records the answer in Result,
 * and throws on No so the run stops.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Text;
using System.Windows.Forms;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.Activities;
using System.Workflow.Runtime;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.Map.Platform.Interop;
using Autodesk.Gis.Map.Workflow.Services.Utilities;
using System.Drawing;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    [Description("Prompts the user with a message")]
    [ToolboxCategory(typeof(UtilityCategory))]
    [Designer(typeof(DefaultMapActivityDesigner), typeof(System.ComponentModel.Design.IDesigner))]
    [ToolboxItem(typeof(PromptToolboxItem))]
    [ToolboxBitmap(typeof(Prompt), "Resources.PromptUser.ico")]
    public class Prompt : MapSequence
    {
        // DependencyProperty definitions
        public static DependencyProperty CaptionProperty = DependencyProperty.Register("Caption", typeof(string), typeof(Prompt));       
        public static DependencyProperty TextProperty = DependencyProperty.Register("Text", typeof(string), typeof(Prompt));
        /// <summary>
        /// Holds the name of the DialogResult, such as "Yes" or "No", so later activities can bind
        /// to the answer as a string.
        /// </summary>
        public static DependencyProperty ResultProperty = DependencyProperty.Register("Result", typeof(string), typeof(Prompt));

        #region Input Properties
        [MapWorkflowDescription("PromptDialogCaption")]
        [MapCategory("Required Input Parameters")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindEditorProperty(true, false, true)]
        [MapWorkflowDisplayName("TitleBar")]
        public string Caption
        {
            get
            {
                return ((string)(base.GetValue(Prompt.CaptionProperty)));
            }
            set
            {
                base.SetValue(Prompt.CaptionProperty, value);
            }
        } 		
        [MapWorkflowDescription("TextForPrompt")]
        [MapCategory("Required Input Parameters")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindEditorProperty(true, false, true)]
        [MapWorkflowDisplayName("Message")]
        public string Text
        {
            get
            {
                return ((string)(base.GetValue(Prompt.TextProperty)));
            }
            set
            {
                base.SetValue(Prompt.TextProperty, value);
            }
        } 		        
        #endregion

        #region Output Properties
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapWorkflowDescription("PromptResult")]
        [MapCategory("OutputParameters")]
        [ReadOnly(true)]
        public string Result
        {
            get
            {
                return ((string)(base.GetValue(Prompt.ResultProperty)));
            }
            set
            {
                base.SetValue(Prompt.ResultProperty, value);
            }
        } 		
        #endregion

		public Prompt()
		{
			InitializeComponent();
            // Result starts as "OK", a value distinct from the Yes and No answers that SubExecute
            // later stores.
            this.Result = DialogResult.OK.ToString();
            this.Text = LocalizedStrings.GetString("PromptMessage");
            this.Caption = LocalizedStrings.GetString("TextMessage");
            base.DisplayName = LocalizedStrings.GetString("PromptUser");
		}

        protected override void SubExecute(ActivityExecutionContext executionContext)
		{
            // A null input is replaced by assigning an empty string to the property itself, not
            // just to a local copy.
            if (this.Text == null)
            {
                this.Text = string.Empty;
            }

            if (this.Caption == null)
            {
                this.Caption = string.Empty;
            }
            // The message is the user text, then a blank line, then the localized string. An empty
            // Text gives a message that begins with the two line breaks.
            string formattedString = this.Text + Environment.NewLine + Environment.NewLine + LocalizedStrings.GetString("WantToContinue");
            // Blocks until the user answers. With YesNo buttons the answer is Yes or No.
            DialogResult result = MessageBox.Show(formattedString, this.Caption, MessageBoxButtons.YesNo);
            // Result is stored before the check, so it reads "No" even when the run is then
            // stopped.
            this.Result = result.ToString();

            if (result == DialogResult.No)
            {
                // The workflow is stopped by throwing, so a No answer surfaces as an exception
                // from this activity.
                throw new ApplicationException(LocalizedStrings.GetString("WorkflowStopped"));
            }
		}

        /// <summary>
        /// Sets the activity name while CanModifyActivities is opened, then closes it again.
        /// </summary>
        [DebuggerNonUserCode()]
		private void InitializeComponent()
		{
            this.CanModifyActivities = true;
			this.Name = "Prompt";
			this.CanModifyActivities = false;
		}
    }
}
