/*
 * Builds a metadata Statement from a native map resource pointer, and removes a resource's
 * statements from a model. Subclasses supply the predicate and object strings through the abstract
 * members, while getSubject supplies the subject. The isObjectLiteral override decides whether the
 * object becomes a literal or a URI node. Disposal follows the standard Dispose(bool) pattern.
 */
using System;
using Autodesk.Gis.Map.Internal.ResourceManager;
using Autodesk.Gis.Map.Oem.Resource;
using System.Runtime.InteropServices;
using Uri = Autodesk.Gis.Map.Internal.ResourceManager.Uri;

namespace ResourceManagement
{
    //Helper class that exposes the functions that call the native implementation
    //of getting and setting Metadata
    internal abstract partial class MetaDataHandler : IMetaDataHandler, IDisposable
    {
        protected abstract unsafe string getPredicate(IMapResource* pResource);
        protected abstract unsafe string getObject(IMapResource* pResource);
        protected abstract unsafe void setObject(IMapResource* pResource, NativeTypes.NativeRecord40A* strObject);

        public MetaDataHandler()
        {
        }

        public unsafe virtual Statement GetStatementFromResource(IMapResource* pResource)
        {
            // A null or empty subject returns null instead of a statement, because no subject node
            // can be built without it.
            string subject = getSubject(pResource);
            if (string.IsNullOrEmpty(subject))
            {
                return null;
            }

            Node subjectNode = new Node(new Uri(subject));
            // Predicate and object stay null when their strings are empty, so the returned
            // Statement can hold null nodes.
            Node predicate = null;
            string predicateStr = getPredicate(pResource);
            if (!string.IsNullOrEmpty(predicateStr))
            {
                predicate = new Node(new Uri(predicateStr));
            }

            string objectStr = getObject(pResource);
            Node objectNode = null;
            if (!string.IsNullOrEmpty(objectStr))
            {
                // This is true when we need a data set literal rather than a dataset 
                // pointer
                if (isObjectLiteral())
                {
                    // The object text is wrapped as a literal tagged "en" instead of being parsed
                    // as a URI.
                    objectNode = new Node(objectStr, "en", true);
                }
                else
                {
                    objectNode = new Node(new Uri(objectStr));
                }

            }

            return new Statement(subjectNode, predicate, objectNode);
        }

        public unsafe virtual void RemoveStatementsForResource(
            Autodesk.Gis.Map.Internal.ResourceManager.Model pModel,
            IMapResource* pResource)
        {
           // Nothing is removed when the resource has no subject.
           string sSubject = getSubject(pResource);
           if (!string.IsNullOrEmpty(sSubject))
           {
               string sPredicate = getPredicate(pResource);
               // No object value is passed; only the subject and predicate strings read from the
               // resource are given.
               Module1.RemoveStatements(pModel, sSubject, sPredicate, null);
           }
        }

        [return: MarshalAs(UnmanagedType.U1)]
        protected virtual bool isObjectLiteral()
        {
            // By default objects become URI nodes; subclasses override this to get literal nodes.
            return false;
        }

        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // Managed release runs only on the Dispose() path, not when disposing is false.
            if (disposing)
            {
                ReleaseManaged();
                return;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void ReleaseManaged()
        {
            ;
        }
    }

}
