/*
 * Wraps the designer's existing ITypeDescriptorFilterService and gives certain workflow activities
 * map-specific designers. Attributes, events and properties are first passed to the wrapped
 * service. FilterAttributes then replaces the designer attribute for the listed activity types,
 * while events and properties are left exactly as the wrapped service returns them.
 */
using System.Collections.Generic;
using System.Workflow.ComponentModel.Design;
using System.Workflow.Activities;
using System.ComponentModel;
using System.ComponentModel.Design;
using Autodesk.Gis.Map.Workflow.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.Services
{
    public class MapTypeDescriptorFilterService : ITypeDescriptorFilterService
    {
        /// <summary>
        /// Every call is forwarded to this service first, so a null service makes each filter
        /// method throw.
        /// </summary>
        private ITypeDescriptorFilterService oldService;
        public MapTypeDescriptorFilterService(ITypeDescriptorFilterService service)
        {
            oldService = service;
        }


        /// <summary>
        /// The wrapped service's result is ignored. Each DesignerAttribute is stored under its
        /// TypeId, which replaces any designer attribute of the same kind already in the
        /// dictionary. The checks are not exclusive, so when a component matches more than one
        /// type, the last assignment wins.
        /// </summary>
        bool ITypeDescriptorFilterService.FilterAttributes(System.ComponentModel.IComponent component, System.Collections.IDictionary attributes)
        {
            oldService.FilterAttributes(component, attributes);
            if (component is IfElseActivity)
            {
                DesignerAttribute da = new DesignerAttribute(typeof(MapIfElseActivityDesigner));
                attributes[da.TypeId] = da;
            }

            if (component is IfElseBranchActivity)
            {
                DesignerAttribute da = new DesignerAttribute(typeof(MapIfElseBranchActivityDesigner));
                attributes[da.TypeId] = da;
            }

            if (component is WhileActivity)
            {
                DesignerAttribute da = new DesignerAttribute(typeof(MapWhileActivityDesigner));
                attributes[da.TypeId] = da;
            }

            if (component is ParallelActivity)
            {
                DesignerAttribute da = new DesignerAttribute(typeof(MapParallelActivityDesigner));
                attributes[da.TypeId] = da;
            }

            // MapSequence is excluded, so it keeps whatever designer it already has; other
            // SequenceActivity types get the map sequence designer.
            if (!(component is MapSequence) && component is SequenceActivity)
            {
                DesignerAttribute da = new DesignerAttribute(typeof(MapSequenceActivityDesigner));
                attributes[da.TypeId] = da;
            }

            if (component is ReplicatorActivity)
            {
                DesignerAttribute da = new DesignerAttribute(typeof(MapReplicatorActivityDesigner));
                attributes[da.TypeId] = da;
            }

            // Always reports the attributes as cacheable, whatever the wrapped service returned.
            return true;
        }

        bool ITypeDescriptorFilterService.FilterEvents(System.ComponentModel.IComponent component, System.Collections.IDictionary events)
        {
            return oldService.FilterEvents(component, events);
        }

        bool ITypeDescriptorFilterService.FilterProperties(System.ComponentModel.IComponent component, System.Collections.IDictionary properties)
        {

            return oldService.FilterProperties(component, properties);
        }
    }

}
