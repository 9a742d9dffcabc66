/*
 * Builds a workflow runtime configuration section straight from an XmlReader, whose content the
 * constructor deserializes into the base section.
 */
using System.Xml;
using System.Workflow.Runtime.Configuration;

namespace Autodesk.Gis.Map.Workflow.Services.Runtime
{
    class MapWorkflowRuntimeSection : WorkflowRuntimeSection
    {
        public MapWorkflowRuntimeSection(XmlReader reader)
            : base()
        {
            base.DeserializeSection(reader);
        }

    }
}
