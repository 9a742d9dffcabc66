/*
 * Builds and updates tree items (services, data stores, schemas, feature classes and properties)
 * from a positional object array passed through the visitors. Each Create method constructs the
 * item with a name from args[0], or from the parent's NewDefaultName when args is null or empty.
 * It then calls the matching Edit method with internalCall true, which fills the remaining fields
 * but leaves the name-like fields the constructor already set. Edit methods called with
 * internalCall false overwrite those fields as well. Schemas, feature classes and properties
 * receive the whole array through their Update, and only when it is non-empty.
 */
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Geometry;
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    internal class VisitorHelper
    {
        #region Visitor Helpers
        #region OpenVisitor Methods
        #region create wizard methods
        /// <summary>
        /// Any non-empty args must hold a string or null at index 0; a value of another type throws
        /// InvalidCastException.
        /// </summary>
        private static string getName(Item parent, object[] args)
        {
            return (null != args && args.Length > 0) ? (string)args[0] : parent.NewDefaultName;
        }

        /// <summary>
        /// Reads args[1] whenever args is non-empty, so a one-element array throws
        /// IndexOutOfRangeException; with no args the description is empty.
        /// </summary>
        private static string getDescription(Item parent, object[] args)
        {
            return (null != args && args.Length > 0) ? (string)args[1] : "";
        }

        /// <summary>
        /// When given, args holds the name, data store name and connection name at indices 0 to 2,
        /// and it must also fit EditService's six-element layout.
        /// </summary>
        public static Service CreateService(Item parent, object[] args)
        {
            string name, service, datastore;
            string connection;
            
            if (null != args && args.Length > 0)
            {
                name = (string)args[0];
                service = name;
                datastore = (string)args[1];
                connection = (string)args[2];
            }
            else
            {
                // Without args the connection name also defaults to the parent's NewDefaultName,
                // the same value as the name.
                name = parent.NewDefaultName;
                service = name;
                datastore = "";
                connection = parent.NewDefaultName;
            }

            Service newService = new Service(parent, name, name, "");
            newService.DataStoreName = datastore;
            newService.ConnectionName = connection;
            newService.ServiceName = service;
            // internalCall true keeps the name, service, data store and connection values set
            // above; only user name, password and AutoSave are applied.
            newService = EditService(newService, args, true);
            return newService;
        }
        /// <summary>
        /// Expected layout: name (also used as the service name), data store, connection, user
        /// name, password, and a boxed bool AutoSave at index 5.
        /// </summary>
        public static Service EditService(Service service, object[] args, bool internalCall)
        {
            string name, serviceName, datastore;
            string connection, username, password;
            bool autoSave;
            
            if (null != args && args.Length > 0)
            {
                name = (string)args[0];
                serviceName = (string)args[0];
                datastore = (string)args[1];
                connection = (string)args[2];
                username = (string)args[3];
                password = (string)args[4];
                autoSave = (bool)args[5];
            }
            else
            {
                // The defaults read service.Parent, so the service needs a parent on this path.
                name = service.Parent.NewDefaultName;
                serviceName = name;
                datastore = "";
                connection = service.Parent.NewDefaultName;
                username = "";
                password = "";
                autoSave = false;
            }
            
            if (!internalCall)
            {
            service.Name = name;
            service.ServiceName = serviceName;
            service.DataStoreName = datastore;
            service.ConnectionName = connection;
            }
            service.Username = username;
            service.Password = password;
            service.AutoSave = autoSave;
            return service;
        }

        public static DataStore CreateDataStore(Item parent, object[] args)
        {
            // Override default name and details with name and details
            // passed in on the argments array
            string name = getName(parent, args);
            // The provider string (args[2]) is stored in Description.
            string description = (null != args && args.Length > 0) ? (string)args[2] : "";
            // EditDataStore is called with internalCall true, so the name and this description
            // survive while the other fields are filled.
            DataStore newDs = new DataStore(parent, name, description, null, false, false);
            // Edit the property
            newDs = EditDataStore(newDs, args, true);
            return newDs;
        }

        /// <summary>
        /// Expects eleven elements: name, password, provider, coordinate system, four extents,
        /// resolution, table space and connection. The extents must be boxed int values and the
        /// resolution a boxed double, because unboxing to any other numeric type throws
        /// InvalidCastException.
        /// </summary>
        public static DataStore EditDataStore(DataStore dataStore, object[] args, bool internalCall)
        {
            string name, provider, password;
            string coordinatesys;
            int minX, minY, maxX, maxY;
            double res;
            string tablespace;
            string connection;
            if (null != args && args.Length > 0)
            {
                name = (string)args[0];
                password = (string)args[1];
                provider = (string)args[2];
                coordinatesys = (string)args[3];
                minX = (int)args[4];
                minY = (int)args[5];
                maxX = (int)args[6];
                maxY = (int)args[7];
                res = (double)args[8];
                tablespace = (string)args[9];
                connection = (string)args[10];
            }
            else
            {
                // The defaults give a square from -100000 to 100000 on each axis with a resolution
                // of 0.000001, and the provider equals the default name.
                name = dataStore.Parent.NewDefaultName;
                password = "";
                provider = name;
                coordinatesys = "";
                minX = -100000;
                minY = -100000;
                maxX = 100000;
                maxY = 100000;
                res = 1e-06;
                tablespace = "";
            }

         // Only an external edit renames the store and writes the provider string into
         // Description.
         if (!internalCall) {
            dataStore.Name = name;
            dataStore.Description = provider;
         }
            dataStore.Password = password;
            dataStore.CoordinateSystem = coordinatesys;
            dataStore.MinX = minX;
            dataStore.MinY = minY;
            dataStore.MaxX = maxX;
            dataStore.MaxY = maxY;
            dataStore.Resolution = res;
            dataStore.TableSpace = tablespace;
            return dataStore;
        }

        public static Schema CreateSchema(Item parent, object[] args)
        {
            // Override default name and details with name and details
            // passed in on the argments array
            string name = getName(parent, args);
            string description = getDescription(parent, args);
            Schema newSchema = new Schema(parent, name, description, false);
            // Edit the property
            newSchema = EditSchema(newSchema, args, true);
            return newSchema;
        }
        
        /// <summary>
        /// Non-empty args go to Schema.Update; internalCall is not read here.
        /// </summary>
        public static Schema EditSchema(Schema schema, object[] args, bool internalCall)
        {
            if (null != args && args.Length > 0)
            schema.Update(args);
            return schema;
        }

        public static FeatureClass CreateFeatureClass(Item parent, object[] args)
        {
            // Override default name and details with name and details
            // passed in on the argments array
            string name = getName(parent, args);
            string description = getDescription(parent, args);
            FeatureClass newFeature = new FeatureClass(parent, name, description, false);
            // Edit the property
            newFeature = EditFeatureClass(newFeature, args, true);
            return newFeature;
        }

        /// <summary>
        /// Same pattern as EditSchema: non-empty args go to Update, and internalCall is not read.
        /// </summary>
        public static FeatureClass EditFeatureClass(FeatureClass featureClass, object[] args, bool internalCall)
        {
            if (null != args && args.Length > 0)
            featureClass.Update(args);
            return featureClass;
        }
        #endregion
        #region property methods

        public static Property CreateProperty(Item parent, object[] args)
        {
            // Override default name and details with name and details
            // passed in on the argments array
            string name = getName(parent, args);
            string description = getDescription(parent, args);
            PropertyPhysicalSettings physicalSettings = null;
            // Like the other create methods, a null or empty args array uses defaults.
            if (null != args && args.Length > 0)
            {
                // The physical settings come from the last element whatever the array length, e.g.
                // args[4] for a five-element array. It must be a PropertyPhysicalSettings or null,
                // otherwise the cast throws.
                physicalSettings = (PropertyPhysicalSettings)args[args.Length - 1];
            }
            // With no args, the property is built with null physical settings.
            Property newProperty = new Property(parent, name, description, physicalSettings, false);
            // Edit the property
            newProperty = EditProperty(newProperty, args, true);
            return newProperty;
        }

        public static Property EditProperty(Property property, object[] args, bool internalCall)
        {
            if (null != args && args.Length > 0)
            property.Update(args);
            return property;
        }

        #endregion
        #endregion
        #endregion
    }
}
