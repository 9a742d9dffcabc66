/*
 * Supplies the URL metadata predicate, which RdfUris builds from urlMetaData and which is the same
 * for every resource. It also reports the object as a literal.
 */
using NativeTypes;
using NativeTypes.Private;
using System.Runtime.InteropServices;
using Autodesk.Gis.Map.ObjectData;

namespace ResourceManagement
{
	internal class URLMetaDataHandler : MetaDataHandler
	{
		protected override unsafe string getPredicate(IMapResource* pResource)
		{
			return RdfUris.GetMetaDataString(InternalMetaDataType.urlMetaData);
		}
		[return: MarshalAs(UnmanagedType.U1)]
		protected override bool isObjectLiteral()
		{
			return true;
		}
	}
}
