// The CAD program loads the workflow commands as a plug-in: its extension application and its one
// command class, as the plug-in's assembly attributes name them.
using Autodesk.AutoCAD.Runtime;

[assembly: ExtensionApplication(typeof(Autodesk.Gis.Map.Workflow.Manager.WorkflowCommands))]
[assembly: CommandClass(typeof(Autodesk.Gis.Map.Workflow.Manager.WorkflowCommands))]
