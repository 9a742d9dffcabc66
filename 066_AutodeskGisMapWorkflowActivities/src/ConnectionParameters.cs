/*
 * Maps data provider names to the plugin types that supply connection UI, and creates those
 * plugins on request. ProviderPluginInfo records, for each provider, the plugin type, whether its
 * constructor is given the provider name, and whether it came from an external assembly.
 * ConnectionPluginFactory builds its static table on first access: dedicated plugins for SDF and
 * SHP, and a generic plugin that takes the provider name for every other name in
 * ConnectionParametersEditor.Providers. DataConnectionPluginFactory is a lazily created single
 * instance whose case-insensitive table holds built-in plugin types plus types loaded from the
 * trusted plugin folder. Both factories return null rather than throw when creation fails.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Drawing.Drawing2D;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Converters;
using System.Windows.Media.Media3D.Converters;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Design;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.Runtime;
using Autodesk.Gis.Map;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.ComponentModel.DesignTimeComponents;
using Autodesk.Gis.Map.Workflow.ComponentModel.TypeConverters;
using Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors;
using Autodesk.Gis.Map.Workflow.Activities;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Read-only record of one provider's plugin; the fields are set only by the constructors
    /// below.
    /// </summary>
    internal class ProviderPluginInfo
    {
        private string providerName;
        private Type pluginType;
        /// <summary>
        /// True when the plugin is created with the provider name as its single constructor
        /// argument.
        /// </summary>
        private bool hasParamProviderName;
        /// <summary>
        /// True for types found by the external plugin scan; DataConnectionPluginFactory wraps
        /// these in a host plugin instead of instantiating them.
        /// </summary>
        private bool isExternalPlugin;

        public string ProviderName { get{return providerName;} }
        public Type PluginType { get{return pluginType;} }
        public bool HasParamProviderName { get { return hasParamProviderName; } }
        public bool IsExternalPlugin { get { return isExternalPlugin; } }

        public ProviderPluginInfo(string name, Type type)
        {
            this.providerName = name;
            this.pluginType = type;
            this.hasParamProviderName = false;
            this.isExternalPlugin = false;
        }

        public ProviderPluginInfo(string name, Type type, bool bParamProviderName)
        {
            this.providerName = name;
            this.pluginType = type;
            this.hasParamProviderName = bParamProviderName;
            this.isExternalPlugin = false;
        }

        /// <summary>
        /// Used for externally loaded types, with bExternalPlugin set to true.
        /// </summary>
        public ProviderPluginInfo(string name, Type type, bool bParamProviderName, bool bExternalPlugin)
        {
            this.providerName = name;
            this.pluginType = type;
            this.hasParamProviderName = bParamProviderName;
            this.isExternalPlugin = bExternalPlugin;
        }       
    }

    internal class ConnectionPluginFactory_GlobalStrings
    {   
        /// <summary>
        /// Relative folder assigned to PluginManager.TrustPath before external connection plugins
        /// are loaded.
        /// </summary>
        public const string k_sPluginManagerTrustedPath = @"Plugins\DataConnect";
    };

    internal class ConnectionPluginFactory
    {
        /// <summary>
        /// Filled once by the ConnectionPluginInfo getter; read it through that property so the
        /// table exists.
        /// </summary>
        private static System.Collections.Generic.IDictionary<string, ProviderPluginInfo> connectionPluginInfo;

        /// <summary>
        /// Returns null for an empty name, a provider missing from the table (keys compare
        /// case-sensitively), an entry without a type, or when instantiation throws or yields an
        /// object that is not IConnectionParametersPlugin.
        /// </summary>
        public static IConnectionParametersPlugin GetConnectionPlugin(string providerName)
        {
            if(string.IsNullOrEmpty(providerName))
            {
                return null;
            }

            if (!ConnectionPluginInfo.ContainsKey(providerName))
            {
                return null;
            }

            ProviderPluginInfo info = ConnectionPluginInfo[providerName] as ProviderPluginInfo;
            if(info == null || info.PluginType == null)
            {
                return null;
            }

            IConnectionParametersPlugin plugin = null;
            try
            {
                object objPlugin = null;
                if (info.HasParamProviderName)
                {
                    // Generic plugin entries need the provider name, passed as a one-element
                    // argument array, so one type can serve many providers.
                    objPlugin = Autodesk.Gis.Plugins.PluginManager.CreateInstance(info.PluginType, new string[] { providerName });
                }
                else
                {
                    objPlugin = Autodesk.Gis.Plugins.PluginManager.CreateInstance(info.PluginType);
                }
                plugin = objPlugin as IConnectionParametersPlugin;
            }
            catch (Exception exc)
            {
                exc.ToString();
                // The error is only written to the console; plugin stays null and is returned.
                Console.WriteLine(exc.ToString());
            }
            return plugin;
        }

        private static IDictionary<string, ProviderPluginInfo> ConnectionPluginInfo
        {
            get
            {
                // Built on first use; later calls return the same dictionary, so changes to
                // ConnectionParametersEditor.Providers after that are not picked up.
                if (ConnectionPluginFactory.connectionPluginInfo == null)
                {
                    ConnectionPluginFactory.connectionPluginInfo = new Dictionary<string, ProviderPluginInfo>();
                    // SDF and SHP get their own plugin types, created without the provider name.
                    ConnectionPluginFactory.connectionPluginInfo.Add("OSGeo.SDF.3.6", new ProviderPluginInfo("OSGeo.SDF.3.6", typeof(SDFConnectionParametersPlugin)));
                    ConnectionPluginFactory.connectionPluginInfo.Add("OSGeo.SHP.3.6", new ProviderPluginInfo("OSGeo.SHP.3.6", typeof(SHPConnectionParametersPlugin)));

                    foreach (string provider in ConnectionParametersEditor.Providers)
                    {
                        // Skipping the two names already added keeps Dictionary.Add from throwing
                        // on a duplicate key.
                        if (provider != "OSGeo.SDF.3.6" && provider != "OSGeo.SHP.3.6")
                        {
                            ConnectionPluginFactory.connectionPluginInfo.Add(provider, new ProviderPluginInfo(provider, typeof(GenericConnectionParametersPlugin), true));
                        }   
                    }
                }
                return ConnectionPluginFactory.connectionPluginInfo;
            }
        }

    }

    internal class DataConnectionPluginFactory
    {
        static DataConnectionPluginFactory thisInstance = null;
        static System.Collections.Hashtable pluginInfoDataConnectConnection;
        
        private DataConnectionPluginFactory()
        {            
            // The instance constructor fills the static table, so it is built once, when Instance
            // is first read.
            pluginInfoDataConnectConnection = DataConnectionPluginFactory.GetConnectionPluginInfo();
        }

        public static DataConnectionPluginFactory Instance
        {
            get
            {
                if (null == thisInstance)
                {
                    thisInstance = new DataConnectionPluginFactory();
                }

                return thisInstance;
            }
        }

        private static System.Collections.Hashtable GetConnectionPluginInfo()
        {
            // Case-insensitive, so a lookup for "osgeo.sdf.3.6" finds the "OSGeo.SDF.3.6" entry.
            System.Collections.Hashtable pluginInfoHash = System.Collections.Specialized.CollectionsUtil.CreateCaseInsensitiveHashtable();
            pluginInfoHash.Add("OSGeo.ArcSDE.3.6", new ProviderPluginInfo("OSGeo.ArcSDE.3.6", typeof(Autodesk.Gis.Map.DataConnect.UI.ArcSDEConnectionPlugin)));
            pluginInfoHash.Add("OSGeo.MySQL.3.6", new ProviderPluginInfo("OSGeo.MySQL.3.6", typeof(Autodesk.Gis.Map.DataConnect.UI.MySqlConnectionPlugin)));
            pluginInfoHash.Add("OSGeo.ODBC.3.6", new ProviderPluginInfo("OSGeo.ODBC.3.6", typeof(Autodesk.Gis.Map.DataConnect.UI.ODBCConnectionPlugin)));
            pluginInfoHash.Add("Autodesk.Oracle.3.6", new ProviderPluginInfo("Autodesk.Oracle.3.6", typeof(Autodesk.Gis.Map.DataConnect.UI.OracleConnectionPlugin)));
            pluginInfoHash.Add("Autodesk.Raster.3.6", new ProviderPluginInfo("Autodesk.Raster.3.6", typeof(Autodesk.Gis.Map.DataConnect.UI.RFPConnectionPlugin)));
            pluginInfoHash.Add("OSGeo.SDF.3.6", new ProviderPluginInfo("OSGeo.SDF.3.6", typeof(Autodesk.Gis.Map.DataConnect.UI.SDFConnectionPlugin)));
            pluginInfoHash.Add("OSGeo.SHP.3.6", new ProviderPluginInfo("OSGeo.SHP.3.6", typeof(Autodesk.Gis.Map.DataConnect.UI.SHPConnectionPlugin)));
            pluginInfoHash.Add("Autodesk.SqlServer.3.6", new ProviderPluginInfo("Autodesk.SqlServer.3.6", typeof(Autodesk.Gis.Map.DataConnect.UI.SqlServerConnectionPlugin)));
            pluginInfoHash.Add("OSGeo.SQLServerSpatial.3.6", new ProviderPluginInfo("OSGeo.SQLServerSpatial.3.6", typeof(Autodesk.Gis.Map.DataConnect.UI.SqlServerSpatialConnectionPlugin)));
            pluginInfoHash.Add("OSGeo.WFS.3.6", new ProviderPluginInfo("OSGeo.WFS.3.6", typeof(Autodesk.Gis.Map.DataConnect.UI.WFSConnectionPlugin)));
            pluginInfoHash.Add("OSGeo.WMS.3.6", new ProviderPluginInfo("OSGeo.WMS.3.6", typeof(Autodesk.Gis.Map.DataConnect.UI.WMSConnectionPlugin)));
            pluginInfoHash.Add("OSGeo.SQLite.3.6", new ProviderPluginInfo("OSGeo.SQLite.3.6", typeof(Autodesk.Gis.Map.DataConnect.UI.SQLiteConnectionPlugin)));
            pluginInfoHash.Add("OSGeo.PostgreSQL.3.6", new ProviderPluginInfo("OSGeo.PostgreSQL.3.6", typeof(Autodesk.Gis.Map.DataConnect.UI.PostGISConnectionPlugin)));

            //Load external providers plugins
            try
            {
                // The trust path is set before LoadPlugins, which scans at partial trust for types
                // implementing IDataConnectConnectionPlugin.
                Autodesk.Gis.Plugins.PluginManager.TrustPath = ConnectionPluginFactory_GlobalStrings.k_sPluginManagerTrustedPath;
                Type[] extProvPlugins = Autodesk.Gis.Plugins.PluginManager.LoadPlugins(Autodesk.Gis.Plugins.PluginTrustLevel.Partial, 
                                                                               Autodesk.Gis.Plugins.PluginCriteria.CustomType,
                                                                               typeof(Autodesk.Gis.Map.DataConnect.Plugins.IDataConnectConnectionPlugin));
                // Added after the built-in entries, so an external plugin naming a built-in
                // provider replaces that entry.
                AddProviderPluginInfoForPluginTypes(extProvPlugins, pluginInfoHash);
            }
            catch(Exception exc)
            {
                // On failure the built-in entries, and any external ones already added, are still
                // returned.
                Console.WriteLine(exc.ToString());
            }
            return pluginInfoHash;
        }

        /// <summary>
        /// Each type is read for exactly one DataConnectPluginAttribute, and every provider name it
        /// lists maps to that type as an external plugin. Types with no attribute or more than one
        /// are skipped, and a later type naming the same provider overwrites an earlier one.
        /// </summary>
        private static void AddProviderPluginInfoForPluginTypes(Type[] provPluginsTypes, System.Collections.Hashtable htProvPluginInfo)
        {
            foreach (Type pluginType in provPluginsTypes)
            {
                // false: only attributes declared on the type itself count, not inherited ones.
                object[] attribs = pluginType.GetCustomAttributes(typeof(Autodesk.Gis.Map.DataConnect.Plugins.DataConnectPluginAttribute), false);
                if (1 == attribs.Length)
                {
                    Autodesk.Gis.Map.DataConnect.Plugins.DataConnectPluginAttribute attr = attribs[0] as Autodesk.Gis.Map.DataConnect.Plugins.DataConnectPluginAttribute;
                    if(attr != null)
                    {
                        string[] providers = attr.ProviderNames;
                        for (int i = 0; i < providers.Length; i++ )
                        {
                            htProvPluginInfo[providers[i]] = new ProviderPluginInfo(providers[i], pluginType, false, true);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Chooses how to build the plugin from the table entry: built-in types are instantiated
        /// directly, while external types and unknown providers are wrapped in
        /// HostConnectionPlugin. Returns null for an empty name, when construction throws, or when
        /// the object is not IDataConnectPlugin.
        /// </summary>
        public Autodesk.Gis.Map.DataConnect.UI.IDataConnectPlugin GetConnectionPlugin(string providerName)
        {
            if (string.IsNullOrEmpty(providerName))
            {
                return null;
            }

            // The Hashtable indexer yields null for a missing key, which leads to the last
            // fallback branch.
            ProviderPluginInfo info = pluginInfoDataConnectConnection[providerName] as ProviderPluginInfo;
            Autodesk.Gis.Map.DataConnect.UI.IDataConnectPlugin connectPlugin = null;
            
            try
            {
                object objPlugin = null;
                //if we find the provider plugin, we create a plugin instance 
                if (info != null && info.PluginType != null && !info.IsExternalPlugin)
                {
                    if (info.HasParamProviderName)
                    {
                        objPlugin = Autodesk.Gis.Plugins.PluginManager.CreateInstance(info.PluginType, new string[] { providerName });
                    }
                    else
                    {
                        objPlugin = Autodesk.Gis.Plugins.PluginManager.CreateInstance(info.PluginType);
                    }
                }
                else if (info != null && info.IsExternalPlugin)
                {
                    // External types are not created here; the host plugin is given the assembly
                    // code base and the full type name.
                    objPlugin = new Autodesk.Gis.Map.DataConnect.UI.HostConnectionPlugin(providerName, info.PluginType.Assembly.CodeBase, info.PluginType.FullName);
                }
                else
                {
                    // Providers absent from the table get a host plugin that knows only the
                    // provider name.
                    objPlugin = new Autodesk.Gis.Map.DataConnect.UI.HostConnectionPlugin(providerName);
                }
                // as yields null when the object does not implement IDataConnectPlugin, so the
                // caller gets null.
                connectPlugin = objPlugin as Autodesk.Gis.Map.DataConnect.UI.IDataConnectPlugin;
            }
            catch (InvalidCastException exc)
            {
                Console.WriteLine(exc.ToString());
            }
            catch (Exception exc)
            {
                // Either failure is only logged; connectPlugin stays null.
                Console.WriteLine(exc.ToString());
            }
            return connectPlugin;
        }
    }
}
