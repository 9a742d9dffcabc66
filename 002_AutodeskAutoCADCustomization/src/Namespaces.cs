// Namespaces two files of this part import without using a type of them.
namespace Autodesk.AutoCAD.Settings { }
namespace Autodesk.AutoCAD.UserControls { }
