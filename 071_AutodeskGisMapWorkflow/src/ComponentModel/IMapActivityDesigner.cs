/*
 * Exposes a designer's settable activity execution status and a call to refresh its display.
 */
using System.Workflow.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    public interface IMapActivityDesigner
    {
        ActivityExecutionStatus ActivityStatus { get; set; }
        void RefreshDesigner();
    }
}
