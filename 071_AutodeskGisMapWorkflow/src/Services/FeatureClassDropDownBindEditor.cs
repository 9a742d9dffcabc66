/*
 * A DropDownBindEditor that exposes three values, the feature source, schema and feature class, as
 * read-only properties over fields declared in its base class.
 */
using System.Windows;
using System.Reflection;
using System.Workflow.Activities;
using System.Windows.Controls;
using Autodesk.Gis.Map.Workflow.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.Services
{
    public class FeatureClassDropDownBindEditor : DropDownBindEditor
    {
        /// <summary>
        /// Adds no logic of its own; the property info, parent MapSequence and panel all go
        /// straight to the base.
        /// </summary>
        public FeatureClassDropDownBindEditor(PropertyInfo propInfo, MapSequence parentActivity, Panel parentPanel)
            : base(propInfo, parentActivity, parentPanel)
        {
        }
        
        public string FeatureSource
        {
            get { return featureSource; }
        }

        public string Schema
        {
            get { return schema; }
        }

        public string FeatureClass
        {
            get { return featureClass; }
        }
    }
}
