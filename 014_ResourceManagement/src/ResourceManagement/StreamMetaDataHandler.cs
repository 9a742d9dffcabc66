/*
 * Marks stream metadata objects as literals. It overrides setObject with an empty body, so writing
 * the object through this handler changes nothing.
 */
using NativeTypes;
using NativeTypes.Private;
using System.Runtime.InteropServices;
using Autodesk.Gis.Map.ObjectData;

namespace ResourceManagement
{
	internal class StreamMetaDataHandler : MetaDataHandler
	{
		[return: MarshalAs(UnmanagedType.U1)]
		protected override bool isObjectLiteral()
		{
			return true;
		}

		protected override unsafe void setObject(IMapResource* pResource, NativeRecord40A* strObject)
		{

		}
	}
}
