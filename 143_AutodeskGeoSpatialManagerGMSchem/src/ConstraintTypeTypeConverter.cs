/*
 * Builds the choices for a property's constraint type. It pairs localized display strings with
 * integer codes: 0 for none, 1 for range and 2 for list. Which choices appear depends on the data
 * type of the property being edited and on what the current provider supports.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
	/// The constraint type converter
	/// </summary>
	public class ConstraintTypeTypeConverter : CustomTypeConverter	
	{
		/// <summary>
		/// Default constructor
		/// </summary>
		public ConstraintTypeTypeConverter()
        {
			// Values are ints, and valueList is kept index-aligned with stringList, so the i-th
			// label maps to the i-th code.
			customType = typeof(int);
            // The data type is read once here, so the choices reflect the property being edited
            // when the converter is created.
            OSGeo.FDO.Schema.DataType dataType = EditProperty.dataType;
            stringList = new List<string>(new string[] {LocalizedStrings.GetString("Constraint.None")});

            List<int> constraintTypes = new List<int>(new int[] { 0 });
            // A range is offered only for non-string types, and only if the provider supports
            // inclusive or exclusive ranges. For a string property on a list-capable provider the
            // choices are None→0 and List→2.
            if (OSGeo.FDO.Schema.DataType.DataType_String != dataType)
            {
                if (SchemaEditorForm.ProviderCapabilities.SupportsInclusiveValueRangeConstraints
                || SchemaEditorForm.ProviderCapabilities.SupportsExclusiveValueRangeConstraints)
                {
                    stringList.Add(LocalizedStrings.GetString("Constraint.Range"));
                    constraintTypes.Add(1); 
                }
            }
            if (SchemaEditorForm.ProviderCapabilities.SupportsValueConstraintsList)
            {
                stringList.Add(LocalizedStrings.GetString("Constraint.List"));
                constraintTypes.Add(2);
            }

            valueList = new List<object>();
            foreach (int constraint_type in constraintTypes)
            {
                valueList.Add(constraint_type);
            }

        }
	}
} // end of namespace
