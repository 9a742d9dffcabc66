/*
 * Returns the RDF type URI, the same text as RdfUris.pmstrRdfType, as the predicate for every
 * resource. Its setObject override does nothing with the object passed in.
 */
using NativeTypes;
using NativeTypes.Private;

namespace ResourceManagement
{
	internal class UriMetaDataHandler : MetaDataHandler
	{
		protected override unsafe string getPredicate(IMapResource* pResource)
		{
			return "http://www.w3.org/1999/02/22-rdf-syntax-ns#type";
		}
		protected override unsafe void setObject(IMapResource* pResource, NativeRecord40A* strObject)
		{
		}
	}
}
