/*
 * Runs its first enabled child activity once for each item of a bound collection, as a workflow
 * loop. Execute takes an enumerator over Collection and calls ExecuteNextActivity. That method
 * advances the enumerator, publishes the current item through IterationVariable, IterationString
 * and IterationInteger, and runs the child in a new execution context. When that child closes,
 * newActivity_Closed completes its context and calls ExecuteNextActivity again, so iterations run
 * one after another and never overlap. The enumerator field is the state shared between these
 * calls, and once it runs out of items the loop activity closes itself.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.Activities;
using System.Drawing;
using System.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Represents the iteration activity
    /// </summary>
    [ToolboxBitmap(typeof(ForEach), "Resources.ForEach.ico")]
    [Autodesk.Gis.Map.Workflow.ComponentModel.ToolboxCategory(typeof(UtilityCategory))]
    [Description("A loop to iterate over a container")]
    [System.ComponentModel.ToolboxItem(typeof(ForEachToolboxItem))]
    [System.Workflow.ComponentModel.Compiler.ActivityValidator(typeof(MapForEachValidator))]
    public class ForEach : SequenceActivity
    {
        /// <summary>
        /// Current position in Collection, created in Execute and advanced once per iteration in
        /// ExecuteNextActivity; replacing it while a loop is running would restart or skip items.
        /// </summary>
        private IEnumerator enumerator;

        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "ForEach";
            this.CanModifyActivities = false;
        }

        /// <summary>
        /// The dependency property for Collection
        /// </summary>
        public static DependencyProperty CollectionProperty = DependencyProperty.Register("Collection", typeof(ICollection), typeof(ForEach));

        /// <summary>
        /// Input bound in the designer; a null value makes Execute end the activity at once without
        /// running the child.
        /// </summary>
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)]
        [BrowsableAttribute(true)]
        [Autodesk.Gis.Map.Workflow.Resource.MapCategory("InputParameters")]
        [MapWorkflowDescription("Collection")]
        public ICollection Collection
        {
            get
            {
                return ((ICollection)(base.GetValue(ForEach.CollectionProperty)));
            }
            set
            {
                base.SetValue(ForEach.CollectionProperty, value);
            }
        }

        /// <summary>
        /// The dependency property for IterationVariable
        /// </summary>
        public static DependencyProperty IterationVariableProperty = DependencyProperty.Register("IterationVariable", typeof(object), typeof(ForEach));

        /// <summary>
        /// Output set before each iteration to the raw current item so the child can bind to it; it
        /// is hidden from the property grid and not serialized.
        /// </summary>
        [BrowsableAttribute(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [MapCategory("OutputParameters")]
        [MapWorkflowDisplayName("IterationVariable")]
        [MapWorkflowDescription("IterationVariable")]
        public object IterationVariable
        {
            get
            {
                return base.GetValue(ForEach.IterationVariableProperty);
            }
            set
            {
                base.SetValue(ForEach.IterationVariableProperty, value);
            }
        }

        /// <summary>
        /// The dependency property for IterationString
        /// </summary>
        public static DependencyProperty IterationStringProperty = DependencyProperty.Register("IterationString", typeof(string), typeof(ForEach));

        /// <summary>
        /// Output holding the current item's ToString text, or null when the item itself is null.
        /// </summary>
        [BrowsableAttribute(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [MapCategory("OutputParameters")]
        [MapWorkflowDisplayName("IterationString")]
        [MapWorkflowDescription("IterationString")]
        [BindingRulesAttribute(typeof(String), "Any Category")]
        public string IterationString
        {
            get
            {
                return ((string)(base.GetValue(ForEach.IterationStringProperty)));
            }
            set
            {
                base.SetValue(ForEach.IterationStringProperty, value);
            }
        }

        /// <summary>
        /// The dependency property for IterationInteger
        /// </summary>
        public static DependencyProperty IterationIntegerProperty = DependencyProperty.Register("IterationInteger", typeof(int), typeof(ForEach));

        /// <summary>
        /// Output holding the current item's text parsed as an int; text that is not an integer,
        /// and a null item, both give 0, e.g. "42" gives 42 while "4.2" or "abc" give 0.
        /// </summary>
        [BrowsableAttribute(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [MapCategory("OutputParameters")]
        [MapWorkflowDisplayName("IterationInteger")]
        [MapWorkflowDescription("IterationInteger")]
        [BindingRulesAttribute(typeof(Int32), "Any Category")]
        public int IterationInteger
        {
            get
            {
                return ((int)(base.GetValue(ForEach.IterationIntegerProperty)));
            }
            set
            {
                base.SetValue(ForEach.IterationIntegerProperty, value);
            }
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public ForEach()
        {
            this.InitializeComponent();
            this.Description = LocalizedStrings.GetString("ForEachDescription"); 
        }

        /// <summary>
        /// Execute implementation
        /// </summary>
        protected override ActivityExecutionStatus Execute(ActivityExecutionContext executionContext)
        {
            //No need to carry on if Collection is null
            if (this.Collection == null)
            {
                // Returning Closed ends the activity synchronously, with no child scheduled and no
                // iteration outputs set.
                return ActivityExecutionStatus.Closed;
            }
            // An empty collection still goes through ExecuteNextActivity, whose first MoveNext
            // fails and closes the activity.
            enumerator = Collection.GetEnumerator();

            ExecuteNextActivity(executionContext);
            
            // Executing keeps the loop open; it is closed later by CloseActivity in
            // ExecuteNextActivity once the items run out.
            return ActivityExecutionStatus.Executing;
        }

        /// <summary>
        /// Iteration event to execute next iteration
        /// </summary>
        void newActivity_Closed(object sender, ActivityExecutionStatusChangedEventArgs e)
        {
            // Detaching first stops this handler from running again for the same iteration's
            // activity.
            e.Activity.Closed -= newActivity_Closed;

            // The sender serves as the context from which the finished iteration's context is
            // completed and the next iteration is scheduled.
            ActivityExecutionContext childExecutionContext = sender as ActivityExecutionContext;
            ActivityExecutionContextManager manager = childExecutionContext.ExecutionContextManager;
            //Grab hold of the execution context
            ActivityExecutionContext executionContext = manager.GetExecutionContext(e.Activity);
            //Complete the execution context
            manager.CompleteExecutionContext(executionContext);

            ExecuteNextActivity(childExecutionContext);            
        }

        private void ExecuteNextActivity(ActivityExecutionContext executionContext)
        {
            //Close off the activity if No more items to iterate
            if (!enumerator.MoveNext())
            {
                // This is the only place the loop closes, both for an empty collection and after
                // the last item.
                executionContext.CloseActivity();
                return;
            }
            //Get the next activity to execute
            Activity newActivity = EnabledActivities[0];
            // Each item gets its own context created from the same first enabled child, so a
            // child's state from one iteration does not carry over; further enabled children are
            // not run by this loop.
            ActivityExecutionContextManager manager = executionContext.ExecutionContextManager;
            //Create an execution context for the next activity
            ActivityExecutionContext newExecutionContext = manager.CreateExecutionContext(newActivity);
            Activity thisContextActivity = newExecutionContext.Activity;
            // The handler goes on the activity inside the new context, because that instance, not
            // the template, is the one that closes.
            thisContextActivity.Closed += newActivity_Closed;

            //set the properties for this activity
            IterationVariable = enumerator.Current;
            // A null item in the collection gives a null IterationString.
            IterationString = IterationVariable == null ? null : IterationVariable.ToString();
            // TryParse leaves tempInt at 0 when parsing fails, so a null or non-numeric string
            // yields 0 rather than an exception.
            int tempInt = 0;
            int.TryParse(IterationString, out tempInt);
            IterationInteger = tempInt;

            //Execute the next activity
            newExecutionContext.ExecuteActivity(thisContextActivity);
        }
    }
}
