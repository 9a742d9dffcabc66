/*
 * Lists the files and immediate subfolders of one directory as workflow outputs, and adds a
 * designer verb that inserts a ForEach loop over the file list. Directory and SearchPattern are
 * the inputs. When the activity is loaded into an execution context, Files and Directories are set
 * to new empty lists, which SubExecute then replaces with the listing. ValidateActivity marks
 * Directory as required at design time, and SubExecute still rejects an empty path at run time.
 * The verb handler binds the new loop's collection to this activity's Files property by name and
 * places the loop right after this activity in the parent designer.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Text;
using System.Workflow.ComponentModel;
using System.IO;
using System.ComponentModel;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using System.Workflow.Activities;
using Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    [Description("Exposes a directory content")]
    [ToolboxItem(typeof(DescribeDirectoryToolboxItem))]
    [ToolboxCategory(typeof(UtilityCategory))]
    public class DescribeDirectory : MapSequence
    {
        /// <summary>
        /// The bindable properties are stored as dependency properties, so other activities can
        /// bind to Directory as an input and to Files or Directories as outputs.
        /// </summary>
        public static DependencyProperty DirectoryProperty = DependencyProperty.Register("Directory", typeof(String), typeof(DescribeDirectory));
        public static DependencyProperty FilesProperty = DependencyProperty.Register("Files", typeof(List<string>), typeof(DescribeDirectory));
        public static DependencyProperty DirectoriesProperty = DependencyProperty.Register("Directories", typeof(ICollection), typeof(DescribeDirectory));

        /// <summary>
        /// This is a plain field rather than a dependency property, so SearchPattern can be set but
        /// cannot be bound to another activity's value.
        /// </summary>
        private String searchPattern;

        [DebuggerNonUserCode()]
        private void InitializeComponent()
        {
            this.Name = "DescribeDirectory";
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapCategory("Required Input Parameters")]
        [MapWorkflowDisplayName("Directory")]
        [Description("Directory to be described")]
        [Editor(typeof(FolderUIEditor), typeof(UITypeEditor))]
        [System.ComponentModel.Browsable(false)]
        public string Directory
        {
            get
            {
                return ((string)(base.GetValue(DescribeDirectory.DirectoryProperty)));
            }
            set
            {
                base.SetValue(DescribeDirectory.DirectoryProperty, value);
            }
        }

        [Description("List of files")]
        [System.ComponentModel.Browsable(false)]
        [ReadOnly(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [MapCategory("OutputParameters")]
        public List<string> Files
        {
            get
            {
                return ((List<string>)(base.GetValue(DescribeDirectory.FilesProperty)));
            }
            set
            {
                base.SetValue(DescribeDirectory.FilesProperty, value);
            }
        }

        [MapCategory("OutputParameters")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [Description("List of sub directories")]
        [System.ComponentModel.Browsable(false)]
        [ReadOnly(true)]
        public List<string> Directories
        {
            get
            {
                return ((List<string>)(base.GetValue(DescribeDirectory.DirectoriesProperty)));
            }
            set
            {
                base.SetValue(DescribeDirectory.DirectoriesProperty, value);
            }
        }

        [Description("Search pattern to be used for exposing files")]
        [MapCategory("Optional Input Parameters")]
        [System.ComponentModel.Browsable(false)]
        [MapWorkflowDisplayName("Filter")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string SearchPattern
        {
            get
            {
                // A null or empty pattern falls back to "*.*", and the fallback is stored, so the
                // getter never returns an empty pattern. For example, setting "" and reading it
                // back gives "*.*".
                if (String.IsNullOrEmpty(searchPattern))
                {
                    searchPattern = "*.*";
                }
                return searchPattern;
            }
            set
            {
                searchPattern = value;
            }
        }

        public override void ValidateActivity()
        {
            base.ValidateActivity();
            ActivityValidationItems requiredPropertyList = new ActivityValidationItems();
            // Registers Directory as the one required input, with its localized message, in the
            // validation info kept by the base class.
            requiredPropertyList.Items.Add(new ActivityValidationItem("Directory", typeof(string), LocalizedStrings.GetString("DirectoryNotSet")));
            validationInfo.RequiredProperties.Add(requiredPropertyList);
        }

        public DescribeDirectory()
        {
            InitializeComponent();
            DisplayName = LocalizedStrings.GetString("ExposeDirectoryContents");
        }

        protected override void OnActivityExecutionContextLoad(IServiceProvider provider)
        {
            // Fresh empty lists are created here, so activities bound to the outputs see empty
            // lists rather than null until SubExecute assigns the listing.
            Files = new List<string>();
            Directories = new List<string>();
            base.OnActivityExecutionContextLoad(provider);
        }

        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // Null is turned into an empty string first so ExpandEnvironmentVariables always gets
            // a string. %VAR% tokens are expanded, so "%TEMP%\out" becomes the temp folder path
            // followed by \out.
            string directory = Environment.ExpandEnvironmentVariables(Directory ?? string.Empty);

            if (String.IsNullOrEmpty(directory))
            {
                // An unset or empty Directory stops the run with this exception before any
                // GetFiles call is made with an empty path.
                throw new ApplicationException(LocalizedStrings.GetString("DirectoryIsEmpty"));
            }
            string[] fileStr = null;

            if (!String.IsNullOrEmpty(SearchPattern))
            {
                // Only the top level is searched because no SearchOption is passed. The returned
                // paths start with the directory as given. A missing directory makes GetFiles
                // throw, which ends the activity.
                fileStr = System.IO.Directory.GetFiles(directory, this.SearchPattern);
            }
            else
            {
                fileStr = System.IO.Directory.GetFiles(directory);
            }
            // Replaces the empty list created at load time with a new list.
            Files = fileStr.ToList();

            // All subfolders are listed; the file filter does not apply to them.
            string[] directoryStr = System.IO.Directory.GetDirectories(directory);
            // Only immediate subfolders are returned, as paths in the same form as the files;
            // nested folders are not walked.
            Directories = directoryStr.ToList();
        }

        /// <summary>
        /// Adds one verb to the inherited ones. Choosing it runs OnAppendForEachActivity.
        /// </summary>
        public override List<System.Workflow.ComponentModel.Design.ActivityDesignerVerb> GetVerbs()
        {
            List<System.Workflow.ComponentModel.Design.ActivityDesignerVerb> verbs = base.GetVerbs();
            //Add Wrap with ForEachActivity
            base.AddVerbsHelper(verbs, LocalizedStrings.GetString("ForEachLoop"), typeof(ForEach), OnAppendForEachActivity);
            return verbs;
        }

        private void OnAppendForEachActivity(object sender, EventArgs e)
        {
            // The loop gets an empty SequenceActivity body that child activities can be added to.
            ForEach forEach = new ForEach();
            forEach.Activities.Add(new SequenceActivity());
            string parentName = this.Name;
            // FilesProperty.ToString() gives the registered name "Files". The bind therefore holds
            // this activity's name and that property name as strings.
            string propName = FilesProperty.ToString(); ;
            ActivityBind collectionBind = new ActivityBind(parentName, propName);
            forEach.SetBinding(ForEach.CollectionProperty, collectionBind);
            //If designer is null, then  don't harm. 
            //this path will be taken if the child activities are getting deserialized i.e. this activity is being loaded in the designer
            if (this.designer != null)
            {
                //Get the parent designer
                System.Workflow.ComponentModel.Design.CompositeActivityDesigner parentDesigner = this.designer.ParentDesigner;
                if (parentDesigner != null)
                {
                    System.Workflow.ComponentModel.Activity thisActivity = null;
                    //Get the child activity
                    foreach (Activity act in this.Parent.Activities)
                    {
                        if (act.Name == parentName)
                        {
                            thisActivity = act;
                            break;
                        }
                    }
                    //Insert the activity after the index
                    int oldCount = parentDesigner.ContainedDesigners.Count;
                    // Inserts the loop just after this activity. For example, when this activity
                    // is at sibling index 2, the hit-test index is 3.
                    System.Workflow.ComponentModel.Design.CompositeActivityDesigner.InsertActivities(parentDesigner, new System.Workflow.ComponentModel.Design.ConnectorHitTestInfo(
                        parentDesigner, System.Workflow.ComponentModel.Design.HitTestLocations.Designer, this.Parent.Activities.IndexOf(thisActivity) + 1), new List<Activity>((new Activity[] { forEach })).AsReadOnly(), string.Empty);
                    // The last contained designer is brought into view only when the insert made
                    // the designer count grow.
                    if (parentDesigner.ContainedDesigners.Count > oldCount && parentDesigner.ContainedDesigners.Count > 0)
                        parentDesigner.ContainedDesigners[parentDesigner.ContainedDesigners.Count - 1].EnsureVisible();
                    // Calls the inherited refresh once the insert is done.
                    RefreshDesigner();
                }
            }
        }
    }
}
