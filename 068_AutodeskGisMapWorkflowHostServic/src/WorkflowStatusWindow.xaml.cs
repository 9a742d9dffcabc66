/*
 * Shows workflow activity status from an XML string in a popup. Setting WorkflowStatus parses the
 * XML and binds the list view to the Activity elements under the Activities root. Clicking a
 * column header sorts the list: a new header sorts ascending, and clicking the same header again
 * flips the direction and swaps the arrow template. _lastHeaderClicked and _lastDirection carry
 * this state from one click to the next. The save button writes the raw status string to a file
 * picked in a Windows Forms save dialog.
 */
using System.Text;
using System.Windows.Controls.Primitives;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Media.Animation;
using System.Xml;
using Autodesk.Gis.Map.Workflow.Services;
using System.Windows.Forms;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.HostService
{
    /// <summary>
    /// Interaction logic for WorkflowStatusWindow.xaml
    /// </summary>
    internal partial class WorkflowStatusWindow : Popup
    {
        /// <summary>
        /// The header that currently shows an arrow template, so the next click can clear it. It is
        /// null until the first sort.
        /// </summary>
        private GridViewColumnHeader _lastHeaderClicked = null;
        /// <summary>
        /// Direction of the last sort. It is only read when the same header is clicked again.
        /// </summary>
        private System.ComponentModel.ListSortDirection _lastDirection;
        /// <summary>
        /// The raw XML text, kept so that saving writes exactly what was assigned.
        /// </summary>
        private string workflowStatus;

        public string WorkflowStatus
        {
            get { return workflowStatus; }
            set 
            { 
                workflowStatus = value;
                // A null or empty value is stored but leaves the existing binding in place.
                if (!string.IsNullOrEmpty(workflowStatus))
                {
                    XmlDataProvider dataProvider = new XmlDataProvider();
                    XmlDocument document = new XmlDocument();
                    // LoadXml throws on malformed XML, and the value has already been stored by
                    // then.
                    document.LoadXml(workflowStatus.ToString());
                    dataProvider.Document = document;
                    dataProvider.XPath = "Activities";
                    System.Windows.Data.Binding myBinding = new System.Windows.Data.Binding();
                    // With the provider at "Activities" and this binding at "Activity", the list
                    // gets one item per Activity child element of the root.
                    myBinding.XPath = "Activity";
                    myBinding.Source = dataProvider;
                    workflowStatusListView.SetBinding(ItemsControl.ItemsSourceProperty, myBinding);
                }
            }
        }

        public WorkflowStatusWindow()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Close button click event handler.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void closeButton_Click(object sender, RoutedEventArgs e)
        {
            this.IsOpen = false;
        }



        private void GridViewColumnHeaderClickedHandler(object sender, RoutedEventArgs e)
        {
            GridViewColumnHeader headerClicked = e.OriginalSource as GridViewColumnHeader;
            // Clicks that do not come from a GridViewColumnHeader, or from a header with no
            // Column, are ignored.
            if (headerClicked != null && headerClicked.Column != null)
            {
                if (_lastHeaderClicked != null)
                {
                    // Removes the arrow from the previously sorted column before a new arrow is
                    // applied.
                    _lastHeaderClicked.Column.HeaderTemplate = null;
                }
 
                System.ComponentModel.ListSortDirection direction;
 
                // If the clicked header is a new one then sort Ascending.
                if (headerClicked != _lastHeaderClicked)
                {
                    // Example: clicking one header three times sorts Ascending, then Descending,
                    // then Ascending again.
                    direction = System.ComponentModel.ListSortDirection.Ascending;
                }
                else
                {
                    // If this is the same header then
                    // Sort Descending if the last direction was Ascending
                    // or Sort Ascending if the last direction was Descending
 
                    if (_lastDirection == System.ComponentModel.ListSortDirection.Ascending)
                    {
                        direction = System.ComponentModel.ListSortDirection.Descending;
                    }
                    else
                    {
                        direction = System.ComponentModel.ListSortDirection.Ascending;
                    }
                }

                // The header text becomes the sort property name, so it must match a property on
                // the bound items.
                string header = headerClicked.Column.Header as string;
                Sort(header, direction);

                if (direction == System.ComponentModel.ListSortDirection.Ascending)
                {
                    headerClicked.Column.HeaderTemplate = Resources["HeaderTemplateArrowUp"] as DataTemplate;
                }
                else
                {
                    headerClicked.Column.HeaderTemplate = Resources["HeaderTemplateArrowDown"] as DataTemplate;
                }

                // Update the reference to the last header that was clicked
                _lastHeaderClicked = headerClicked;
                // Saved so the next click on this same header can flip the direction.
                _lastDirection = direction;
            }
        }

        private void Sort(string sortBy, System.ComponentModel.ListSortDirection direction)
        {
            // Clearing first keeps a single sort key, so earlier column sorts are not kept as
            // secondary keys.
            workflowStatusListView.Items.SortDescriptions.Clear();
            System.ComponentModel.SortDescription sd = new System.ComponentModel.SortDescription(sortBy, direction);
            workflowStatusListView.Items.SortDescriptions.Add(sd);
            // Re-applies the new sort description to the displayed items.
            workflowStatusListView.Items.Refresh();
        }

        /// <summary>
        /// Save workflow button click handler to save the status.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void saveWorkflowButtonClicked(object sender, RoutedEventArgs e)
        {
            SaveFileDialog saveDialog = new SaveFileDialog();
            // CheckFileExists is off so the dialog also accepts a file that does not exist yet,
            // letting a new log file be created here.
            saveDialog.CheckFileExists = false;
            // Together with AddExtension, this adds an extension when the typed name has none.
            saveDialog.DefaultExt = "*.xml";
            saveDialog.Filter = LocalizedStrings.GetString("WorkflowLogFilter");
            saveDialog.AddExtension = true;
            DialogResult result = saveDialog.ShowDialog();
            if (result == System.Windows.Forms.DialogResult.OK)
            {
                // This StreamWriter constructor overwrites an existing file. A null status writes
                // an empty file.
                System.IO.StreamWriter textWriter = new System.IO.StreamWriter(saveDialog.FileName);
                textWriter.Write(workflowStatus);
                textWriter.Close();
            }
        }

    }
}
