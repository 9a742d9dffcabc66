/*
 * Holds one shared instance, created the first time GetInstance runs and returned on every later
 * call.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace ManagedInternal.TransientFeatureService
{
    public class TransientFeatureManager
    {
        /// <summary>
        /// Because the field is protected, a derived class can assign it, and GetInstance then
        /// returns that object.
        /// </summary>
        protected static TransientFeatureManager s_TransientFeatureManager;

        public static TransientFeatureManager GetInstance()
        {
            if (null == s_TransientFeatureManager)
                s_TransientFeatureManager = new TransientFeatureManager();

            return s_TransientFeatureManager;
        }
    }
}
