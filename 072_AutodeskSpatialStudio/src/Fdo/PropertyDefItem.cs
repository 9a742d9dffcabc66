using System;

namespace Autodesk.Spatial.Studio.Fdo
{
    /// <summary>
    /// This class is used to store the properties from a schema.  It allows for 
    /// the flattening of the schema object.
    /// </summary>
    public partial class PropertyDefItem
    {
        // The index of the property
        short m_nItem;

        // A pointer to a property definition
        unsafe FdoPropertyDefinition* m_pDef;

        // The flattened schema
        unsafe FdoPropertyDefinition* m_fFlatDsc;
        /// <summary>
        /// Holds the extended feature description alongside the flattened definition, so both
        /// native pointers belong to the same item.
        /// </summary>
        unsafe IGWSExtendedFeatureDescription* m_fdsc;
        protected PropertyDefItem()
        {
        }

        public short GetNItem()
        {
            return m_nItem;
        }

        public void Dispose()
        {
            GC.SuppressFinalize(this);
            // Finalization is suppressed before the native release, so this object's cleanup
            // depends on this call rather than on the finalizer.
            ReleaseNativeResources();
        }
    }
}
