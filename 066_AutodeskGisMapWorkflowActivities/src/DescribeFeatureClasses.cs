/*
 * Produces the list of feature class names available through one connection, as an output for
 * later workflow steps. There are two paths. At design time, EvaluateOutputParameters either opens
 * a temporary FDO connection configured from the ConnectToFdoDataStore activity that Id is bound
 * to, or, when Id is set directly, asks the MapGuide feature service for the schemas and classes
 * of that resource. At run time, SubExecute always uses the feature service with the current Id
 * and names classes as schema:class. Both paths empty the existing list before filling it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Platform.Utils;
using System.Drawing.Design;
using System.Windows.Forms;
using Autodesk.Gis.Map.Workflow.Templates;
using OSGeo.FDO;
using OSGeo.FDO.ClientServices;
using Autodesk.Gis.Map.Platform;
using Autodesk.Map.Workflow.Activities;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Commands.Feature;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    [Description("Describe Feature Classes")]
    [ToolboxItem(typeof(DescribeFeatureClassesToolboxItem))]
    [ToolboxBitmap(typeof(DescribeFeatureClasses), "Resources.provide_a_list_of_feature_classes.ico")]
    public class DescribeFeatureClasses : MapSequence
    {
        #region Methods

        #region Construction

        [DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "DescribeFeatureClasses";
            this.CanModifyActivities = false;
        }
        #endregion

        #region Constructors
        public DescribeFeatureClasses()
        {
            InitializeComponent();
            this.DisplayName = LocalizedStrings.GetString("DescribeFeatureClasses");

            #region Initialize Feature Class Names
            // The output list exists from construction, so designer code that reads it before any
            // evaluation gets an empty list rather than null.
            this.FeatureClassNames = new List<string>();
            #endregion
        }
        #endregion

        protected override void InitializeValidation()
        {
            // Clearing first keeps repeated calls from registering the Id requirement twice and
            // lets a change of PromptAtRuntime drop it; Id is required only when PromptAtRuntime
            // is false.
            this.validationInfo.RequiredProperties.Clear();
            if (!PromptAtRuntime)
            {
                ActivityValidationItems avi = new ActivityValidationItems();
                avi.Items.Add(new ActivityValidationItem("Id", typeof(string), LocalizedStrings.GetString("ConnectionIdNotSet")));
                this.validationInfo.RequiredProperties.Add(avi);
            }

            base.InitializeValidation();
        }

        public override void EvaluateOutputParameters()
        {
            base.EvaluateOutputParameters();

            // As in SubExecute, an existing list is cleared in place rather than replaced.
            if (FeatureClassNames == null)
            {
                FeatureClassNames = new List<string>();
            }
            else
            {
                FeatureClassNames.Clear();
            }

            // Nothing is collected while no AutoCAD document is open, which leaves the list empty.
            if (Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Count > 0)
            {
                // Any exception from the lookup is swallowed, so a failing connection leaves the
                // list holding whatever names were added before the failure.
                try
                {
                    // A binding takes precedence over a literal Id: the FDO path runs only when
                    // the bound source activity is a ConnectToFdoDataStore, and a binding to any
                    // other activity adds nothing.
                    if (IsBindingSet(IdProperty))
                    {
                        ActivityBind ab = GetBinding(IdProperty);
                        // ab.Name is the name of the activity the binding points at, and it is
                        // used to fetch that activity from the workflow.
                        ConnectToFdoDataStore act = GetActivityByName(ab.Name) as ConnectToFdoDataStore;
                        if (act != null)
                        {
                            #region Fill FeatureClassNames: FDO Case
                            string fileName = act.FileName;
                            // The source must supply a file name or at least one connection
                            // parameter; otherwise no connection is attempted and the list stays
                            // empty.
                            if (string.IsNullOrEmpty(fileName) == false || act.ConnectionParameters.Count > 0)
                            {
                                IConnectionManager mgr = FeatureAccessManager.GetConnectionManager();
                                IConnection connection = mgr.CreateConnection(act.ProviderName);
                                IConnectionPropertyDictionary props = connection.ConnectionInfo.ConnectionProperties;
                            
                                // The SDF and SHP providers are configured from the file name
                                // alone, with the SDF file opened read-only; every other provider
                                // gets the source's parameters copied key by key.
                                if (act.ProviderName == "OSGeo.SDF.3.6")
                                {
                                    props.SetProperty("File", fileName);
                                    props.SetProperty("ReadOnly", "True");
                                }
                                else if (act.ProviderName == "OSGeo.SHP.3.6")
                                {
                                    props.SetProperty("DefaultFileLocation", fileName);
                                }
                                else
                                {
                                    foreach (string key in act.ConnectionParameters.Keys)
                                    {
                                        // Each parameter value is passed to FDO in its string
                                        // form.
                                        string value = act.ConnectionParameters[key].ToString();
                                        // do not save password
                                        if (key == "@RememberPassword")
                                        {
                                            continue;
                                        }
                                        props.SetProperty(key, value);
                                    }
                                }

                                // The temporary connection is closed once the classes are read,
                                // even when reading them throws.
                                connection.Open();
                                try
                                {
                                // DescribeSchema returns the schemas of the data store, and each
                                // class of each schema is visited by index.
                                IDescribeSchema schemaCmd = connection.CreateCommand(CommandType.CommandType_DescribeSchema) as IDescribeSchema;
                                FeatureSchemaCollection schemas = schemaCmd.Execute();
                                foreach (FeatureSchema schema in schemas)
                                {
                                    for (int nIndex = 0; nIndex < schema.Classes.Count; nIndex++)
                                    {
                                        ClassDefinition fc = schema.Classes[nIndex];
                                        // For the raster provider each feature, not each class,
                                        // becomes an entry: a class qualified as Default:Image
                                        // with a feature whose FeatId is 3 yields Default:Image:3.
                                        if (act.ProviderName == "Autodesk.Raster.3.6")
                                        {
                                            ISelect selectCommand = connection.CreateCommand(CommandType.CommandType_Select) as ISelect;
                                            selectCommand.SetFeatureClassName(fc.QualifiedName);

                                            IFeatureReader rasterReader = null;
                                            try
                                            {
                                            rasterReader = selectCommand.Execute();
                                            while (rasterReader.ReadNext())
                                            {
                                                string value = rasterReader.GetString("FeatId");
                                                this.FeatureClassNames.Add(fc.QualifiedName + ":" + value);
                                            }
                                            }
                                            finally
                                            {
                                                // The reader can be null when Execute throws, so it
                                                // is closed only if it was created; the select
                                                // command is disposed in every case.
                                                if (rasterReader != null)
                                                {
                                                    rasterReader.Close();
                                                    rasterReader.Dispose();
                                                }
                                                selectCommand.Dispose();
                                            }
                                        }
                                        else
                                        {
                                            // Is this FeatureClass Abstract ? (i.e. not concrete)
                                            // This if can be used to eliminate FeatureClass names that you do not want to display
                                            if (!fc.IsAbstract)
                                            {
                                                // Qualified names already carry the schema, in the
                                                // form schema:class.
                                                this.FeatureClassNames.Add(fc.QualifiedName);
                                            }
                                        }
                                    }
                                }
                                }
                                finally
                                {
                                    connection.Close();
                                }
                            }
                            #endregion
                        }
                    }
                    else if (string.IsNullOrEmpty(Id) == false)
                    {
                        #region Fill FeatureClassNames: Http Connection Case
                        // For a literal Id, the value is taken as a MapGuide resource ID and each
                        // class is listed as schema:class, for example Default:Parcels for class
                        // Parcels in schema Default.
                        MgResourceIdentifier resId = new MgResourceIdentifier(Id);
                        MgStringCollection schemas = Util.FeatureService.GetSchemas(resId);
                        for (int nSchemaIndex = 0, nSchemaCount = schemas.GetCount(); nSchemaIndex < nSchemaCount; nSchemaIndex++)
                        {
                            string strSchemaName = schemas.GetItem(nSchemaIndex);
                            // Classes are fetched per schema name, so a class name repeated across
                            // schemas still yields distinct entries.
                            MgStringCollection schemaCollection = Util.FeatureService.GetClasses(resId, schemas.GetItem(nSchemaIndex));
                            for (int nClassIndex = 0, nClassCount = schemaCollection.GetCount(); nClassIndex < nClassCount; nClassIndex++)
                            {
                                this.FeatureClassNames.Add(strSchemaName + ":" + schemaCollection.GetItem(nClassIndex));
                            }
                        }
                        #endregion
                    }
                }
                catch (Exception)
                {
                }
            }
        }
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // Unlike the design-time path, this always queries the MapGuide feature service, so Id
            // must hold a feature source resource ID; an empty value throws ConnectionIdNotSet
            // before the list is touched.
            if (string.IsNullOrEmpty(Id))
            {
                throw new ApplicationException(LocalizedStrings.GetString("ConnectionIdNotSet"));
            }

            // The list is cleared only after Id is checked, so a missing Id leaves the previous
            // names in place.
            if (FeatureClassNames == null)
            {
                FeatureClassNames = new List<string>();
            }
            else
            {
                FeatureClassNames.Clear();
            }

            MgResourceIdentifier resId = new MgResourceIdentifier(Id);
            // Failures from the feature service are not caught here and propagate out of the
            // activity.
            MgStringCollection schemas = Util.FeatureService.GetSchemas(resId);
            for (int nSchemaIndex = 0, nSchemaCount = schemas.GetCount(); nSchemaIndex < nSchemaCount; nSchemaIndex++)
            {
                string strSchemaName = schemas.GetItem(nSchemaIndex);
                MgStringCollection schemaCollection = Util.FeatureService.GetClasses(resId, schemas.GetItem(nSchemaIndex));
                for (int nClassIndex = 0, nClassCount = schemaCollection.GetCount(); nClassIndex < nClassCount; nClassIndex++)
                {
                    FeatureClassNames.Add(strSchemaName + ":" + schemaCollection.GetItem(nClassIndex));
                }
            }
        }
        #endregion

        #region properties

        #region Id
        /// <summary>
        /// Id may hold a literal resource ID or be bound to another activity's connection output,
        /// and EvaluateOutputParameters treats the two cases differently.
        /// </summary>
        public static DependencyProperty IdProperty = DependencyProperty.Register("Id", typeof(string), typeof(DescribeFeatureClasses));

        [MapWorkflowDisplayName("Label_ConnectionId")]
        [BrowsableAttribute(false)]
        [BindableAttribute(true)]
        [BindEditorProperty(false, false, true)]
        [MapWorkflowDescription("IdentifierForTheConnection")]
        [MapCategory("Required Input/Output Parameters")]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)]
        [BindingRules(typeof(string), new string[] { "Connection ID" })]
        public string Id
        {
            get
            {
                return (string)GetValue(IdProperty);
            }
            set
            {
                SetValue(IdProperty, value);
            }
        }
        #endregion

        #region FeatureClassNames

        /// <summary>
        /// Output list of class names: the FDO path gives qualified names, or schema:class:FeatId
        /// entries for rasters, and the feature service path gives schema:class.
        /// </summary>
        [ReadOnly(true)]
        [MapWorkflowOutputDisplayName("FeatureClasses")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [BindingRules(typeof(List<string>), new string[] { "Feature Class" })]
        [MapCategory("OutputParameters")]
        [MapWorkflowDescription("ListOfFeatureInConnection")]
        public List<string> FeatureClassNames
        {
            get
            {
                return (List<string>)GetValue(FeatureClassNamesProperty);
            }

            set
            {
                SetValue(FeatureClassNamesProperty, value);
            }
        }

        public static DependencyProperty FeatureClassNamesProperty =
            DependencyProperty.Register("FeatureClassNames", typeof(List<string>), typeof(DescribeFeatureClasses));

        #endregion

        #endregion
    }
}
