using System;
using System.ComponentModel;
using System.Windows.Forms;

using OSGeo.FDO;
using OSGeo.FDO.Schema;
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Filter;
using OSGeo.FDO.Expression;

namespace Autodesk.Gis.Map.DataConnect.Plugins
{
    public partial class GenericProviderBrowseSchemaPlugin : UserControl, IDataConnectBrowseFeatureSourcePlugin
    {
        #region Generic Data Connect plugin wrapper routines

        /// <summary>
        /// The schema tree stays empty until Initialize is called.
        /// </summary>
        public GenericProviderBrowseSchemaPlugin()
        {
            InitializeComponent();
            InitializePluginInfo();
        }

        protected void InitializePluginInfo()
        {
            // These are fixed literals, not resource lookups, so they are not localized.
            Title = "GenericProviderBrowseSchemaPlugin";
            Description = "This is a Generic Data Connect Provider Browse Schema plugin";
            Company = "Example Software Ltd.";
            Version = "1.0.0";
        }

        #region IPlugin section

        protected string title = null;
        public string Title
        {
            get
            {
                return title;
            }
            set
            {
                title = value;
            }
        }

        protected string description = null;
        public string Description
        {
            get
            {
                return description;
            }
            set
            {
                description = value;
            }
        }

        protected string company = null;
        public string Company
        {
            get
            {
                return company;
            }
            set
            {
                company = value;
            }
        }

        protected string version = null;
        public string Version
        {
            get
            {
                return version;
            }
            set
            {
                version = value;
            }
        }

        protected Type[] dependencies = null;
        public Type[] Dependencies
        {
            get
            {
                return dependencies;
            }
            set
            {
                dependencies = value;
            }
        }

        #endregion IPlugin section

        #region IDataConnectPlugin section

        /// <summary>
        /// Attach this plugin to the specified host.
        /// </summary>
        public void Attach(IDataConnectPluginHost host)
        {
            _host = host;
        }

        /// <summary>
        /// Detach this plugin from its host.
        /// </summary>
        public void Detach()
        {
            _host = null;
        }

        protected IDataConnectPluginHost _host = null;
        public IDataConnectPluginHost Host
        {
            get
            {
                return _host;
            }
        }

        public System.Windows.Forms.UserControl ClientControl
        {
            get
            {
                return this;
            }
        }

        #endregion IDataConnectPlugin section

        #endregion Generic Data Connect plugin wrapper routines

        #region IDataConnectBrowseFeatureSourcePlugin section

        /// <summary>
        /// Initialize the plugin to provide connection information for this provider.
        /// </summary>
        /// <param name="providerName">Unique name of the provider.</param>
        /// <param name="featureSourceName">Unique name of the feature source.</param>
        public void Initialize(string providerName, string featureSourceName)
        {
            // Attach must come first. The provider name is stored before the feature source name
            // is checked, so a rejected feature source name still leaves the new provider name in
            // place.
            if (_host == null)
                throw new InvalidOperationException("Plugin has not been attached to a host.");

            if ((providerName == null) || (providerName.Length == 0))
                throw new ArgumentException("Invalid provider name specified.");
            _providerName = providerName;

            if ((featureSourceName == null) || (featureSourceName.Length == 0))
                throw new ArgumentException("Invalid feature source name specified.");
            _featureSourceName = featureSourceName;

            RefreshFromFeatureSource();
        }

        protected string _providerName = null;
        public string ProviderName
        {
            get
            {
                return _providerName;
            }
        }

        protected string _featureSourceName = null;
        public string FeatureSourceName
        {
            get
            {
                return _featureSourceName;
            }
        }
        #endregion IDataConnectBrowseFeatureSourcePlugin section

        #region Refresh controls / list schema

        /// <summary>
        /// Clear the schema tree and create a connection to the provider.
        /// </summary>
        protected void RefreshFromFeatureSource()
        {
            // Cleared first, so a provider that fails leaves an empty tree. Nothing below adds
            // nodes: the connection is only created and then closed.
            treeViewFdoSchema.Nodes.Clear();

            if (!String.IsNullOrEmpty(_providerName))
            {
                IConnection conn = null;
                try
                {
                    IConnectionManager connManager = FeatureAccessManager.GetConnectionManager();
                    conn = connManager.CreateConnection(_providerName);
                }
                catch (Exception e)
                {
                    // A creation failure is written to the console and passed on to the caller.
                    Console.WriteLine(e.ToString());
                    throw;
                }

                if (conn != null)
                    conn.Close();
            }
        }

        #endregion

        #region UI Event handlers

        private void treeViewFdoSchema_BeforeSelect(object sender, TreeViewCancelEventArgs e)
        {
        }

        private void treeViewFdoSchema_ItemDrag(object sender, ItemDragEventArgs e)
        {
            //always return TreeNode not TreeView.SelectedNode, to avoid doubleclick timeconstant and failure to remoevfocus
            this.DoDragDrop(e.Item, DragDropEffects.Link);
        }

        #endregion
    }


    //This allow the creation of a Node that supports a child node label, but is NOT FDO class name,
    // e.g. metadata/schema/FeatClSet,etc. 
    /// <summary>
    /// Node with label built from Cls->DN, but not itself a cls name, e.g. schema/fctsCollection/datastore
    /// </summary>
    public class FdoSchemaTreeNode : TreeNode
    {
        public FdoSchemaTreeNode() : base()
        {

        }
    }

    /// <summary>
    /// Generic node that corresponds to an FDO class.
    /// </summary>
    public class FdoClassTreeNode : TreeNode
    {
        public FdoClassTreeNode() : base()
        {
        }
    }

    /// <summary>
    /// Node that's eligible to be added to a map, corresponds 1:1 with fdo dictionary entry, e.g. name == "FixtAddPnts".
    /// </summary>
    public class FdoFeatureClassTreeNode : FdoClassTreeNode
    {
        /// <summary>
        /// Because this derives from FdoClassTreeNode, a type test for FdoClassTreeNode also
        /// matches these nodes.
        /// </summary>
        public FdoFeatureClassTreeNode() : base()
        {
        }
    }
}
