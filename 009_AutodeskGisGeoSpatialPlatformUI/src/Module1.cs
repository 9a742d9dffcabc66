using OSGeo.FDO.Schema;

namespace Autodesk.Gis.GeoSpatialPlatform.UI
{
	/// <summary>
	/// Helpers of the grid's module.
	/// </summary>
	internal static class Module1
	{
		/// <summary>
		/// Two data properties can be joined when their values compare: both numbers, both text,
		/// both dates or both booleans. Anything that is not a data property compares with nothing.
		/// </summary>
		internal static bool IsComparableDataTypes(PropertyDefinition first, PropertyDefinition second)
		{
			DataPropertyDefinition a = first as DataPropertyDefinition;
			DataPropertyDefinition b = second as DataPropertyDefinition;
			if (a == null || b == null)
				return false;
			return Kind(a.DataType) == Kind(b.DataType);
		}

		static int Kind(DataType type)
		{
			switch (type)
			{
				case DataType.DataType_Byte:
				case DataType.DataType_Decimal:
				case DataType.DataType_Double:
				case DataType.DataType_Int16:
				case DataType.DataType_Int32:
				case DataType.DataType_Int64:
				case DataType.DataType_Single:
					return 1;
				case DataType.DataType_String:
				case DataType.DataType_CLOB:
					return 2;
				case DataType.DataType_DateTime:
					return 3;
				case DataType.DataType_Boolean:
					return 4;
			}
			return 5 + (int)type;
		}
	}
}
