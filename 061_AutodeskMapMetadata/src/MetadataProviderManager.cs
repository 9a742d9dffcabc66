/*
 * Loads a metadata provider chosen by the configuration's "MetadataProvider" entry, creates it
 * through reflection, hands it the configuration and attaches its connection before returning it.
 * GetInstance lazily creates one shared manager on first access. The manager keeps a reference to
 * the provider it created last.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using Autodesk.Map.Metadata;

namespace Autodesk.Map.Metadata
{
    public class MetadataProviderManager
    {
        private Dictionary<String, Type> _providerList;
        private static MetadataProviderManager _providerReader;
        private MetadataProvider _provider;
        /// <summary>
        /// constructor
        /// </summary>
        public MetadataProviderManager()
        {
            _providerList = new Dictionary<String, Type>();
        }
        /// <summary>
        /// get any metadata provider 
        /// </summary>
        public static MetadataProviderManager GetInstance
        {
            get
            {
                if (_providerReader == null)
                {
                    _providerReader = new MetadataProviderManager();
                }
                return _providerReader;
            }
        }

        /// <summary>
        /// Create any specified MetadataProvider.
        /// </summary>
        /// <param name="configuration"></param>
        /// <returns></returns>
        public MetadataProvider GetMetadataProvider(Dictionary<String, String> configuration)
        {
            Assembly prov;
            
            try
            {
                // Try to fetch the provider assembly, and create an instance
                // of it.
                if (false == configuration.ContainsKey("MetadataProvider"))
                    throw (new ArgumentException("No MetadataProvider specified in configuration"));
                prov = Assembly.Load(configuration["MetadataProvider"]);
                // The type name is built from the loaded assembly's simple name, so an assembly
                // named "Foo" must contain "Foo.Common.MetadataProvider". CreateInstance returns
                // null when that type is absent, which the next check reports.
                _provider = (MetadataProvider)prov.CreateInstance(prov.GetName().Name + ".Common" + ".MetadataProvider");
                if (_provider == null)
                    throw (new ArgumentException("No " + prov.GetName().Name + ".Common.MetadataProvider type found in assembly " + configuration["MetadataProvider"]));
                // This must come before AttachConnection, because the provider reads
                // _configuration there.
                _provider._configuration = configuration;
                _provider.AttachConnection();
                return _provider;
            }
            catch (System.Exception ex) {
                throw (ex);
            }
        }

       
    }
}
