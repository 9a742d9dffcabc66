// The plug-in's registration with the CAD program: its extension application and command class.
using Autodesk.AutoCAD.Runtime;

[assembly: ExtensionApplication(typeof(Autodesk.Gis.Map.DataGrid.UI.GridApp))]
[assembly: CommandClass(typeof(Autodesk.Gis.Map.DataGrid.UI.GridApp))]
