using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using ClrMarshalling;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// Controller that controls clipping activity of a block reference according to the overrule behaviour
    /// </summary>
    public class PltMapBlockOverruleController
    {
        #region constructors 
        
        /// <summary>
        /// The usual ctor overload - uses the block reference of the given descriptor as the object to be clipped
        /// </summary>
        /// <param name="targetDocument">
        /// The document containing the block</param>
        /// <param name="mapDescriptor">The descriptor of the block reference to be clipped - its block reference must be a valid
        /// reference and should not been deleted during the lifetime of the clipping controller</param>
        public PltMapBlockOverruleController(Document targetDocument, PltDisplayModelMapBlockRefDescriptor mapDescriptor)
        {
            // The descriptor argument is not checked for null, so a null descriptor fails on the
            // BlockRefId access that follows.
            if (null == targetDocument)
                throw new ArgumentNullException("targetDocument");

            // The reference must exist and not be erased when the controller is built; the check
            // does not hold for later erasure during the controller's lifetime.
            if (mapDescriptor.BlockRefId.IsNull || mapDescriptor.BlockRefId.IsEffectivelyErased || mapDescriptor.BlockRefId.IsErased)
                throw new ArgumentException("The block reference is either null or has already been deleted", "mapRefDescriptor");

            // copy arguments as is...
            m_BlockRef = mapDescriptor.BlockRefId;
            m_TargetDocument = targetDocument;
        }

        #endregion

        #region private data members

        /// <summary>
        /// Reference to the entity to be clipped
        /// </summary>
        private ObjectId m_BlockRef;

        /// <summary>
        /// Reference to the program document
        /// </summary>
        private Document m_TargetDocument;

        #endregion

        
        #region public ctors and accessors

        /// <summary>
        /// Removes all block overrules registered for the given document
        /// </summary>
        /// <param name="targetDocument">The document whose overrules are removed</param>
        public static void ClearOverrules(Document targetDocument)
        {
            // Clears the registrations for a whole document, which affects every controller built
            // on that document, not just this one.
            PltMapBlockOverrule.RemoveDocument(targetDocument);
        }

        /// <summary>
        /// Removes all block overrules registered for the controller's document
        /// </summary>
        public void ClearOverrules()
        {
            PltMapBlockOverrule.RemoveDocument(m_TargetDocument);
        }

        /// <summary>
        /// Associates the block reference with the model space, so clipping applies to the model space only
        /// </summary>
        public void AssociateWithModelSpace()
        {

            // Create a default set of ids to be subjected to clipping
            ICollection<ObjectId> veiwportIds = new HashSet<ObjectId>();

            // All layers become clipped when called this - completed with a reference indicating that the clipping rules are
            // apropriate for the model space only - NOT FOR ANY SPECIFIC VIEWPORT
            ObjectId viewportNoId = ObjectId.Null;
            // ObjectId.Null in the set stands for the model space rather than a viewport.
            veiwportIds.Add(viewportNoId);


            // The true flag marks this as the model-space association, as opposed to the viewport
            // association below, which passes false.
            PltMapBlockOverrule.SetViewportVisibility(m_TargetDocument, m_BlockRef, true, veiwportIds);
            return;
        }

        /// <summary>
        /// Associates the block reference with a specific viewport, so clipping applies to that viewport only
        /// </summary>
        /// <param name="viewportId">ID of the viewport for which completion shall be done</param>
        public void AssociateWithViewport(ObjectId viewportId)
        {

            // A new set is made for each call, so only the viewport given in this call is passed
            // on.
            ICollection<ObjectId> veiwportIds = new HashSet<ObjectId>();

            // Make sure that clipping is restricted to the given viewport only - other viewport/model space instances
            // won't be clipped..
            veiwportIds.Add(viewportId);

            // The false flag marks this as a viewport association; only the viewport in the set is
            // affected.
            PltMapBlockOverrule.SetViewportVisibility(m_TargetDocument, m_BlockRef, false, veiwportIds);
            return;
        }
        #endregion

        #region static state maintaining code

        /// <summary>
        /// This object is used as the scope marker for both the getter and the setter.
        /// </summary>
        private static object s_IsOverrulingLock = new object();
        private static volatile bool sm_RuleSetup = false;

        /// <summary>
        /// Turns on the clipping rule globally - useful when plotting (use for plotting only!)
        /// - this property is managed - in case you try to turn on the clipping 2nd time it has no effect.
        /// The clipping rule will be turned on just once by the code referred here. You may turn it off by 
        /// overwriting the setter with false.
        /// </summary>
        /// <remarks>Because the clipping rule will be configured just once by the plugin code you should
        /// remove it's filter (via plugin code) in case of configurations change - it's recommended to 
        /// call this method (<b>IsOverruling</b>) with value TRUE just once within your code - i.e. at the 
        /// initial plot configuration time - why not just before the first plot is initialized.
        /// </remarks>
        public static bool IsOverruling
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
            get
            {
                using (new ScopedGcRoot(new GcRootHandle(s_IsOverrulingLock)))
                {
                    bool returner;
                    // This is true only when the rule has been registered by this class and
                    // AutoCAD's global overrule switch is also on.
                    if (sm_RuleSetup && Autodesk.AutoCAD.Runtime.Overrule.Overruling)
                    {
                        returner = true;
                    }
                    else
                    {
                        returner = false;
                    }
                    return returner;
                }
            }

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
            set
            {
                using (new ScopedGcRoot(new GcRootHandle(s_IsOverrulingLock)))
                {
                    PltMapBlockOverrule clippingRule = null;

                    // Guard the setup against concurrent access by multiple threads
                    // NOTE: At time of setting the clipping on - nobody may ask for IsOverruling
                    // - for the duration of setting
                    if (!sm_RuleSetup)
                    {
                        // Registration with BlockReference happens only on the first set, and it
                        // happens even when the value is false, so a later true only needs to flip
                        // the global switch.
                        clippingRule = PltMapBlockOverrule.Instance;
                        Overrule.AddOverrule(RXObject.GetClass(typeof(BlockReference)), clippingRule, false);
                        clippingRule.SetCustomFilter();
                        // The flag is set only after AddOverrule and SetCustomFilter have
                        // returned, so if either one throws, registration is tried again on the
                        // next set.
                        sm_RuleSetup = true;
                    }

                    // Overrule.Overruling is a global AutoCAD switch, so changing it affects all
                    // overrules in the session, not just this one.
                    if (value == Overrule.Overruling)
                        // Nothing to do...
                        return;

                    Overrule.Overruling = value;
                }
            }
        }

        #endregion
    }
}
