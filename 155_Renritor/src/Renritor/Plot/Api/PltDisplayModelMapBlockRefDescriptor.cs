using Autodesk.AutoCAD.DatabaseServices;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// Extension of our map block definition object. This class holds everything the block descriptor may
    /// do or know and adds block reference locations and several layer id locations.
    /// </summary>
    public class PltDisplayModelMapBlockRefDescriptor : PltDisplayModelMapBlockDescriptor
    {
        #region Private data members

        /// <summary>
        /// The object id of the block reference
        /// </summary>
        private ObjectId m_BlockRefId;

        /// <summary>
        /// The map's layer id 
        /// </summary>
        private ObjectId m_LayerId;

        #endregion

        #region constructors and C++ conversion handling

        /// <summary>
        /// Copy ctor - used for cloning only
        /// </summary>
        /// <param name="cloneFromMe">The object being cloned</param>
        internal PltDisplayModelMapBlockRefDescriptor(PltDisplayModelMapBlockRefDescriptor cloneFromMe)
            : base(cloneFromMe)
        {
            // Both ids are plain values, so copying them here gives the clone its own copy; the
            // base constructor has already copied the layer list.
            m_BlockRefId = cloneFromMe.m_BlockRefId;
            m_LayerId = cloneFromMe.m_LayerId;
        }


        /// <summary>
        /// The usual ctor overload.
        /// </summary>
        /// <param name="cloneFromMe">The base class instance we clone</param>
        /// <param name="blockRefId">The object id of the block reference</param>
        /// <param name="layerId">The map layer id</param>
        internal PltDisplayModelMapBlockRefDescriptor(PltDisplayModelMapBlockDescriptor cloneFromMe, ObjectId blockRefId, ObjectId layerId)
            : base(cloneFromMe)
        {
            // The layer list comes from the given base descriptor, while the reference id and map
            // layer id come from the arguments, so several references can share one block
            // definition.
            m_BlockRefId = blockRefId;
            m_LayerId = layerId;
        }

        /// <summary>
        /// Clones this descriptor into the given reference
        /// </summary>
        /// <param name="cloneMe">Reference that receives the clone of this object</param>
        [System.Runtime.CompilerServices.SpecialName]
        public void op_Implicit(ref PltDisplayModelMapBlockRefDescriptor cloneMe)
        {
            // ok - do it...
            cloneMe = new PltDisplayModelMapBlockRefDescriptor(this);
        }

        /// <summary>
        /// Creates a clone of this descriptor
        /// </summary>
        /// <returns>A deep copy of this descriptor</returns>
        [System.Runtime.CompilerServices.SpecialName]
        public new PltDisplayModelMapBlockRefDescriptor op_Implicit()
        {
            // ok - do it...
            PltDisplayModelMapBlockRefDescriptor cloneMe = new PltDisplayModelMapBlockRefDescriptor(this);
            return cloneMe;
        }

        #endregion

        #region public accessors

        /// <summary>
        /// Read-only access to the block reference's object id
        /// </summary>
        public ObjectId BlockRefId
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return m_BlockRefId;
            }
        }

        /// <summary>
        /// Read-only access to the map's layer id
        /// </summary>
        public ObjectId LayerId
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return m_LayerId;
            }
        }

        /// <summary>
        /// Read-only access to all layers (including the map layer).
        /// </summary>
        public ObjectIdCollection AllRefLayerIds
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                // A new collection is built on each call, so changes to the result never reach the
                // base layer list.
                ObjectIdCollection returner = new ObjectIdCollection();
                foreach (ObjectId currentId in base.BlockLayerIds)
                {
                    returner.Add(currentId);
                }

                // A null map layer id is left out, so the result is then just the block layers.
                // With 3 block layers and a map layer, 4 ids are returned.
                if (!m_LayerId.IsNull)
                {
                    ObjectId layerId = m_LayerId;
                    returner.Add(layerId);
                }

                return returner;
            }
        }

        #endregion
    }
}
