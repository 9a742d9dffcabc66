/*
 * Defines a workflow activity that opens a connection to an FDO data store and publishes the
 * connection's identifier as an output. The work is done by a provider-specific ConnectImpl
 * created from the provider name. Changing the provider replaces that ConnectImpl, and SubExecute
 * initializes and runs it before copying its Id. Connection settings live in a hashtable that is
 * round-tripped through DynamicConnectionParameters for markup serialization. The password is kept
 * out of those bindings and can be stored in the registry under a name built from the activity
 * name and a server-like key. The designer side supplies an input editor, validation, verbs that
 * add follow-on activities and a parameter summary.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.Runtime;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Services;
using System.Workflow.ComponentModel.Design;
using System.Drawing;
using OSGeo.FDO.ClientServices;

using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.Gis.Map.Project;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// The attributes give the activity a toolbox item with a localized name, an icon, and a
    /// serializer that writes its dynamic properties into workflow markup.
    /// </summary>
    [ToolboxItem(typeof(ConnectToFDODataStoreToolboxItem))]
    [Description("ConnectToFDODataStore")]
    [ToolboxBitmap(typeof(ConnectToFdoDataStore), "Resources.connect_to_feature_source_database_14x14.ico")]
    [System.ComponentModel.Design.Serialization.DesignerSerializer(typeof(DynamicPropertySerializer), typeof(WorkflowMarkupSerializer))]    
    public class ConnectToFdoDataStore : MapSequence
    {
        /// <summary>
        /// Registered as workflow dependency properties, so FileName can be bound to another
        /// activity's output and Id can be bound by later activities.
        /// </summary>
        public static DependencyProperty FileNameProperty = DependencyProperty.Register("FileName", typeof(string), typeof(ConnectToFdoDataStore));
        public static DependencyProperty IdProperty = DependencyProperty.Register("Id", typeof(string), typeof(ConnectToFdoDataStore));        
      
        /// <summary>
        /// Connection parameter keys checked, in this order, when building the registry value name
        /// for a stored password.
        /// </summary>
        private const string Service = "Service";
        private const string Server = "Server";
        private const string DataSourceName = "DataSourceName";
        private const string FeatureServer = "FeatureServer";

        /// <summary>
        /// Excluded from serialization; SubExecute recreates it from providerName whenever it is
        /// null.
        /// </summary>
        [NonSerialized]
        private ConnectImpl connectionImpl;

        private Hashtable connectionParameters = new Hashtable();
        private string providerName;
        private ConnectionParametersEditor connectionParametersEditor;
        /// <summary>
        /// When true, a Password entry is treated as a login credential. It is then left out of the
        /// serialized bindings and handled through the registry instead.
        /// </summary>
        private bool needLoginInfo;
        private string passwordValueName;
        private WorkflowParameterBindingCollection dynamicConnectionParameters;

        public ConnectToFdoDataStore()
        {
            InitializeComponent();
            // SDF is the default provider, and a matching ConnectImpl is created at once. This
            // means validation and verbs have an implementation before any other provider is
            // chosen.
            providerName = "OSGeo.SDF.3.6";
            connectionImpl = ConnectImplFactory.CreateConnection(providerName, this);
            dynamicConnectionParameters = new WorkflowParameterBindingCollection(this);
            DisplayName = LocalizedStrings.GetString("ConnectToFDODataStore");
        }

        [Browsable(false)]
        [MapCategory("Required Input Parameters")]
        public string ProviderName 
        {
            get { return providerName; }
            set
            {
                // Assigning the same provider returns early, so the existing ConnectImpl and its
                // state are kept; any different value replaces it.
                if (providerName == value)
                {
                    return;
                }

                providerName = value;
                // we should create a new connection instance here.
                connectionImpl = ConnectImplFactory.CreateConnection(providerName, this);
            }
        }
            
        [Browsable(false)]
        [FileUIEditorParameters("SDFFileFilter", "SelectSdfFile", false)]
        [MapCategory("Required Input Parameters")]
        [MapWorkflowDisplayName("FileName")]
        [MapWorkflowDescription("FileName")]
        [BindEditorProperty(true, true, true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string FileName
        {
            get { return (string)GetValue(FileNameProperty); }
            set { SetValue(FileNameProperty, value); }
        }

        [Browsable(false)]
        [MapCategory("OutputParameters")] 
        [MapWorkflowDisplayName("Label_ConnectionId")]        
        [MapWorkflowDescription("IdentifierForTheConnection")]
        [BindingRules(typeof(string), "Connection ID")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]        
        public string Id
        {
            get { return (string)GetValue(IdProperty); }
            set { SetValue(IdProperty, value); }
        }

        [Browsable(false)]
        public bool NeedLoginInfo
        {
            get { return needLoginInfo; }
            set { needLoginInfo = value; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public string PasswordValueName
        {
            get { return passwordValueName; }
            set 
            {
                // The registry entry saved under the previous value name is deleted before the
                // name changes, so renaming leaves no stored password behind.
                if (passwordValueName != null)
                {
                    Utility.RemovePassordFromRegistry(passwordValueName);
                }

                passwordValueName = value;                
            }
        }
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [Description("Dynamic properties to store various connection parameters")]
        public WorkflowParameterBindingCollection DynamicConnectionParameters
        {
            get
            {
                // Rebuilt from connectionParameters on every read, so the hashtable holds the real
                // settings and this collection is only their serialized view.
                dynamicConnectionParameters.Clear();
                string key;
                string value;
                WorkflowParameterBinding binding;
                foreach (string param in connectionParameters.Keys)
                {
                    key = param;
                    value = connectionParameters[param].ToString();

                    // With NeedLoginInfo set, the password never becomes a binding. Reading this
                    // property sets PasswordValueName, which deletes the entry under any earlier
                    // name; the password is written back only when "@RememberPassword" is present.
                    // So once that flag is removed, the saved password is cleared on the next
                    // read.
                    if (NeedLoginInfo && key == "Password")
                    {
                        string passwdValueName = getValueNameForPassword();
                        PasswordValueName = passwdValueName;

                        if (connectionParameters.Contains("@RememberPassword"))
                        {
                            Utility.SetPasswordToRegistry(passwdValueName, value);
                        }
                    }
                    else
                    {
                        binding = new WorkflowParameterBinding(key);
                        binding.Value = value;
                        dynamicConnectionParameters.Add(binding);
                    }                    
                }
                return dynamicConnectionParameters;
            }

            set
            {
                // Each binding overwrites the matching hashtable key; keys with no binding are
                // left in place.
                dynamicConnectionParameters = value;
                foreach (WorkflowParameterBinding param in dynamicConnectionParameters)
                {
                    ConnectionParameters[param.ParameterName] = param.Value;
                }

                // Because the password is not serialized, it is read back from the registry under
                // the same derived value name. If nothing is stored there, Password keeps its
                // current value.
                if (ConnectionParameters.Contains("@RememberPassword"))
                {
                    object passwordValue = Utility.GetPasswordFromRegistry(getValueNameForPassword());

                    if (passwordValue != null)
                    {
                        ConnectionParameters["Password"] = passwordValue.ToString();
                    }
                }
            }
        }

        /// <summary>
        /// The name is the activity Name plus an underscore and the value of the first key present
        /// among Service, Server, DataSourceName and FeatureServer. For example, Name
        /// "ConnectToFdoDataStore1" with Server "db01" and no Service gives
        /// "ConnectToFdoDataStore1_db01". If none of those keys is present, the result is just the
        /// Name.
        /// </summary>
        private string getValueNameForPassword()
        {
            string valueName = Name;
            if (connectionParameters.Contains(Service))
            {
                valueName = valueName + "_" + connectionParameters[Service].ToString();
            }
            else if (connectionParameters.Contains(Server))
            {
                valueName = valueName + "_" + connectionParameters[Server].ToString();
            }
            else if (connectionParameters.Contains(DataSourceName))
            {
                valueName = valueName + "_" + connectionParameters[DataSourceName].ToString();
            }
            else if (connectionParameters.Contains(FeatureServer))
            {
                valueName = valueName + "_" + connectionParameters[FeatureServer].ToString();
            }

            return valueName;
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Hashtable ConnectionParameters
        {
            // Returns the live hashtable, so callers edit the activity's settings directly; the
            // setter swaps it without touching the registry.
            get { return connectionParameters; } 
            set { connectionParameters = value; }
        }

        protected override void OnActivityExecutionContextLoad(IServiceProvider serviceProvider)
        {
            // Matches the stored provider to an installed one by its second dot-separated segment.
            // For example, "OSGeo.SDF.3.6" gives "SDF", and the first entry in
            // ConnectionParametersEditor.Providers whose upper-cased name contains "SDF" is
            // chosen. providerName must contain a dot for provParams[1] to exist; if nothing
            // matches, the provider is left unchanged.
            string[] provParams = providerName.Split(new char[]{'.'});
            foreach (string provider in ConnectionParametersEditor.Providers)
            {
                if (provider.ToUpper().Contains(provParams[1].ToUpper()))
                {
                    // Goes through the setter, so a name that differs from the current one creates
                    // a new ConnectImpl.
                    ProviderName = provider;
                    return;
                }
            }
        }

        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            if (connectionImpl == null)
            {
                connectionImpl = ConnectImplFactory.CreateConnection(providerName, this);
            }

            // InitializeContext runs before Execute. The resulting Id is copied to the Id
            // dependency property so activities bound to it can read the connection.
            connectionImpl.InitializeContext();
            connectionImpl.Execute();
            Id = connectionImpl.Id;
        }

        public override bool IsInputEditorSupported()
        {
            return true;
        }

        public override IInputEditor GetInputEditor()
        {
            // Created once per activity and reused on later calls.
            if (connectionParametersEditor == null)
            {
                connectionParametersEditor = new ConnectionParametersEditor(this);
            }

            // Make sure connectionParametersEditor is in a clean state 
            // (i.e. it does not has parent)
            System.Windows.Controls.StackPanel parent = connectionParametersEditor.Parent as System.Windows.Controls.StackPanel;
            // A WPF element that already has a parent cannot be added to another panel, so it is
            // taken out of its earlier StackPanel before being handed out again.
            if (parent != null)
            {
                parent.Children.Remove(connectionParametersEditor);
            }

            return connectionParametersEditor;
        }

        protected override void InitializeValidation()
        {
            // When PromptAtRuntime is set, values are supplied while the workflow runs, so
            // design-time validation of the settings is skipped.
            if (!PromptAtRuntime && connectionImpl != null)
            {
                connectionImpl.InitializeValidation(validationInfo);
            }
        }

        public override List<System.Workflow.ComponentModel.Design.ActivityDesignerVerb> GetVerbs()
        {
            // Starts from the base verbs and appends two that insert follow-on activities working
            // on this connection.
            List<System.Workflow.ComponentModel.Design.ActivityDesignerVerb> tasks = base.GetVerbs();            
            
            /// Create Layers
            AddVerbsHelper(tasks, LocalizedStrings.GetString("AddGisLayer"), typeof(AddGisLayer), new EventHandler(OnCreateLayer));            

            /// Describe Feature Classes
            AddVerbsHelper(tasks, LocalizedStrings.GetString("DescribeFeatureClasses"), typeof(DescribeFeatureClasses), new EventHandler(OnDescribeFeatureClasses));         

            return tasks;
        }

        protected void OnCreateLayer(object sender, EventArgs e)
        {
            // The display name comes from the ConnectImpl, and AddGisLayer.IdProperty is passed as
            // the property of the new activity to bind.
            AddAndBindMapActivity<AddGisLayer>(connectionImpl.GenerateDisplayNameForVerbs(LocalizedStrings.GetString("CreateLayer")), 
                AddGisLayer.IdProperty.ToString(), AddGisLayer.IdProperty);
        }

        protected void OnDescribeFeatureClasses(object sender, EventArgs e)
        {
            AddAndBindMapActivity<DescribeFeatureClasses>(connectionImpl.GenerateDisplayNameForVerbs(LocalizedStrings.GetString("DescribeFeatureClasses")),
                DescribeFeatureClasses.IdProperty.ToString(), DescribeFeatureClasses.IdProperty);
        }

        /// <summary>
        /// Builds the short summary shown for the activity, leaving out any entry whose value is
        /// empty. The provider entry shows only the second dot-separated segment, for example
        /// "SQLite" for "OSGeo.SQLite.3.6".
        /// </summary>
        public override List<ParameterDisplayInfo> DisplayParameters
        {
            get
            {
                List<ParameterDisplayInfo> parameters = new List<ParameterDisplayInfo>();
                ParameterDisplayInfo info;               

                /// Provider Name
                info = new ParameterDisplayInfo();
                info.Name = LocalizedStrings.GetString("ProvierName");
                string[] provName = providerName.Split(new char[]{'.'});
                info.Value = provName[1];
                if (!string.IsNullOrEmpty(info.Value))
                {
                    parameters.Add(info);
                }

                info = new ParameterDisplayInfo();
                info.Name = LocalizedStrings.GetString("FileName");
                // SDF and SHP providers show the display text of the FileName binding. Other
                // providers show values from the hashtable, and only when it has entries.
                if (ProviderName.ToUpper().Contains("SDF") || ProviderName.ToUpper().Contains("SHP"))
                {
                    info.Value = ReflectionUtils.GetBindingValueDisplayName(this, FileNameProperty);
                    info.IsBindingSet = IsBindingSet(FileNameProperty);
                    if (!string.IsNullOrEmpty(info.Value))
                    {
                        parameters.Add(info);
                    }
                }
                else if (ConnectionParameters.Count > 0)
                {
                    switch (ProviderName)
                    {
                        case "OSGeo.SQLite.3.6":
                            // SQLite and Raster each show a single named key, which must exist in
                            // the hashtable for this lookup.
                            info.Value = ConnectionParameters["File"].ToString();
                            if (!string.IsNullOrEmpty(info.Value))
                            {
                                parameters.Add(info);
                            }
                            break;

                        case "Autodesk.Raster.3.6":
                            info.Value = ConnectionParameters["DefaultRasterFileLocation"].ToString();                            
                            if (!string.IsNullOrEmpty(info.Value))
                            {
                                parameters.Add(info);
                            }
                            break;
                                    
                        default:                            
                            // Other providers walk the remaining keys and skip the username,
                            // password, remember flag and default-geometry setting, so credentials
                            // stay out of the summary.
                            foreach (string key in ConnectionParameters.Keys)
                            {
                                if (key != "Username" && 
                                    key != "Password" && 
                                    key != "@RememberPassword" &&
                                    key != "GenerateDefaultGeometryProperty")
                                {
                                    string value = ConnectionParameters[key].ToString();
                                    info.Name = key;
                                    info.Value = value;
                                    if (!string.IsNullOrEmpty(info.Value))
                                    {
                                        parameters.Add(info);
                                    }
                                }
                            }
                            break;
                    }
                }
                return parameters;
            }
        }

        /// <summary>
        /// Sets the default Name, which getValueNameForPassword uses as the prefix of the registry
        /// value name.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.Name = "ConnectToFdoDataStore";
        }
    }

    /// <summary>
    /// Toolbox entry that shows a localized display name instead of the type name.
    /// </summary>
    public class ConnectToFDODataStoreToolboxItem : ActivityToolboxItem
    {
        public ConnectToFDODataStoreToolboxItem(Type type)
            : base(type)
        {
            DisplayName = LocalizedStrings.GetString("ConnectToFDODataStore");
        }

        /// <summary>
        /// Deserialization constructor that restores the item through the base class and adds
        /// nothing of its own.
        /// </summary>
        public ConnectToFDODataStoreToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {

        }
    }
}
