/*
 * Wraps native resource-manager and resource pointers in managed objects. GetInstance asks Module1
 * for the native manager and passes the raw pointer to a private constructor, and MapResource
 * stores an IMapResource pointer the same way. Both keep the pointer as given, with no null check.
 */
namespace Autodesk.Gis.Map3d.Resources
{
    using NativeTypes;
    using System;
    using System.Collections;

    public partial class MapResourceManager : IEnumerable
    {
        /// <summary>
        /// Native manager pointer, received from GetInstance through the constructor.
        /// </summary>
        private IntPtr m_pUnmgd;

        /// <summary>
        /// Wraps whatever pointer Module1.GetResourceManager(0) returns; each call builds a new wrapper around
        /// that pointer.
        /// </summary>
        public static unsafe MapResourceManager GetInstance()
        {
            IntPtr unmgd = new IntPtr((void*) Module1.GetResourceManager(0L));
            return new MapResourceManager(unmgd);
        }

        /// <summary>
        /// Private, so code outside the class must go through GetInstance to get an instance.
        /// </summary>
        private MapResourceManager(IntPtr unmgd)
        {
            this.m_pUnmgd = unmgd;
        }
    }

    internal partial class MapResource : IMapResource
    {
        private unsafe ResourceManagement.IMapResource* m_pMR;

        public unsafe MapResource(ResourceManagement.IMapResource* pMR)
        {
            this.m_pMR = pMR;
        }
    }
}
