using System;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace Autodesk.Gis.Map.Workflow.Services
{
    /// <summary>
    /// Interaction logic for StatusLogForm.xaml
    /// </summary>
    public partial class StatusLogForm : System.Windows.Window
    {
        /// <summary>
        /// This is the lower limit for the stretched Description column when the window is narrow.
        /// </summary>
        private const double MinimumColumnWidth = 60;

        #region Member Variables
        /// <summary>
        /// the form title with document name
        /// </summary>
        private string _originalTitle;
        private string _workflowName;

        private readonly string TitleSeparator = " - ";
        private event ZoomToActivityHandler OnZoomToActivity;
        #endregion Member Variables

        #region Constructor
        /// <summary>
        /// Constructor for the designer, designer does not support parameters
        /// </summary>
        private StatusLogForm()
        {
            InitializeComponent();
            this._originalTitle = this.Title;
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="statusFilePath">status file to load</param>
        public StatusLogForm(string statusFilePath, ZoomToActivityHandler handler)
        {
            // The handler is attached before the log is loaded, so it is already in place when
            // rows become clickable.
            InitializeComponent();
            this._originalTitle = this.Title;

            if (handler != null)
            {
                this.OnZoomToActivity += handler;
            }

            // Loading reads the file synchronously inside the constructor. Any read or XML error
            // propagates to the caller.
            this.LoadLogFile(statusFilePath);
        }
        #endregion Constructor

        #region Control Events
        /// <summary>
        /// Workflow status window loaded
        /// </summary>
        /// <param name="sender">object sender</param>
        /// <param name="e">event param</param>
        private void StatusLogForm_Loaded(object sender, RoutedEventArgs e)
        {
            // it will solve a strange bugs.
            this.logListView.BeginInit();

            // Description takes the width left over after the other columns. The 30 reserves room
            // for margins and the scrollbar. For example, 800 - 50 - 120 - 150 - 60 - 80 - 30
            // gives 310.
            double width = this.logListView.ActualWidth - this.ResultColumn.ActualWidth -
                            this.NameColumn.ActualWidth - this.WorkflowColumn.ActualWidth - 
                            this.IDColumn.ActualWidth - this.DurationColumn.ActualWidth - 30;
            // This keeps Description visible when the other columns fill the list.
            if (width < MinimumColumnWidth)
            {
                width = MinimumColumnWidth;
            }

            this.DescriptionColumn.Width = width;

            this.logListView.EndInit();
            this.logListView.UpdateLayout();
        }

        /// <summary>
        /// Workflow status item selected
        /// </summary>
        /// <param name="sender">object sender</param>
        /// <param name="e">event param</param>
        private void logListViewItem_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            ListViewItem selectedItem = sender as ListViewItem;
            if (selectedItem == null)
                return;

            // Only rows bound to ActivityExecutionType can zoom to a step.
            ActivityExecutionType selectedStatusItem = selectedItem.Content as ActivityExecutionType;
            if (selectedStatusItem == null)
                return;

            // will raise the zome to activity event for every subscriber
            if (this.OnZoomToActivity != null)
            {
                // Only the ID of the clicked row is passed to subscribers.
                this.OnZoomToActivity(this, selectedStatusItem.ID);
            }
        }

        #endregion Control Events

        /// <summary>
        /// Load the given workflow execution log file
        /// </summary>
        /// <param name="filePath">workflow execution log file</param>
        public void LoadLogFile(string filePath)
        {
            XmlSerializer serializer = new XmlSerializer(typeof(WorkflowExecution));

            // DTDs are prohibited and no resolver is set, so the log cannot pull in external
            // entities.
            using (StreamReader reader = new StreamReader(filePath))
            using (XmlReader xmlReader = XmlReader.Create(reader, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null }))
            {
                WorkflowExecution workflowExecution = serializer.Deserialize(xmlReader) as WorkflowExecution;
                if (workflowExecution != null)
                {
                    // Only the file name without its extension goes into the title. The setter
                    // also updates the window title.
                    this.CurrentWorkflowName = Path.GetFileNameWithoutExtension(workflowExecution.FileName);

                    Array activityResults = workflowExecution.ActivityExecution;
                    // feed in the new list.
                    this.logListView.ItemsSource = activityResults;
                }
            }
        }

        /// <summary>
        /// Get/Set the current workflow name
        /// This will change the title bar
        /// </summary>
        public string CurrentWorkflowName
        {
            get
            {
                return this._workflowName;
            }
            set
            {
                this._workflowName = value;
                this.Title = this.FormatFormTitle(this._workflowName);
            }
        }

        /// <summary>
        /// Format the title bar
        /// </summary>
        /// <param name="docName">the workflow name</param>
        private string FormatFormTitle(string docName)
        {
            // With no name, the title falls back to the title captured from the XAML at
            // construction.
            if (string.IsNullOrEmpty(docName))
            {
                return this._originalTitle;
            }
            else
            {
                return this._originalTitle + this.TitleSeparator + docName;
            }
        }
    }
}
