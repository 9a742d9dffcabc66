// Namespaces the command file imports and never uses; declared empty so the imports resolve.
namespace Autodesk.AutoCAD.PlottingServices { }
namespace Autodesk.Gis.Map.ObjectDataEx { }
