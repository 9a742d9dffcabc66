/*
 * Lists the feature sources in the MapGuide library repository as an output list of full resource
 * IDs, for later steps that need a connection. Evaluate does the work, and it runs both when the
 * activity executes and when the designer evaluates output parameters. Besides the Connections
 * list, it fills two dictionaries that map each short resource name to its full ID and back.
 * GetPropertyDisplayName and GetPropertyValue use them to show short names in the designer and to
 * turn a chosen short name back into the full ID, falling back to the base class for unknown
 * values. Nothing is listed while no AutoCAD document is open.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.ObjectData;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Gis.Map.ImportExport;
using Autodesk.Gis.Map.Project;
using Autodesk.Gis.Map.Utilities;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.Gis.Map.Platform;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using System.Diagnostics;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Platform.Utils;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Design;
using Autodesk.Gis.Map.Workflow.Templates;
using System.Xml;
using Autodesk.Map.Workflow.Activities;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    [Description("Describes a connection established through Data Connect dialog")]
    [ToolboxItem(typeof(DescribeExistingConnectionToolboxItem))]
    [ToolboxBitmap(typeof(DescribeExistingConnections), "Resources.provide_existing_connection_details.ico")]
    [Designer(typeof(Autodesk.Gis.Map.Workflow.ComponentModel.DefaultMapActivityDesigner), typeof(System.ComponentModel.Design.IDesigner))]
    public class DescribeExistingConnections : MapSequence
    {
        #region Methods

        #region Construction

        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "DescribeExistingConnections";
            this.CanModifyActivities = false;
        }
        #endregion

        #region Constructors
        public DescribeExistingConnections()
        {
            InitializeComponent();
            this.DisplayName = LocalizedStrings.GetString("DescribeExistingConnections");
        }
        #endregion

        /// <summary>
        /// Each load starts with a fresh empty Connections list, so IDs from an earlier evaluation
        /// are not carried into the run.
        /// </summary>
        protected override void OnActivityExecutionContextLoad(IServiceProvider provider)
        {
            Connections = new List<string>();
            base.OnActivityExecutionContextLoad(provider);
        }

        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            Evaluate();
        }

        public override string GetPropertyDisplayName(object propValue)
        {
            // Only string values found by the last Evaluate are translated; for example the ID of
            // a source named Roads in a Data folder shows as Roads, and anything else goes to the
            // base class.
            if (propValue is string && this.propValueToDispName.ContainsKey(propValue as string))
            {
                return this.propValueToDispName[propValue as string];
            }

            return base.GetPropertyDisplayName(propValue);
        }

        public override object GetPropertyValue(string propDispName)
        {
            if (this.dispNameToPropValue.ContainsKey(propDispName))
            {
                return this.dispNameToPropValue[propDispName];
            }

            return base.GetPropertyValue(propDispName);
        }

        public override void EvaluateOutputParameters()
        {
            base.EvaluateOutputParameters();
            // Rebuilding here lets the designer offer the current feature sources for binding
            // before the workflow runs.
            Evaluate();
        }

        private void Evaluate()
        {
            // An existing list is cleared in place rather than replaced, so the same list object
            // receives the fresh IDs.
            if (this.Connections == null)
            {
                this.Connections = new List<string>();
            }
            else
            {
                this.Connections.Clear();
            }

            // Both maps are emptied first so that sources deleted since the last call do not
            // linger.
            this.dispNameToPropValue.Clear();
            this.propValueToDispName.Clear();

            // To make the Connections property up to date
            if (Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Count > 0)
            {
                MgByteReader reader = Util.ResourceService.EnumerateResources(new MgResourceIdentifier("Library://"), -1, "FeatureSource");
                string result = reader.ToString();
                XmlDocument xdoc = new XmlDocument();
                xdoc.LoadXml(result);

                // Each ResourceId element holds one full ID, and empty ones are skipped.
                foreach (XmlNode node in xdoc.GetElementsByTagName("ResourceId"))
                {
                    string connection = node.InnerText;

                    if (!string.IsNullOrEmpty(connection))
                    {
                        this.Connections.Add(connection);
                        MgResourceIdentifier resId = new MgResourceIdentifier(connection);
                        // When two feature sources share a short name in different folders, the
                        // later one takes that short name's entry.
                        this.dispNameToPropValue[resId.Name] = connection;
                        this.propValueToDispName[connection] = resId.Name;
                    }
                }
            }
        }
        #endregion

        #region properties

        #region Connections

        /// <summary>
        /// Output list of full feature source IDs, bindable to inputs that take a Connection ID.
        /// </summary>
        [MapCategory("OutputParameters")]
        [BindingRules(typeof(List<string>), new string[] { "Connection ID" })]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [MapWorkflowDescription("CollectionIdOfConnections")]
        [ReadOnly(true)]
        [MapWorkflowOutputDisplayName("Connections")]
        [Browsable(false)]
        public List<string> Connections
        {
            get
            {
                return (List<string>)GetValue(ConnectionsProperty);
            }
            set
            {
                SetValue(ConnectionsProperty, value);
            }
        }

        public static DependencyProperty ConnectionsProperty =
            DependencyProperty.Register("Connections", typeof(List<string>), typeof(DescribeExistingConnections));

        #endregion

        #region DispName to PropValue

        /// <summary>
        /// Maps a short resource name to its full ID, and the next field holds the reverse;
        /// Evaluate rebuilds both, and both stay empty until it runs.
        /// </summary>
        private Dictionary<string, string> dispNameToPropValue = new Dictionary<string, string>();
        private Dictionary<string, string> propValueToDispName = new Dictionary<string, string>();

        /// <summary>
        /// The setters replace the dictionary instances, and Evaluate then clears and fills
        /// whichever instance is current.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        internal Dictionary<string, string> DispNameToPropValue
        {
            get
            {
                return this.dispNameToPropValue;
            }
            set
            {
                this.dispNameToPropValue = value;
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        internal Dictionary<string, string> PropValueToDispName
        {
            get
            {
                return this.propValueToDispName;
            }
            set
            {
                this.propValueToDispName = value;
            }
        }
        #endregion

        #endregion
    }
}
