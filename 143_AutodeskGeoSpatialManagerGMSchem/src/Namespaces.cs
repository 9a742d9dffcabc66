// Namespaces the part's files import without using a member of them (the feature data library's
// selection, data, schema mapping and provider override namespaces, the map add-on's providers'
// overrides, and the part's utility namespaces): declared so the imports resolve.
namespace OSGeo.FDO.Selection { }
namespace OSGeo.FDO.Data { }
namespace OSGeo.FDO.Schema.Mapping { }
namespace OSGeo.FDO.Providers.Rdbms.Overrides { }
namespace OSGeo.FDO.Providers.MySQL.Overrides { }
namespace OSGeo.FDO.Providers.SQLServerSpatial.Overrides { }
namespace Autodesk.Gis.Fdo.Providers.SQLServer.Overrides { }
namespace Autodesk.Gis.Fdo.Providers.Oracle.Overrides { }
namespace Autodesk.GeoSpatialManager.Util { }
namespace Autodesk.GeoSpatialManager.FdoSchemaUtil { }
