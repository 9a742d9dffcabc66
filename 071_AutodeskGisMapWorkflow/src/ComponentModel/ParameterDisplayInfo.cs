/*
 * Holds a parameter's name, its value text and whether a binding is set.
 */
using System;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    public struct ParameterDisplayInfo
    {
        public String Name;
        public String Value;
        public Boolean IsBindingSet;
    }
}
