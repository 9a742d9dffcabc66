// Stand-in for the map add-on's native engine: the service factory's feature and resource services
// (the map server stand-in's services, handed out under the add-on's wrapper types), the feature
// updates the add-on's feature service does itself (inserts, updates and deletes through the feature
// source's provider connection), and the services' events (features inserted, updated and deleted,
// feature sources and resources added, modified and removed).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using CadHost.Native;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.Feature;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Schema;
using OSGeo.MapGuide;

namespace MapHost
{
    /// <summary>A feature an engine event names: its class and its properties (identity first).</summary>
    internal sealed class EngineFeature
    {
        public MgClassDefinition Class;
        public MgPropertyCollection Properties;
    }

    /// <summary>The arguments of a feature event: the feature source and the feature.</summary>
    internal sealed class FeatureEvent
    {
        public MgResourceIdentifier Resource;
        public EngineFeature Feature;
    }

    /// <summary>The arguments of a resource or feature source event: the resource.</summary>
    internal sealed class ResourceEvent
    {
        public MgResourceIdentifier Resource;
    }

    public static partial class NativeBridge
    {
        private static MgFeatureService engineFeatureService;
        private static MgResourceService engineResourceService;

        [NativeEntry("CSharp_AcMapServiceFactory_GetServiceInternal")]
        private static IntPtr GetServiceInternal(int serviceType)
        {
            lock (typeof(NativeBridge))
                switch (serviceType)
                {
                    case MgServiceType.FeatureService:
                        return Handle(engineFeatureService = engineFeatureService ?? FeatureService, Platform + "AcMapFeatureService");
                    case MgServiceType.ResourceService:
                        return Handle(engineResourceService = engineResourceService ?? ResourceService, Platform + "AcMapResourceService");
                    default:
                        throw new MgServiceNotSupportedException(serviceType);
                }
        }

        private static MgResourceIdentifier Resource(IntPtr handle) { return Target<MgResourceIdentifier>(handle); }

        // The feature service.

        [NativeEntry("CSharp_AcMapFeatureService_GetFdoConnectionInternal")]
        private static long GetFdoConnection(IntPtr service, IntPtr resource)
        {
            return Handle(MgFeatureSourceConnection.Open(Resource(resource))).ToInt64();
        }

        [NativeEntry("CSharp_AcMapFeatureService_TestConnection__SWIG_1")]
        private static bool TestConnection(IntPtr service, IntPtr resource)
        {
            return Target<MgFeatureService>(service).TestConnection(Resource(resource));
        }

        [NativeEntry("CSharp_AcMapFeatureService_DescribeSchema__SWIG_0")]
        private static IntPtr DescribeSchema(IntPtr service, IntPtr resource, string schemaName)
        {
            return Handle(Target<MgFeatureService>(service).DescribeSchema(Resource(resource), schemaName));
        }

        [NativeEntry("CSharp_AcMapFeatureService_DescribeSchema__SWIG_1")]
        private static IntPtr DescribeSchema(IntPtr service, IntPtr resource, string schemaName, IntPtr classNames)
        {
            return Handle(Target<MgFeatureService>(service).DescribeSchema(Resource(resource), schemaName, Target<MgStringCollection>(classNames)));
        }

        [NativeEntry("CSharp_AcMapFeatureService_GetSchemas")]
        private static IntPtr GetSchemas(IntPtr service, IntPtr resource)
        {
            return Handle(Target<MgFeatureService>(service).GetSchemas(Resource(resource)));
        }

        [NativeEntry("CSharp_AcMapFeatureService_GetClasses")]
        private static IntPtr GetClasses(IntPtr service, IntPtr resource, string schemaName)
        {
            return Handle(Target<MgFeatureService>(service).GetClasses(Resource(resource), schemaName));
        }

        [NativeEntry("CSharp_AcMapFeatureService_GetClassDefinition")]
        private static IntPtr GetClassDefinition(IntPtr service, IntPtr resource, string schemaName, string className)
        {
            return Handle(Target<MgFeatureService>(service).GetClassDefinition(Resource(resource), schemaName, className));
        }

        [NativeEntry("CSharp_AcMapFeatureService_GetSpatialContexts")]
        private static IntPtr GetSpatialContexts(IntPtr service, IntPtr resource, bool activeOnly)
        {
            return Handle(Target<MgFeatureService>(service).GetSpatialContexts(Resource(resource), activeOnly));
        }

        [NativeEntry("CSharp_AcMapFeatureService_SelectFeatures__SWIG_0")]
        private static IntPtr SelectFeatures(IntPtr service, IntPtr resource, string className, IntPtr options)
        {
            return Handle(Target<MgFeatureService>(service).SelectFeatures(Resource(resource), className, Target<MgFeatureQueryOptions>(options)));
        }

        [NativeEntry("CSharp_AcMapFeatureService_CreateFeatureSource")]
        private static void CreateFeatureSource(IntPtr service, IntPtr resource, IntPtr sourceParams)
        {
            Target<MgFeatureService>(service).CreateFeatureSource(Resource(resource), Target<MgFeatureSourceParams>(sourceParams));
            Raise("AcMapFeatureService_FeatureSourceAdded", engineFeatureService, new ResourceEvent { Resource = Resource(resource) }, "AcMapResourceEventArgs");
        }

        [NativeEntry("CSharp_AcMapFeatureService_ApplySchema")]
        private static void ApplySchema(IntPtr service, IntPtr resource, IntPtr schema)
        {
            using (IConnection connection = MgFeatureSourceConnection.Open(Resource(resource)))
            using (var apply = (IApplySchema)connection.CreateCommand(CommandType.CommandType_ApplySchema))
            {
                apply.FeatureSchema = MgFeatureSourceConnection.ToFdo(Target<MgFeatureSchema>(schema));
                apply.Execute();
            }
        }

        [NativeEntry("CSharp_AcMapFeatureService_UpdateFeatures__SWIG_0")]
        private static IntPtr UpdateFeatures(IntPtr service, IntPtr resource, IntPtr commands, bool useTransaction)
        {
            // useTransaction is ignored in this stub: each command runs straight on the
            // connection, so one that fails leaves the earlier ones applied, unlike the library's
            // UpdateFeatures, which runs all the commands in one transaction when the flag is
            // true.
            return Handle(Update(Resource(resource), Target<MgFeatureCommandCollection>(commands)));
        }

        [NativeEntry("CSharp_AcMapFeatureService_UpdateFeatures__SWIG_1")]
        private static IntPtr UpdateFeatures(IntPtr service, IntPtr resource, IntPtr commands, IntPtr transaction)
        {
            // The given transaction is ignored in this stub and the commands run outside it, so
            // rolling that transaction back does not undo them, unlike the library's
            // UpdateFeatures, which runs the commands within the transaction it is handed.
            return Handle(Update(Resource(resource), Target<MgFeatureCommandCollection>(commands)));
        }

        /// <summary>Runs the commands on the feature source: a result per command (an insert's: a reader over
        /// the features it made; an update's or delete's: the count of features), then raises the feature
        /// events for each feature inserted, updated or deleted.</summary>
        private static MgPropertyCollection Update(MgResourceIdentifier resource, MgFeatureCommandCollection commands)
        {
            var results = new MgPropertyCollection();
            var events = new List<KeyValuePair<string, EngineFeature>>();
            using (IConnection connection = MgFeatureSourceConnection.Open(resource))
                foreach (MgFeatureCommand command in commands)
                {
                    var insert = command as MgInsertFeatures;
                    var update = command as MgUpdateFeatures;
                    var delete = command as MgDeleteFeatures;
                    string name = results.Count.ToString();
                    if (insert != null)
                    {
                        var filters = new List<string>();
                        foreach (MgPropertyCollection row in insert.PropertyValues)
                        {
                            var add = (IInsert)connection.CreateCommand(CommandType.CommandType_Insert);
                            add.SetFeatureClassName(insert.FeatureClassName);
                            foreach (MgProperty property in row)
                                add.PropertyValues.Add(new PropertyValue(property.Name, MgFeatureSourceConnection.Value(property)));
                            using (IFeatureReader made = add.Execute())
                                while (made.ReadNext())
                                {
                                    EngineFeature feature = Feature(made, row);
                                    filters.Add(IdentityFilter(feature));
                                    events.Add(new KeyValuePair<string, EngineFeature>("AcMapFeatureService_FeatureInserted", feature));
                                }
                        }
                        var options = new MgFeatureQueryOptions();
                        options.SetFilter(filters.Count == 0 ? "1 = 0" : string.Join(" OR ", filters.Select(f => "(" + f + ")")));
                        results.Add(new MgFeatureProperty(name, FeatureService.SelectFeatures(resource, insert.FeatureClassName, options)));
                    }
                    else if (update != null)
                    {
                        List<EngineFeature> features = Matching(connection, update.FeatureClassName, update.FilterText, update.PropertyValues);
                        var change = (IUpdate)connection.CreateCommand(CommandType.CommandType_Update);
                        change.SetFeatureClassName(update.FeatureClassName);
                        if (!string.IsNullOrEmpty(update.FilterText))
                            change.SetFilter(update.FilterText);
                        foreach (MgProperty property in update.PropertyValues)
                            change.PropertyValues.Add(new PropertyValue(property.Name, MgFeatureSourceConnection.Value(property)));
                        results.Add(new MgInt32Property(name, change.Execute()));
                        events.AddRange(features.Select(f => new KeyValuePair<string, EngineFeature>("AcMapFeatureService_FeatureUpdated", f)));
                    }
                    else if (delete != null)
                    {
                        List<EngineFeature> features = Matching(connection, delete.FeatureClassName, delete.FilterText, null);
                        var remove = (IDelete)connection.CreateCommand(CommandType.CommandType_Delete);
                        remove.SetFeatureClassName(delete.FeatureClassName);
                        if (!string.IsNullOrEmpty(delete.FilterText))
                            remove.SetFilter(delete.FilterText);
                        results.Add(new MgInt32Property(name, remove.Execute()));
                        events.AddRange(features.Select(f => new KeyValuePair<string, EngineFeature>("AcMapFeatureService_FeatureDeleted", f)));
                    }
                }
            foreach (var e in events)
                Raise(e.Key, engineFeatureService, new FeatureEvent { Resource = resource, Feature = e.Value }, "AcMapFeatureEventArgs");
            return results;
        }

        /// <summary>The features a filter matches, with the values an update gives them.</summary>
        private static List<EngineFeature> Matching(IConnection connection, string className, string filter, MgPropertyCollection values)
        {
            var select = (ISelect)connection.CreateCommand(CommandType.CommandType_Select);
            select.SetFeatureClassName(className);
            if (!string.IsNullOrEmpty(filter))
                select.SetFilter(filter);
            var features = new List<EngineFeature>();
            using (IFeatureReader reader = select.Execute())
                while (reader.ReadNext())
                    features.Add(Feature(reader, values));
            return features;
        }

        /// <summary>The feature a reader is on: its identity properties, then the given values.</summary>
        private static EngineFeature Feature(IFeatureReader reader, MgPropertyCollection values)
        {
            ClassDefinition cls = reader.GetClassDefinition();
            var properties = new MgPropertyCollection();
            foreach (DataPropertyDefinition id in cls.IdentityProperties)
                properties.Add(id.DataType == DataType.DataType_Int64 ? new MgInt64Property(id.Name, reader.GetInt64(id.Name))
                    : id.DataType == DataType.DataType_String ? (MgProperty)new MgStringProperty(id.Name, reader.GetString(id.Name))
                    : new MgInt32Property(id.Name, reader.GetInt32(id.Name)));
            if (values != null)
                foreach (MgProperty value in values)
                    if (!properties.Contains(value.Name))
                        properties.Add(value);
            return new EngineFeature { Class = MgFeatureSourceConnection.ToMg(cls), Properties = properties };
        }

        private static string IdentityFilter(EngineFeature feature)
        {
            return string.Join(" AND ", feature.Class.GetIdentityProperties().Select(id => id.Name + " = " + MgFeatureSourceConnection.Value(feature.Properties[id.Name])));
        }

        // The feature and resource events' arguments.

        [NativeEntry("CSharp_AcMapFeatureEventArgs_GetResourceIdentifier")]
        private static IntPtr FeatureEventGetResourceIdentifier(IntPtr handle)
        {
            return Handle(Target<FeatureEvent>(handle).Resource);
        }

        [NativeEntry("CSharp_AcMapFeatureEventArgs_GetFeature")]
        private static IntPtr FeatureEventGetFeature(IntPtr handle)
        {
            return Handle(Target<FeatureEvent>(handle).Feature, Platform + "AcMapFeature");
        }

        [NativeEntry("CSharp_AcMapFeature_GetClassDefinition")]
        private static IntPtr FeatureGetClassDefinition(IntPtr handle)
        {
            return Handle(Target<EngineFeature>(handle).Class);
        }

        [NativeEntry("CSharp_AcMapFeature_GetProperties")]
        private static IntPtr FeatureGetProperties(IntPtr handle)
        {
            return Handle(Target<EngineFeature>(handle).Properties);
        }

        [NativeEntry("CSharp_AcMapResourceEventArgs_GetResourceIdentifier")]
        private static IntPtr ResourceEventGetResourceIdentifier(IntPtr handle)
        {
            return Handle(Target<ResourceEvent>(handle).Resource);
        }

        // The resource service.

        private static void RaiseResource(string name, MgResourceIdentifier resource)
        {
            Raise("AcMapResourceService_" + name, engineResourceService, new ResourceEvent { Resource = resource }, "AcMapResourceEventArgs");
        }

        [NativeEntry("CSharp_AcMapResourceService_ResourceExists")]
        private static bool ResourceExists(IntPtr service, IntPtr resource)
        {
            return Target<MgResourceService>(service).ResourceExists(Resource(resource));
        }

        [NativeEntry("CSharp_AcMapResourceService_SetResource")]
        private static void SetResource(IntPtr service, IntPtr resource, IntPtr content, IntPtr header)
        {
            var id = Resource(resource);
            bool added = !Target<MgResourceService>(service).ResourceExists(id);
            Target<MgResourceService>(service).SetResource(id, Target<MgByteReader>(content), Target<MgByteReader>(header));
            RaiseResource(added ? "ResourceAdded" : "ResourceModified", id);
            if (added && id.GetResourceType() == MgResourceType.FeatureSource)
                Raise("AcMapFeatureService_FeatureSourceAdded", engineFeatureService, new ResourceEvent { Resource = id }, "AcMapResourceEventArgs");
        }

        [NativeEntry("CSharp_AcMapResourceService_DeleteResource")]
        private static void DeleteResource(IntPtr service, IntPtr resource)
        {
            var id = Resource(resource);
            Target<MgResourceService>(service).DeleteResource(id);
            RaiseResource("ResourceRemoved", id);
            if (id.GetResourceType() == MgResourceType.FeatureSource)
                Raise("AcMapFeatureService_FeatureSourceRemoved", engineFeatureService, new ResourceEvent { Resource = id }, "AcMapResourceEventArgs");
        }

        [NativeEntry("CSharp_AcMapResourceService_CopyResource")]
        private static void CopyResource(IntPtr service, IntPtr source, IntPtr destination, bool overwrite)
        {
            Target<MgResourceService>(service).CopyResource(Resource(source), Resource(destination), overwrite);
            RaiseResource("ResourceAdded", Resource(destination));
        }

        [NativeEntry("CSharp_AcMapResourceService_MoveResource")]
        private static void MoveResource(IntPtr service, IntPtr source, IntPtr destination, bool overwrite)
        {
            Target<MgResourceService>(service).MoveResource(Resource(source), Resource(destination), overwrite);
            RaiseResource("ResourceAdded", Resource(destination));
            RaiseResource("ResourceRemoved", Resource(source));
        }

        [NativeEntry("CSharp_AcMapResourceService_SetResourceData")]
        private static void SetResourceData(IntPtr service, IntPtr resource, string dataName, string dataType, IntPtr data)
        {
            Target<MgResourceService>(service).SetResourceData(Resource(resource), dataName, dataType, Target<MgByteReader>(data));
        }

        [NativeEntry("CSharp_AcMapResourceService_GetResourceData")]
        private static IntPtr GetResourceData(IntPtr service, IntPtr resource, string dataName)
        {
            return Handle(Target<MgResourceService>(service).GetResourceData(Resource(resource), dataName));
        }

        [NativeEntry("CSharp_AcMapResourceService_EnumerateResourceData")]
        private static IntPtr EnumerateResourceData(IntPtr service, IntPtr resource)
        {
            return Handle(Target<MgResourceService>(service).EnumerateResourceData(Resource(resource)));
        }

        /// <summary>The library's resources whose content names the resource, as a ResourceReferenceList.</summary>
        [NativeEntry("CSharp_AcMapResourceService_EnumerateReferences")]
        private static IntPtr EnumerateReferences(IntPtr service, IntPtr resource)
        {
            var resources = Target<MgResourceService>(service);
            string id = Resource(resource).ToString();
            var list = new XElement("ResourceReferenceList");
            foreach (XElement other in XDocument.Parse(resources.EnumerateResources(new MgResourceIdentifier("Library://"), -1, null).ToString()).Descendants("ResourceDocument"))
            {
                var otherId = new MgResourceIdentifier(other.Element("ResourceId").Value);
                if (otherId.ToString() != id && resources.GetResourceContent(otherId).ToString().Contains(id))
                    list.Add(new XElement("ResourceId", otherId.ToString()));
            }
            return Handle(new MgByteReader(list.ToString(), MgMimeType.Xml));
        }
    }
}
