/*
 * Configures the title metadata handler. The predicate comes from RdfUris for titleMetaData
 * whatever the resource is, and the object is treated as a literal.
 */
using NativeTypes;
using NativeTypes.Private;
using System.Runtime.InteropServices;
using Autodesk.Gis.Map.ObjectData;

namespace ResourceManagement
{
	internal class NameMetaDataHandler : MetaDataHandler
	{
		protected override unsafe string getPredicate(IMapResource* pResource)
		{
			return RdfUris.GetMetaDataString(InternalMetaDataType.titleMetaData);
		}
		[return: MarshalAs(UnmanagedType.U1)]
		protected override bool isObjectLiteral()
		{
			return true;
		}
	}
}
