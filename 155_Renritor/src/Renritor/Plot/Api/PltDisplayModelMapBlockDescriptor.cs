using System;
using Autodesk.AutoCAD.DatabaseServices;
using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// A class of objects that describe a model's map block
    /// </summary>
    public class PltDisplayModelMapBlockDescriptor
    {
        #region private data members

        /// <summary>
        /// The object id of the object definition of the model (for each model within the model space
        /// a block is created - a block reference()) is created from this definition.
        /// </summary>
        private ObjectId m_BlockId;

        /// <summary>
        /// A collection of object ids that identifies the layers (layer ids) the model consists of.
        /// Both: the model base id and the layer id may be handy for hit detection or location of layer object.
        /// </summary>
        private ObjectIdCollection m_BlockLayerIds;

        /// <summary>
        /// Copies the ids into a new collection so this descriptor never shares its layer list with
        /// the caller, so later changes to the source collection do not reach it.
        /// </summary>
        private void SetLayerBlockLayerIds(ObjectIdCollection sourceIds)
        {
            // A null collection is rejected, while an empty one is accepted and stored as a fresh
            // empty collection, so BlockLayerIds is never null after construction.
            if (null == sourceIds)
                throw new ArgumentNullException("sourceIds");

            if (0 == sourceIds.Count)
            {
                m_BlockLayerIds = new ObjectIdCollection();
                return;
            }

            // The array is sized to the source count, so CopyTo fills it exactly from index 0.
            ObjectId[] ourId = new ObjectId[sourceIds.Count];

            sourceIds.CopyTo(ourId, 0);
            m_BlockLayerIds = new ObjectIdCollection(ourId);
        }

        #endregion

        #region constructors and C++ conversion handling

        /// <summary>
        /// Copy ctor - used for cloning only
        /// </summary>
        /// <param name="cloneFromMe">The object being cloned</param>
        internal PltDisplayModelMapBlockDescriptor(PltDisplayModelMapBlockDescriptor cloneFromMe)
        {
            // Copy the block id - plain object id copy ctor
            m_BlockId = cloneFromMe.m_BlockId;

            // Copy the block layer id collection
            SetLayerBlockLayerIds(cloneFromMe.BlockLayerIds);

        }

        /// <summary>
        /// The usual ctor
        /// </summary>
        /// <param name="blockId">The block id of the model record object</param>
        /// <param name="blockLayerIds">Collection of layer record ids </param>
        internal PltDisplayModelMapBlockDescriptor(ObjectId blockId, ObjectIdCollection blockLayerIds)
        {
            // The block id is stored as given; it is not checked for null or erasure here.
            m_BlockId = blockId;
            SetLayerBlockLayerIds(blockLayerIds);
        }

        /// <summary>
        /// Clones this descriptor into the given reference
        /// </summary>
        /// <param name="cloneMe">Reference that receives the clone of this object</param>
        [System.Runtime.CompilerServices.SpecialName]
        public void op_Implicit(ref PltDisplayModelMapBlockDescriptor cloneMe)
        {
            // ok - do it...
            cloneMe = new PltDisplayModelMapBlockDescriptor(this);
        }

        /// <summary>
        /// Creates a clone of this descriptor
        /// </summary>
        /// <returns>A deep copy of this descriptor</returns>
        [System.Runtime.CompilerServices.SpecialName]
        public PltDisplayModelMapBlockDescriptor op_Implicit()
        {
            // ok - do it...
            PltDisplayModelMapBlockDescriptor cloneMe = new PltDisplayModelMapBlockDescriptor(this);
            // Each call returns a new descriptor with its own layer id collection, so the result
            // can be changed without affecting this one.
            return cloneMe;
        }


        #endregion

        #region public accessors

        /// <summary>
        /// Read-only access to the block id property
        /// </summary>
        public ObjectId BlockId
        {
            // The getter returns the stored id itself, which is a value type, so callers cannot
            // alter this descriptor through it.
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return m_BlockId;
            }
        }

        /// <summary>
        /// Read-only access to the block layer ids property
        /// </summary>
        public ObjectIdCollection BlockLayerIds
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                // The stored collection itself is returned, not a copy, so callers that add or
                // remove ids change this descriptor's layer list.
                return m_BlockLayerIds;
            }
        }

        #endregion
    }
}
