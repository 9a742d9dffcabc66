/*
 * Wraps an unmanaged collection of MappingAssociationMapping objects behind a typed indexer and
 * the non-generic IList interface. Only the handle from the constructor is held, and every element
 * access is delegated to the inherited GetItem and SetItem. The typed getter casts the stored item
 * back to MappingAssociationMapping. The IList members turn object arguments into that type with
 * as before calling the typed overloads, and CopyTo copies into a caller array after checking its
 * bounds.
 */
using System;

namespace Autodesk.Gis.Map.Platform.DataExchange
{
    /// <summary>Represents the list of AcDxDataExchangeMgd.im.MappingAssociationMapping objects. </summary>
    public sealed partial class MappingAssociationMappingCollection : OSGeo.FDO.Common.CollectionBase
    {

        // Internal constructor. For internal use only.
        internal MappingAssociationMappingCollection(System.IntPtr unmanaged, bool autoDelete) : base(unmanaged, autoDelete){ }

        // Internal accessor for unmanaged implementation object pointer
        unsafe internal AcDxMappingAssociationMappingCollection* GetImpObj()
        {
            // An unchecked pointer cast of the stored handle, so it is only valid while that
            // handle refers to this native collection type.
            return (AcDxMappingAssociationMappingCollection*)UnmanagedObject.ToPointer();
        }

        /// <summary>Gets the contained IDisposable interface (if any).</summary>
        /// <returns>Returns the IDisposable object.</returns>
        unsafe public override System.IntPtr GetDisposableObject()
        {
            return new System.IntPtr((void*)GetImpObj());
        }

        /// <summary>Returns the AcDxDataExchangeMgd.im.MappingAssociationMapping at the specified index.</summary>
        /// <param name="index">Input the element index (0-based). </param> 
        public MappingAssociationMapping this[int index]
        {
            // The explicit cast throws InvalidCastException if GetItem returns an object of
            // another wrapper type.
            get { return (MappingAssociationMapping) GetItem(index); }
            set { SetItem(index, value); }
        }

        // non-generic collection implementation
        object System.Collections.IList.this[int index]
        {
            get { return this[index]; }
            // A value of any other type reaches the typed setter as null.
            set { this[index] = value as MappingAssociationMapping; }
        }

        int System.Collections.IList.Add(object value)
        {
            return Add(value as MappingAssociationMapping);
        }

        bool System.Collections.IList.Contains(object value)
        {
            return Contains(value as MappingAssociationMapping);
        }

        int System.Collections.IList.IndexOf(object value)
        {
            return IndexOf(value as MappingAssociationMapping);
        }

        void System.Collections.IList.Insert(int index, object value)
        {
            Insert(index, value as MappingAssociationMapping);
        }

        void System.Collections.IList.Remove(object value)
        {
            Remove(value as MappingAssociationMapping);
        }

        public void CopyTo(MappingAssociationMapping[] pArray, int index)
        {
            if (pArray == null)
                throw new System.ArgumentNullException();
            if (index < 0)
                throw new System.ArgumentOutOfRangeException();
            // Since index must be below Length, an empty array always throws ArgumentException,
            // even when Count is 0.
            if ((pArray.Rank == 1)  && (index < pArray.Length) && ( Count + index <= pArray.Length ) )
            {
                for (int i =0; i < Count; i++)
                {
                    // Count and this[i] are read on every pass, so each element is fetched again
                    // through GetItem.
                    pArray[i+index] = this[i];
                }
            }
            else
                throw new System.ArgumentException();
        }
    }
}
