/*
 * Configures the description metadata handler. Its predicate is the description URI from RdfUris,
 * and its object is a literal.
 */
using NativeTypes;
using NativeTypes.Private;
using System.Runtime.InteropServices;
using Autodesk.Gis.Map.ObjectData;

namespace ResourceManagement
{
	internal class DescriptionMetaDataHandler : MetaDataHandler
	{
		protected override unsafe string getPredicate(IMapResource* pResource)
		{
			// pResource is ignored, so every resource gets the same predicate.
			return RdfUris.GetMetaDataString(InternalMetaDataType.descriptionMetaData);
		}
		[return: MarshalAs(UnmanagedType.U1)]
		protected override bool isObjectLiteral()
		{
			return true;
		}
	}
}
